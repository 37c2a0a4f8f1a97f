''' <summary>
''' Presses the play toolbar's buttons and the File menu's exit item on a live main window. The
''' tests check the status text, the bold row, the seek bar and the saved width. Each test seeds the
''' ini and opens frmMain with OpenMain, and reaches toolbar items on tlsPlay through Button.
''' </summary>
Public Class ToolbarTests
    <Fact>
    Public Sub NextAndBackStepOverFolderRowsAndWrap()
        Dim strDir As String = SongDir(100000, "a.mp3", "Top", "sub/b.mp3", "Inner")
        ' ShowSubDir and ShowDir place sub/b.mp3 under its own folder row, so the rows are @, Top,
        ' @, Inner and every step passes a folder row.
        Dim f As frmMain = OpenMain(strDir, "etc/Freq", "1000", "List/ShowSubDir", "1", "List/ShowDir", "1")
        PlaybackTests.DoubleClick(f, "Top")

        ' Next from Top plays Inner and, with nothing after it, queues Top; a second Next wraps
        ' round to Top.
        Button(f, "tsbNext").PerformClick()
        Assert.Equal("Inner", Status(f))
        Assert.Equal("Top", PlaybackTests.Queued(f))
        Button(f, "tsbNext").PerformClick()
        Assert.Equal("Top", Status(f))
        Button(f, "tsbBack").PerformClick()
        Assert.Equal("Inner", Status(f))
        Button(f, "tsbBack").PerformClick()
        Assert.Equal("Top", Status(f))
        ' Only the playing row is bold, so Inner loses its bold once Top plays again.
        Assert.True(Ctl(Of ListView)(f, "ltvFile").Items(Path.Combine(strDir, "a.mp3")).Font.Bold)
        Assert.False(Ctl(Of ListView)(f, "ltvFile").Items(Path.Combine(strDir, "sub", "b.mp3")).Font.Bold)
        f.Close()
    End Sub

    <Fact>
    Public Sub PlayPlaysSelectedRowAndPauseAndStopHalt()
        Dim strDir As String = SongDir(100000, "a.mp3", "One")
        Dim f As frmMain = OpenMain(strDir, "etc/Freq", "1000")
        Dim trbTime As TrackBar = Ctl(Of TrackBar)(f, "trbTime")
        Ctl(Of ListView)(f, "ltvFile").Items(0).Selected = True
        Button(f, "tsbPlay").PerformClick()
        Assert.Equal("One", Status(f))

        ' The same check runs for Pause, then Stop: once the seek bar has moved, it must hold
        ' still for 300 ms after the button. Play restarts playback before the next round.
        For Each strButton As String In {"tsbPause", "tsbStop"}
            WaitFor(Function() trbTime.Value > 0)
            Button(f, strButton).PerformClick()
            Pump(100)
            Dim intHalted As Integer = trbTime.Value
            Pump(300)
            Assert.Equal(intHalted, trbTime.Value)
            Button(f, "tsbPlay").PerformClick()
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub ExitClosesWindowAndSavesSettings()
        Dim f As frmMain = OpenMain(NewMusicDir())
        Dim tsmFile As ToolStripMenuItem = Ctl(Of MenuStrip)(f, "mnuFile").Items("tsmFile")
        tsmFile.DropDownItems("tsmExit").PerformClick()
        Assert.True(f.IsDisposed)
        ' Exit disposes the window, and its closing writes the current width to the ini.
        Assert.Equal(f.Width.ToString, GetIni("Window", "Width"))
    End Sub
End Class
