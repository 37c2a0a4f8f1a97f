<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartupTests
    <Fact>
    Public Sub StartupListsSavedFolderWithSavedListSettings()
        Dim strDir As String = NewMusicDir()
        ' a.mp3 has title and artist frames. b.mp3 has none, so its row shows the file name and
        ' empty second and third columns.
        WriteMp3(Path.Combine(strDir, "a.mp3"), 3000, "TIT2", "初音の歌", "TPE1", "ミク")
        ' 3072 is exactly 3 × 1024, and b.mp3's last column shows 3.
        WriteMp3(Path.Combine(strDir, "b.mp3"), 3072)
        Directory.CreateDirectory(Path.Combine(strDir, "sub"))
        ' c.mp3 sits in a subfolder, so it is listed only with List/ShowSubDir set to 1, as the
        ' second opening checks.
        WriteMp3(Path.Combine(strDir, "sub", "c.mp3"), 3000, "TIT2", "Deep")
        Dim f As frmMain = OpenMain(strDir)
        Dim LVI As ListViewItem = Ctl(Of ListView)(f, "ltvFile").Items(Path.Combine(strDir, "b.mp3"))
        Assert.Equal({"b.mp3", "", "", "3"}, LVI.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        Assert.Equal("ミク", Ctl(Of ListView)(f, "ltvFile").Items(Path.Combine(strDir, "a.mp3")).SubItems(1).Text)
        ' The rows are sorted before the comparison, so the test does not depend on the list's own
        ' order.
        Assert.Equal({"b.mp3", "初音の歌"}, Rows(f).OrderBy(Function(s) s))
        f.Close()

        f = OpenMain(strDir, "List/ShowSubDir", "1")
        Assert.Equal({"b.mp3", "Deep", "初音の歌"}, Rows(f).OrderBy(Function(s) s))
        f.Close()
    End Sub

    <Fact>
    Public Sub ClosingWritesLayoutBack()
        ' The window width and the second column's width are seeded in the ini, then changed, and
        ' closing must write the new values back.
        Dim f As frmMain = OpenMain(NewMusicDir(), "Window/Width", "700", "List/ColumWidth_01", "90")
        Assert.Equal(700, f.Width)
        Assert.Equal(90, Ctl(Of ListView)(f, "ltvFile").Columns(1).Width)
        f.Width = 650
        Ctl(Of ListView)(f, "ltvFile").Columns(1).Width = 110
        f.Close()

        Assert.Equal("650", GetIni("Window", "Width"))
        Assert.Equal("110", GetIni("List", "ColumWidth_01"))
        ' Split is only checked for being written, since its value depends on the layout.
        Assert.NotEqual("", GetIni("Window", "Split"))
    End Sub

    <Fact>
    Public Sub IniKeysReadWriteAndDelete()
        ResetIni()
        Assert.Equal("", GetIni("etc", "Missing"))
        SetIni("etc", "Freq", "22050")
        SetIni("etc", "Freq", "48000")
        Assert.Equal("48000", GetIni("etc", "Freq"))
        ' A key the test never set still reads from the shipped defaults that ResetIni copied in.
        Assert.Equal("0", GetIni("List", "File"))
        SetIni("etc", "Freq", Nothing)
        Assert.Equal("", GetIni("etc", "Freq"))
        ' Passing Nothing removes the key itself from the file, not just its value.
        Assert.DoesNotContain("Freq", File.ReadAllText(IniPath))
    End Sub
End Class
