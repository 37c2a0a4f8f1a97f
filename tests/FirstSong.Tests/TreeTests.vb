Public Class TreeTests
    ''' <summary>The tree node of a folder under /, expanding the nodes above it.</summary>
    Private Function NodeOf(f As Form, strDir As String) As TreeNode
        Dim node As TreeNode = Ctl(Of TreeView)(f, "trvDir").Nodes("/")
        For Each strPart As String In strDir.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            node = node.Nodes(strPart)
        Next
        Return node
    End Function

    <Fact>
    Public Sub ExpandingAndSelectingAFolderListsItsSongs()
        Dim strDir As String = NewMusicDir()
        WriteMp3(Path.Combine(strDir, "a.mp3"), 3000, "TIT2", "Found")
        ResetIni("Tree/Path", NewMusicDir())
        Dim f As frmMain = OpenMain()
        Assert.Empty(Rows(f))

        Ctl(Of TreeView)(f, "trvDir").SelectedNode = NodeOf(f, strDir)
        Assert.Equal({"Found"}, Rows(f))
        f.Close()
        Assert.Equal("/tmp\" & Path.GetFileName(strDir) & "\", GetIni("Tree", "Path"))
    End Sub

    <Fact>
    Public Sub StartWithSavedBackslashPathListsIt()
        Dim strDir As String = NewMusicDir()
        WriteMp3(Path.Combine(strDir, "a.mp3"), 3000, "TIT2", "Restored")
        ResetIni("Tree/Path", "/tmp\" & Path.GetFileName(strDir) & "\")
        Dim f As frmMain = OpenMain()
        Assert.Equal({"Restored"}, Rows(f))
        Assert.True(Ctl(Of TreeView)(f, "trvDir").Nodes("/").Nodes("tmp").IsExpanded)
        f.Close()
    End Sub
End Class
