Public Class PlaybackTests
    ''' <summary>Double-clicks the row whose title is given, as a user does.</summary>
    Public Shared Sub DoubleClick(f As Form, strTitle As String)
        Dim ltvFile As ListView = Ctl(Of ListView)(f, "ltvFile")
        ltvFile.SelectedItems.Clear()
        ltvFile.Items.Cast(Of ListViewItem).First(Function(r) r.Text = strTitle).Selected = True
        Raise(ltvFile, "DoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>The title of the row queued to play next.</summary>
    Public Shared Function Queued(f As Form) As String
        Return Ctl(Of ListView)(f, "ltvFile").Items(CStr(Field(f, "strNextFilePath"))).Text
    End Function

    <Fact>
    Public Sub DoubleClickPlaysRowAndQueuesNext()
        Dim strDir As String = SongDir(100000, "a.mp3", "One", "b.mp3", "Two")
        Dim f As frmMain = OpenMain(strDir, "etc/Freq", "1000")

        DoubleClick(f, "One")
        Assert.Equal("One", Status(f))
        Assert.Equal("Two", Queued(f))
        Dim LVI As ListViewItem = Ctl(Of ListView)(f, "ltvFile").Items(Path.Combine(strDir, "a.mp3"))
        Assert.True(LVI.Font.Bold)
        Assert.Equal(Color.White.ToArgb(), LVI.ForeColor.ToArgb())
        Assert.Equal(Color.Black.ToArgb(), LVI.BackColor.ToArgb())
        Dim trbTime As TrackBar = Ctl(Of TrackBar)(f, "trbTime")
        WaitFor(Function() trbTime.Value > 0)
        Assert.Equal(100000, trbTime.Maximum)
        f.Close()
    End Sub

    <Fact>
    Public Sub EndOfSongPlaysNextRowSteppingOverFolderRowAndWrapping()
        Dim strDir As String = SongDir(1500, "a.mp3", "Top", "sub/b.mp3", "Inner")
        Dim f As frmMain = OpenMain(strDir, "etc/Freq", "1000", "List/ShowSubDir", "1", "List/ShowDir", "1")
        Assert.Equal({"@", "Top", "@", "Inner"}, Rows(f))

        DoubleClick(f, "Top")
        WaitFor(Function() Status(f) = "Inner")
        Assert.Equal("Top", Queued(f))
        WaitFor(Function() Status(f) = "Top")
        Assert.False(Ctl(Of ListView)(f, "ltvFile").Items(Path.Combine(strDir, "sub", "b.mp3")).Font.Bold)
        f.Close()
    End Sub

    <Fact>
    Public Sub DraggingSeekBarSeeks()
        Dim strDir As String = SongDir(100000, "a.mp3", "One")
        Dim f As frmMain = OpenMain(strDir, "etc/Freq", "1000")
        DoubleClick(f, "One")
        Dim trbTime As TrackBar = Ctl(Of TrackBar)(f, "trbTime")
        WaitFor(Function() trbTime.Maximum = 100000)

        Raise(trbTime, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        trbTime.Value = 80000
        Pump(100)
        Assert.Equal(80000, trbTime.Value)
        Raise(trbTime, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        WaitFor(Function() trbTime.Value > 80000)
        Assert.InRange(trbTime.Value, 80001, 84000)
        f.Close()
    End Sub

    ''' <summary>With one rule in force, plays strPlay and returns the title queued after it;
    ''' the only other row is "Studio" (studio.mp3) or "Live Song" (live.mp3).</summary>
    Private Function QueuedWithRule(strTag As String, strText As String, strCont As String, strPlay As String) As String
        Dim strDir As String = SongDir(100000, "live.mp3", "Live Song", "studio.mp3", "Studio")
        Dim f As frmMain = OpenMain(strDir, "etc/Freq", "1000", "NoPlayList/ENABLE", "1", "NoPlayList/Count", "0",
                                    "NoPlayList/TAG_00", strTag, "NoPlayList/TEXT_00", strText, "NoPlayList/CONT_00", strCont)
        DoubleClick(f, strPlay)
        QueuedWithRule = Queued(f)
        f.Close()
    End Function

    <Fact>
    Public Sub SkipRulesSkipMatchingRows()
        ' The other row matches each rule, so the queue wraps back to the row playing.
        Assert.Equal("Studio", QueuedWithRule("ファイル名", "live", "含む", "Studio"))
        Assert.Equal("Live Song", QueuedWithRule("ファイル名", "live", "含まない", "Live Song"))
        Assert.Equal("Studio", QueuedWithRule("タイトル", "Live", "含む", "Studio"))
        Assert.Equal("Live Song", QueuedWithRule("タイトル", "Live", "含まない", "Live Song"))
        ' A rule that the other row does not match leaves it queued.
        Assert.Equal("Live Song", QueuedWithRule("ファイル名", "studio", "含む", "Studio"))
        ' A rule that every row matches leaves the next row queued.
        Assert.Equal("Live Song", QueuedWithRule("ファイル名", ".mp3", "含む", "Studio"))
    End Sub

    <Fact>
    Public Sub EndWithNothingQueuedRaisesPlayFinishOnceOnUIThread()
        Dim f As frmMain = OpenMain(SongDir(1500, "a.mp3", "One"), "etc/Freq", "1000")
        Dim cMP3Play As clsBASS = CType(Field(f, "_cMP3Play"), clsBASS)
        Dim intThreads As New List(Of Integer)
        AddHandler cMP3Play.PlayFinish, Sub() intThreads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        DoubleClick(f, "One")
        ' As picking an empty folder in the tree does.
        cMP3Play.NextFullPath = String.Empty
        Pump(1000)
        Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, intThreads)
        f.Close()
    End Sub
End Class
