''' <summary>
''' Checks the folder tree trvDir. Selecting a node lists its songs and saves its path, a saved path
''' is restored with the tree expanded to it, and clsTreeFolder rejects a path it cannot walk.
''' NodeOf walks down from the "/" root by path part, expanding each node so its children can be
''' looked up by name.
''' </summary>
Public Class TreeTests
    ''' <summary>The tree node of a folder under /, expanding the nodes above it.</summary>
    Private Function NodeOf(f As Form, strDir As String) As TreeNode
        Dim node As TreeNode = Ctl(Of TreeView)(f, "trvDir").Nodes("/")
        ' RemoveEmptyEntries drops the empty part before the leading "/" and the one after any
        ' doubled separator.
        For Each strPart As String In strDir.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            node = node.Nodes(strPart)
        Next
        Return node
    End Function

    <Fact>
    Public Sub ExpandingAndSelectingAFolderListsItsSongs()
        Dim strDir As String = SongDir(3000, "a.mp3", "Found")
        Dim f As frmMain = OpenMain(NewMusicDir())
        Assert.Empty(Rows(f))

        Ctl(Of TreeView)(f, "trvDir").SelectedNode = NodeOf(f, strDir)
        Assert.Equal({"Found"}, Rows(f))
        f.Close()
        ' The picked folder is saved in SavedPath form: "/" then backslashes, with a trailing
        ' backslash.
        Assert.Equal(SavedPath(strDir), GetIni("Tree", "Path"))
    End Sub

    <Fact>
    Public Sub StartWithSavedBackslashPathListsIt()
        Dim strDir As String = SongDir(3000, "a.mp3", "Restored")
        Dim f As frmMain = OpenMain(SavedPath(strDir))
        Assert.Equal({"Restored"}, Rows(f))
        ' The parent node being expanded shows that startup walked the tree down to the saved
        ' folder.
        Assert.True(NodeOf(f, Path.GetDirectoryName(strDir)).IsExpanded)
        f.Close()
    End Sub

    <Fact>
    Public Sub CreateFailsForPathWithPartNotInTree()
        Dim cTF As New clsTreeFolder With {.TreeView = New TreeView, .ImageList = New ImageList}
        ' The ".." and "none" parts give a path with parts that the new, empty tree has no node
        ' for, so Create returns False.
        Assert.False(cTF.Create(Path.Combine(NewMusicDir(), "..", "none", "x")))
    End Sub
End Class
