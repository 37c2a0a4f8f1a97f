Public Class SortTests
    <Fact>
    Public Sub ColumnClickSortsWithinFoldersAndQueuesNoFolderRow()
        Dim strDir As String = SongDir(100000, "1.mp3", "B", "2.mp3", "A", "sub/3.mp3", "C", "sub/4.mp3", "D")
        ' Saved as SaveIni saves a folder picked in the tree, with a separator at the end.
        Dim f As frmMain = OpenMain(SavedPath(strDir), "etc/Freq", "1000", "List/ShowSubDir", "1", "List/ShowDir", "1")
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
