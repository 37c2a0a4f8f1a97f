''' <summary>
''' A settings dialog that copies values from FirstSong.ini in the startup folder into its controls,
''' lets the user edit them, and writes them back through SaveIni only from the OK button, while
''' Cancel just closes. LoadIni and SaveIni must agree on section names, key names and encodings.
''' Colors are six hex digits RRGGBB, flags are "1" or empty, a sub-directory depth of 0 is stored
''' as "-1", and opacity is stored as a fraction. The font and color buttons change only the preview
''' labels, and SaveIni later reads its values back from those labels. A tree menu picks which of
''' the four panels is visible.
''' </summary>
Public Class frmConfig
    Private Sub frmConfig_Load( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles MyBase.Load


        ' The third column has an empty header and holds the cmbNoPlayList2 choice, which is
        ' element 2 of each row's item array.
        lstNoPlayList.Columns.Add("タグ")
        lstNoPlayList.Columns.Add("テキスト")
        lstNoPlayList.Columns.Add("")

        cmbNoPlayList.Items.Add("ファイル名")
        cmbNoPlayList.Items.Add("タイトル")

        cmbNoPlayList2.Items.Add("含む")
        cmbNoPlayList2.Items.Add("含まない")

        ' LoadIni adds three-part rows to lstNoPlayList, so it runs only after the columns and
        ' combo items above exist.
        LoadIni()
        ' If the selection changes, AfterSelect fires and shows one panel by node name; the two
        ' lines below then set the play and tree panels directly.
        trvMenu.SelectedNode = trvMenu.Nodes(0)
        pnlPlay.Visible = True
        pnlViewTree.Visible = False

    End Sub

    ''' <summary>
    ''' Each value is read by setting Section and then Key on the clsRWini object and calling
    ''' GetStringValue. For colors, opacity, ENABLE and SearchLevel, an empty result leaves the
    ''' control at its designer value.
    ''' </summary>
    Private Sub LoadIni()
        Dim oRWini As New clsRWini
        Dim strValue As String
        Dim intCount As Integer

        With oRWini
            .FullPath = Application.StartupPath & "\" & "FirstSong.ini"

            ' List
            .Section = "List"
            .Key = "ShowSubDir"
            strValue = .GetStringValue
            ' Any non-empty text checks the box, not only the "1" that SaveIni writes.
            If strValue.Equals(String.Empty) Then
                chkListSubDir.Checked = False
            Else
                chkListSubDir.Checked = True
            End If
            .Key = "ShowDir"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
                chkListSubDirView.Checked = False
            Else
                chkListSubDirView.Checked = True
            End If
            .Key = "SearchLevel"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
            ElseIf strValue = "-1" Then
                nupSubDir.Value = 0
            Else
                nupSubDir.Value = CInt(strValue)
            End If

            ' Also set here, because CheckedChanged only fires when Checked actually differs from
            ' its designer value.
            pnlListSubDir.Enabled = chkListSubDir.Checked

            .Key = "FontName"
            Dim strFontName As String = .GetStringValue
            .Key = "FontSize"
            Dim strFontSize As String = .GetStringValue
            .Key = "FontStyle"
            Dim strFontStyle As String = .GetStringValue
            ' The 12 pt size and style 0 defaults apply whenever no size or style is stored.
            If strFontSize = String.Empty Then strFontSize = "12"
            If strFontStyle = String.Empty Then strFontStyle = "0"
            ' CInt rounds the stored size, so a saved 10.5 reloads as 10 because halves round to
            ' even. The style number maps onto FontStyle flags, e.g. "3" is Bold plus Italic.
            lblListPreview.Font = New Font(strFontName _
                                       , CInt(strFontSize) _
                                       , CType(strFontStyle, FontStyle) _
                                       , GraphicsUnit.Point)
            lblListFont.Text = lblListPreview.Font.FontFamily.Name

            .Key = "FontColor"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
            Else
                ' Each hex pair gets an "&H" prefix so VB's string-to-integer conversion reads it
                ' as hex; "FF8000" gives R 255, G 128, B 0 with full alpha. The value must have at
                ' least six characters for the Substring calls.
                lblListPreview.ForeColor = Color.FromArgb("&H" & strValue.Substring(0, 2) _
                                                        , "&H" & strValue.Substring(2, 2) _
                                                        , "&H" & strValue.Substring(4, 2))
            End If
            .Key = "BackColor"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
            Else
                lblListPreview.BackColor = Color.FromArgb("&H" & strValue.Substring(0, 2) _
                                                        , "&H" & strValue.Substring(2, 2) _
                                                        , "&H" & strValue.Substring(4, 2))
            End If

            ' Tree
            .Section = "Tree"
            .Key = "FontName"
            ' The Tree section repeats the List font and color steps, with the same 12 pt and
            ' style 0 defaults, for the tree preview label.
            strFontName = .GetStringValue
            .Key = "FontSize"
            strFontSize = .GetStringValue
            .Key = "FontStyle"
            strFontStyle = .GetStringValue
            If strFontSize = String.Empty Then strFontSize = "12"
            If strFontStyle = String.Empty Then strFontStyle = "0"
            lblTreePreview.Font = New Font(strFontName _
                                       , CInt(strFontSize) _
                                       , CType(strFontStyle, FontStyle) _
                                       , GraphicsUnit.Point)
            lblTreeFont.Text = lblTreePreview.Font.FontFamily.Name

            .Key = "FontColor"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
            Else
                lblTreePreview.ForeColor = Color.FromArgb("&H" & strValue.Substring(0, 2) _
                                                        , "&H" & strValue.Substring(2, 2) _
                                                        , "&H" & strValue.Substring(4, 2))
            End If
            .Key = "BackColor"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
            Else
                lblTreePreview.BackColor = Color.FromArgb("&H" & strValue.Substring(0, 2) _
                                                        , "&H" & strValue.Substring(2, 2) _
                                                        , "&H" & strValue.Substring(4, 2))
            End If

            ' Window
            .Section = "Window"
            .Key = "Opacity"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
            Else
                ' A stored 0.85 becomes 85 on both controls; setting either control also triggers
                ' the ValueChanged handlers that keep them in step.
                trbOpacity.Value = CDbl(strValue) * 100
                nudOpacity.Value = CDbl(strValue) * 100
            End If

            ' 再生対象外
            .Section = "NoPlayList"
            .Key = "ENABLE"
            strValue = .GetStringValue
            If strValue.Equals(String.Empty) Then
            Else
                ' SaveIni writes "1" or "0"; converting through CInt means any non-zero number
                ' checks the box.
                chkNoPlay.Checked = CBool(CInt(strValue))
            End If

            ' Rules are read as TAG_nn, TEXT_nn, CONT_nn with a two-digit index, e.g. index 3
            ' gives "TAG_03". Reading stops after Count, the last index, or at the first empty TAG
            ' key, so a gap ends the list.
            .Key = "Count"
            ' Val returns 0 for empty or non-numeric text, so a missing Count still tries index
            ' 00. An empty list saved as Count -1 makes the loop read nothing.
            Dim intLast As Integer = Val(.GetStringValue)
            Dim aryItems(2) As String
            Do While intCount <= intLast
                .Key = "TAG_" & intCount.ToString("00")
                aryItems(0) = .GetStringValue
                If aryItems(0).Equals(String.Empty) Then Exit Do
                .Key = "TEXT_" & intCount.ToString("00")
                aryItems(1) = .GetStringValue
                .Key = "CONT_" & intCount.ToString("00")
                aryItems(2) = .GetStringValue
                lstNoPlayList.Items.Add(New ListViewItem(aryItems))
                intCount += 1
            Loop

        End With

    End Sub

    ''' <summary>
    ''' Every setting is written each time, using the same section and key layout that LoadIni
    ''' reads.
    ''' </summary>
    Private Sub SaveIni()
        Dim oRWini As New clsRWini
        Dim intCount As Integer

        With oRWini
            .FullPath = Application.StartupPath & "\" & "FirstSong.ini"

            ' List
            .Section = "List"
            .Key = "FontName"
            .SetStringValue(lblListPreview.Font.FontFamily.Name)
            .Key = "FontSize"
            ' The size is written with any fractional part, which LoadIni rounds through CInt.
            .SetStringValue(lblListPreview.Font.Size)
            .Key = "FontStyle"
            .SetStringValue(lblListPreview.Font.Style)
            .Key = "FontColor"
            ' Hex drops leading zeros, so PadLeft keeps every channel at two characters, e.g. R 5
            ' becomes "05"; LoadIni relies on this fixed six-character layout. Alpha is not saved.
            .SetStringValue(Hex(lblListPreview.ForeColor.R).PadLeft(2, "0"c) & _
                            Hex(lblListPreview.ForeColor.G).PadLeft(2, "0"c) & _
                            Hex(lblListPreview.ForeColor.B).PadLeft(2, "0"c))
            .Key = "BackColor"
            .SetStringValue(Hex(lblListPreview.BackColor.R).PadLeft(2, "0"c) & _
                            Hex(lblListPreview.BackColor.G).PadLeft(2, "0"c) & _
                            Hex(lblListPreview.BackColor.B).PadLeft(2, "0"c))
            .Key = "ShowSubDir"
            If chkListSubDir.Checked Then
                .SetStringValue("1")
            Else
                ' Unchecked is stored as empty text, which LoadIni reads as unchecked; any other
                ' text would load as checked.
                .SetStringValue(String.Empty)
            End If
            .Key = "ShowDir"
            If chkListSubDirView.Checked Then
                .SetStringValue("1")
            Else
                .SetStringValue(String.Empty)
            End If
            .Key = "SearchLevel"
            ' A depth of 0 is saved as "-1", which LoadIni turns back into 0.
            If nupSubDir.Value = 0 Then
                .SetStringValue("-1")
            Else
                .SetStringValue(nupSubDir.Value)
            End If

            .Section = "Tree"
            .Key = "FontName"
            .SetStringValue(lblTreePreview.Font.FontFamily.Name)
            .Key = "FontSize"
            .SetStringValue(lblTreePreview.Font.Size)
            .Key = "FontStyle"
            .SetStringValue(lblTreePreview.Font.Style)
            .Key = "FontColor"
            .SetStringValue(Hex(lblTreePreview.ForeColor.R).PadLeft(2, "0"c) & _
                            Hex(lblTreePreview.ForeColor.G).PadLeft(2, "0"c) & _
                            Hex(lblTreePreview.ForeColor.B).PadLeft(2, "0"c))
            .Key = "BackColor"
            .SetStringValue(Hex(lblTreePreview.BackColor.R).PadLeft(2, "0"c) & _
                            Hex(lblTreePreview.BackColor.G).PadLeft(2, "0"c) & _
                            Hex(lblTreePreview.BackColor.B).PadLeft(2, "0"c))

            .Section = "Window"
            .Key = "Opacity"
            ' The trackbar value is divided by 100, e.g. 85 becomes 0.85, which LoadIni multiplies
            ' back by 100.
            .SetStringValue(trbOpacity.Value / 100)

            .Section = "NoPlayList"
            .Key = "ENABLE"
            If chkNoPlay.Checked Then
                .SetStringValue("1")
            Else
                .SetStringValue("0")
            End If
            .Key = "Count"
            ' Count holds the last index, not the number of rows: three rules give Count 2 and
            ' keys TAG_00 to TAG_02. LoadIni stops at Count, so keys above it are ignored.
            .SetStringValue(lstNoPlayList.Items.Count - 1)
            ' The "00" format pads the index, e.g. 7 becomes "07"; both methods use the same
            ' format, so an index of 100 or more still matches.
            For intCount = 0 To lstNoPlayList.Items.Count - 1
                .Key = "TAG_" & intCount.ToString("00")
                .SetStringValue(lstNoPlayList.Items(intCount).Text)
                .Key = "TEXT_" & intCount.ToString("00")
                .SetStringValue(lstNoPlayList.Items(intCount).SubItems(1).Text)
                .Key = "CONT_" & intCount.ToString("00")
                .SetStringValue(lstNoPlayList.Items(intCount).SubItems(2).Text)
            Next
        End With
    End Sub

    Private Sub btnCancel_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnTreeFont_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnTreeFont.Click

        ' The dialog opens on the current preview font; on OK, a new point-based Font is built
        ' from the chosen family, size and style.
        With dlgFont
            .Font = lblTreePreview.Font
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            lblTreePreview.Font = New Font(.Font.FontFamily.Name _
                                   , .Font.Size _
                                   , .Font.Style _
                                   , GraphicsUnit.Point)
            lblTreeFont.Text = lblTreePreview.Font.FontFamily.Name
        End With

    End Sub

    Private Sub btnTreeFontColor_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnTreeFontColor.Click


        With dlgColor
            ' CustomColors takes integers packed as R + 256*G + 65536*B, e.g. R 255, G 128, B 0
            ' gives 33023. Both current preview colors are offered as custom swatches.
            .CustomColors = {lblTreePreview.ForeColor.R + 256 * lblTreePreview.ForeColor.G + 65536 * lblTreePreview.ForeColor.B, _
                             lblTreePreview.BackColor.R + 256 * lblTreePreview.BackColor.G + 65536 * lblTreePreview.BackColor.B}
            .Color = lblTreePreview.ForeColor
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            lblTreePreview.ForeColor = .Color
        End With

    End Sub

    Private Sub btnTreeBackColor_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnTreeBackColor.Click

        With dlgColor
            ' Same swatch packing as the font color button, but the dialog starts on and returns
            ' the background color.
            .CustomColors = {lblTreePreview.ForeColor.R + 256 * lblTreePreview.ForeColor.G + 65536 * lblTreePreview.ForeColor.B, _
                             lblTreePreview.BackColor.R + 256 * lblTreePreview.BackColor.G + 65536 * lblTreePreview.BackColor.B}
            .Color = lblTreePreview.BackColor
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            lblTreePreview.BackColor = .Color
        End With

    End Sub

    Private Sub btnOK_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnOK.Click

        SaveIni()
        Me.Close()

    End Sub

    ''' <summary>
    ''' All four panels are hidden first, so a node name that matches no case leaves every panel
    ''' hidden.
    ''' </summary>
    Private Sub trvMenu_AfterSelect( _
            ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.TreeViewEventArgs) _
        Handles trvMenu.AfterSelect

        pnlPlay.Visible = False
        pnlViewTree.Visible = False
        pnlViewList.Visible = False
        pnlViewWindow.Visible = False

        Select Case e.Node.Name
            Case "ndePlay"
                pnlPlay.Visible = True
            Case "ndeTree"
                pnlViewTree.Visible = True
            Case "ndeList"
                pnlViewList.Visible = True
            Case "ndeView"
                pnlViewWindow.Visible = True

        End Select

    End Sub

    Private Sub chkListSubDir_CheckedChanged( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles chkListSubDir.CheckedChanged

        ' The sub-directory options can only be edited while the checkbox is checked.
        pnlListSubDir.Enabled = chkListSubDir.Checked

    End Sub


    Private Sub btnListFont_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnListFont.Click

        With dlgFont
            .Font = lblListPreview.Font
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            ' Same steps as the tree font button, applied to the list preview label.
            lblListPreview.Font = New Font(.Font.FontFamily.Name _
                                   , .Font.Size _
                                   , .Font.Style _
                                   , GraphicsUnit.Point)
            lblListFont.Text = lblListPreview.Font.FontFamily.Name
        End With

    End Sub

    Private Sub btnListFontColor_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnListFontColor.Click


        With dlgColor
            ' Same color packing as the tree buttons, using the list preview label's colors.
            .CustomColors = {lblListPreview.ForeColor.R + 256 * lblListPreview.ForeColor.G + 65536 * lblListPreview.ForeColor.B, _
                             lblListPreview.BackColor.R + 256 * lblListPreview.BackColor.G + 65536 * lblListPreview.BackColor.B}
            .Color = lblListPreview.ForeColor
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            lblListPreview.ForeColor = .Color
        End With

    End Sub

    Private Sub btnListBackColor_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnListBackColor.Click


        With dlgColor
            .CustomColors = {lblListPreview.ForeColor.R + 256 * lblListPreview.ForeColor.G + 65536 * lblListPreview.ForeColor.B, _
                             lblListPreview.BackColor.R + 256 * lblListPreview.BackColor.G + 65536 * lblListPreview.BackColor.B}
            .Color = lblListPreview.BackColor
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            lblListPreview.BackColor = .Color
        End With

    End Sub

    Private Sub nudOpacity_ValueChanged( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles nudOpacity.ValueChanged

        ' The two ValueChanged handlers mirror each other. Assigning a value a control already
        ' holds does not raise ValueChanged again, so the exchange stops after one round.
        trbOpacity.Value = nudOpacity.Value

    End Sub

    Private Sub trbOpacity_ValueChanged( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles trbOpacity.ValueChanged

        ' The trackbar's integer value is copied into the up-down control.
        nudOpacity.Value = trbOpacity.Value

    End Sub

    Private Sub btnAddNoPlayList_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnAddNoPlayList.Click

        ' All three inputs must be non-empty; with And, every condition is evaluated. Duplicate
        ' rules are not checked, so the same rule can be added more than once.
        If cmbNoPlayList.Text <> String.Empty _
            And cmbNoPlayList2.Text <> String.Empty _
            And txtNoPlayList.Text <> String.Empty Then

            Dim aryItems(2) As String

            aryItems(0) = cmbNoPlayList.Text
            aryItems(1) = txtNoPlayList.Text
            aryItems(2) = cmbNoPlayList2.Text
            ' The row order matches the TAG, TEXT and CONT keys that SaveIni writes per index.
            lstNoPlayList.Items.Add(New ListViewItem(aryItems))

        End If

    End Sub

    Private Sub lstNoPlayList_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles lstNoPlayList.Click

        ' The selected rule is copied back into the inputs; editing them does not change the row
        ' until it is added again.
        If lstNoPlayList.SelectedItems.Count > 0 Then
            cmbNoPlayList.Text = lstNoPlayList.SelectedItems(0).Text
            txtNoPlayList.Text = lstNoPlayList.SelectedItems(0).SubItems(1).Text
            cmbNoPlayList2.Text = lstNoPlayList.SelectedItems(0).SubItems(2).Text
        End If

    End Sub

    Private Sub btnDelNoPlayList_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
        Handles btnDelNoPlayList.Click

        ' Only the first selected row is removed. Exit For also stops the loop from indexing past
        ' the end of the collection after it shrinks.
        If lstNoPlayList.SelectedItems.Count > 0 Then
            For intCount As Integer = 0 To lstNoPlayList.Items.Count - 1
                If lstNoPlayList.Items(intCount).Selected Then
                    lstNoPlayList.Items(intCount).Remove()
                    Exit For
                End If
            Next
        End If

    End Sub
End Class
