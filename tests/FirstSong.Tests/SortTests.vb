Public Class SortTests
    <Fact>
    Public Sub ColumnClickSortsWithinFoldersAndQueuesNoFolderRow()
        Dim strDir As String = NewMusicDir()
        WriteMp3(Path.Combine(strDir, "1.mp3"), 100000, "TIT2", "B")
        WriteMp3(Path.Combine(strDir, "2.mp3"), 100000, "TIT2", "A")
        Directory.CreateDirectory(Path.Combine(strDir, "sub"))
        WriteMp3(Path.Combine(strDir, "sub", "3.mp3"), 100000, "TIT2", "C")
        WriteMp3(Path.Combine(strDir, "sub", "4.mp3"), 100000, "TIT2", "D")
        ' Saved as SaveIni saves a folder picked in the tree, with a separator at the end.
        ResetIni("Tree/Path", "/tmp\" & Path.GetFileName(strDir) & "\", "etc/Freq", "1000", "List/ShowSubDir", "1", "List/ShowDir", "1")
        Dim f As frmMain = OpenMain()
        Dim ltvFile As ListView = Ctl(Of ListView)(f, "ltvFile")

        Raise(ltvFile, "ColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"@", "A", "B", "@", "C", "D"}, Rows(f))
        PlaybackTests.DoubleClick(f, "A")

        Raise(ltvFile, "ColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"@", "B", "A", "@", "D", "C"}, Rows(f))
        Assert.Equal("D", PlaybackTests.Queued(f))
        f.Close()
    End Sub
End Class
