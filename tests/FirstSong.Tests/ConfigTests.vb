''' <summary>
''' Drives the settings dialog through the main window's menu and checks what OK, Cancel and the
''' skip-rule list do to the ini file and to the running window. Each test opens frmMain with
''' OpenMain, then hands a callback to InDialog, which polls for the dialog and runs the callback
''' inside it. AddRule fills the three rule fields and presses Add. Every callback must close the
''' dialog with OK or Cancel, and the assertions that follow read the ini back with GetIni.
''' </summary>
Public Class ConfigTests
    ''' <summary>Opens ツール > 設定 in the main window and runs the action in the open dialog,
    ''' which must close it; a failure closes it too.</summary>
    Private Sub InDialog(f As frmMain, action As Action(Of frmConfig))
        ' Holds an exception from the callback so it is rethrown on this thread after the menu
        ' click returns, rather than escaping from the timer's Tick handler.
        Dim exFailure As Exception = Nothing
        ' A timer is used so the action can run while the menu click below is still inside the
        ' dialog; it checks every 50 ms.
        Dim tmrDialog As New Timer With {.Interval = 50}
        AddHandler tmrDialog.Tick, Sub()
                                       Dim dlg As frmConfig = Application.OpenForms.OfType(Of frmConfig).FirstOrDefault()
                                       ' Ticks that come before the dialog exists or is shown do
                                       ' nothing, and the timer keeps polling.
                                       If dlg Is Nothing OrElse Not dlg.Visible Then Exit Sub
                                       ' Stopping first keeps a later tick from running the action
                                       ' a second time while it is still busy, for example while
                                       ' its own clicks pump messages.
                                       tmrDialog.Stop()
                                       Try
                                           action(dlg)
                                       Catch ex As Exception
                                           exFailure = ex
                                           ' Closing on failure lets the menu click return so the
                                           ' stored exception can be rethrown; without it the test
                                           ' would hang in the open dialog.
                                           dlg.Close()
                                       End Try
                                   End Sub
        tmrDialog.Start()
        ' The ツール menu hangs off the MenuStrip named mnuFile, and its 設定 item opens the dialog.
        Dim tsmTool As ToolStripMenuItem = Ctl(Of MenuStrip)(f, "mnuFile").Items("tsmTool")
        tsmTool.DropDownItems("tsmConfig").PerformClick()
        tmrDialog.Dispose()
        ' Rethrowing the stored exception makes the test report the assertion that failed inside
        ' the dialog.
        If exFailure IsNot Nothing Then Throw exFailure
    End Sub

    ''' <summary>
    ''' Setting Text on the two combo boxes fills them as typed text. AddingRuleNeedsAllThreeFields
    ''' shows that Add does nothing when any of the three is empty.
    ''' </summary>
    Private Sub AddRule(dlg As Form, strTag As String, strText As String, strCont As String)
        Ctl(Of ComboBox)(dlg, "cmbNoPlayList").Text = strTag
        Ctl(Of TextBox)(dlg, "txtNoPlayList").Text = strText
        Ctl(Of ComboBox)(dlg, "cmbNoPlayList2").Text = strCont
        Ctl(Of Button)(dlg, "btnAddNoPlayList").PerformClick()
    End Sub

    <Fact>
    Public Sub OkSavesEverySettingAndMainWindowAppliesIt()
        Dim strDir As String = SongDir(100000, "live.mp3", "Live Song", "studio.mp3", "Studio")
        Dim f As frmMain = OpenMain(strDir, "etc/Freq", "1000")
        InDialog(f, Sub(dlg)
                        ' Checks the preview label's font is 12 pt when the dialog opens, before
                        ' anything is changed.
                        Assert.Equal(12.0F, Ctl(Of Label)(dlg, "lblListPreview").Font.Size)
                        AddRule(dlg, "タイトル", "Live", "含む")
                        Ctl(Of CheckBox)(dlg, "chkNoPlay").Checked = True
                        Ctl(Of CheckBox)(dlg, "chkListSubDir").Checked = True
                        ' Moving the trackbar to 80 must also set the linked numeric box to 80. On
                        ' OK the value is saved as 0.8 under Window/Opacity and applied to the
                        ' window.
                        Ctl(Of TrackBar)(dlg, "trbOpacity").Value = 80
                        Assert.Equal(80D, Ctl(Of NumericUpDown)(dlg, "nudOpacity").Value)
                        Ctl(Of Button)(dlg, "btnOK").PerformClick()
                    End Sub)

        ' The one new rule is saved as index 00 while Count reads "0", so Count holds the last
        ' index and not the number of rules. ENABLE comes from chkNoPlay.
        Assert.Equal({"タイトル", "Live", "含む", "0", "1"},
                     {GetIni("NoPlayList", "TAG_00"), GetIni("NoPlayList", "TEXT_00"), GetIni("NoPlayList", "CONT_00"), GetIni("NoPlayList", "Count"), GetIni("NoPlayList", "ENABLE")})
        ' Settings left alone in the dialog are written too, with the colors as six-digit hex:
        ' white list and tree backgrounds, black font.
        Assert.Equal({"1", "FFFFFF", "000000", "FFFFFF", "0.8"},
                     {GetIni("List", "ShowSubDir"), GetIni("List", "BackColor"), GetIni("List", "FontColor"), GetIni("Tree", "BackColor"), GetIni("Window", "Opacity")})
        Assert.Equal(0.8, f.Opacity, 2)
        ' chkListSubDir reaches the window's private blnSubDir field without the window being
        ' reopened.
        Assert.True(CBool(Field(f, "blnSubDir")))
        ' Live Song matches the new タイトル 含む Live rule, so playing Studio queues Studio again
        ' instead of the other row.
        PlaybackTests.DoubleClick(f, "Studio")
        Assert.Equal("Studio", PlaybackTests.Queued(f))
        f.Close()
    End Sub

    <Fact>
    Public Sub CancelLeavesFileUnchanged()
        Dim f As frmMain = OpenMain(NewMusicDir())
        Dim strBefore As String = Nothing
        InDialog(f, Sub(dlg)
                        ' The file is read after the dialog has opened, so anything written before
                        ' that point does not count as a change.
                        strBefore = File.ReadAllText(IniPath)
                        AddRule(dlg, "ファイル名", "live", "含む")
                        Ctl(Of CheckBox)(dlg, "chkListSubDir").Checked = True
                        Ctl(Of Button)(dlg, "btnCancel").PerformClick()
                    End Sub)
        ' A rule and a checkbox were changed before Cancel, so an unchanged file shows that Cancel
        ' wrote nothing.
        Assert.Equal(strBefore, File.ReadAllText(IniPath))
        f.Close()
    End Sub

    <Fact>
    Public Sub AddingRuleNeedsAllThreeFields()
        Dim f As frmMain = OpenMain(NewMusicDir())
        InDialog(f, Sub(dlg)
                        Dim lstNoPlayList As ListView = Ctl(Of ListView)(dlg, "lstNoPlayList")
                        ' The first call lacks the tag and condition, and the second lacks the
                        ' text; neither may add a row.
                        AddRule(dlg, "", "live", "")
                        AddRule(dlg, "ファイル名", "", "含む")
                        Assert.Equal(0, lstNoPlayList.Items.Count)
                        AddRule(dlg, "ファイル名", "live", "含む")
                        ' The row's sub-items hold the tag, text and condition, in that order.
                        Assert.Equal({"ファイル名", "live", "含む"}, lstNoPlayList.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
                        Ctl(Of Button)(dlg, "btnCancel").PerformClick()
                    End Sub)
        f.Close()
    End Sub

    <Fact>
    Public Sub DeletedRuleStaysDeleted()
        ' Count 1 with entries 00 and 01 gives two rules, because Count holds the last index.
        Dim f As frmMain = OpenMain(NewMusicDir(), "NoPlayList/Count", "1",
                                    "NoPlayList/TAG_00", "ファイル名", "NoPlayList/TEXT_00", "gone", "NoPlayList/CONT_00", "含む",
                                    "NoPlayList/TAG_01", "タイトル", "NoPlayList/TEXT_01", "kept", "NoPlayList/CONT_01", "含む")
        InDialog(f, Sub(dlg)
                        Dim lstNoPlayList As ListView = Ctl(Of ListView)(dlg, "lstNoPlayList")
                        lstNoPlayList.Items(0).Selected = True
                        ' Raising Click after selecting row 0 loads it into the edit fields, as
                        ' the txtNoPlayList check confirms. Delete then removes that rule.
                        Raise(lstNoPlayList, "Click", EventArgs.Empty)
                        Assert.Equal("gone", Ctl(Of TextBox)(dlg, "txtNoPlayList").Text)
                        Ctl(Of Button)(dlg, "btnDelNoPlayList").PerformClick()
                        Ctl(Of Button)(dlg, "btnOK").PerformClick()
                    End Sub)
        ' A second opening shows what OK kept: only the "kept" rule, read from sub-item 1, the
        ' text column.
        InDialog(f, Sub(dlg)
                        Assert.Equal({"kept"}, Ctl(Of ListView)(dlg, "lstNoPlayList").Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(1).Text))
                        Ctl(Of Button)(dlg, "btnCancel").PerformClick()
                    End Sub)
        f.Close()
    End Sub
End Class
