<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("再生")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Tree")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("List")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("その他")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("表示", New System.Windows.Forms.TreeNode() {TreeNode2, TreeNode3, TreeNode4})
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("デバイス")
        Me.trvMenu = New System.Windows.Forms.TreeView
        Me.dlgFont = New System.Windows.Forms.FontDialog
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlViewTree = New System.Windows.Forms.Panel
        Me.lblTreePreview = New System.Windows.Forms.Label
        Me.btnTreeBackColor = New System.Windows.Forms.Button
        Me.btnTreeFontColor = New System.Windows.Forms.Button
        Me.btnTreeFont = New System.Windows.Forms.Button
        Me.lblTreeFont = New System.Windows.Forms.Label
        Me.pnlViewList = New System.Windows.Forms.Panel
        Me.pnlListSubDir = New System.Windows.Forms.Panel
        Me.chkListSubDirView = New System.Windows.Forms.CheckBox
        Me.lblText_SubDir = New System.Windows.Forms.Label
        Me.nupSubDir = New System.Windows.Forms.NumericUpDown
        Me.chkListSubDir = New System.Windows.Forms.CheckBox
        Me.lblListPreview = New System.Windows.Forms.Label
        Me.btnListBackColor = New System.Windows.Forms.Button
        Me.btnListFontColor = New System.Windows.Forms.Button
        Me.btnListFont = New System.Windows.Forms.Button
        Me.lblListFont = New System.Windows.Forms.Label
        Me.pnlViewWindow = New System.Windows.Forms.Panel
        Me.nudOpacity = New System.Windows.Forms.NumericUpDown
        Me.trbOpacity = New System.Windows.Forms.TrackBar
        Me.lblTextOpacity = New System.Windows.Forms.Label
        Me.pnlPlay = New System.Windows.Forms.Panel
        Me.cmbNoPlayList2 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtNoPlayList = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbNoPlayList = New System.Windows.Forms.ComboBox
        Me.btnDelNoPlayList = New System.Windows.Forms.Button
        Me.btnAddNoPlayList = New System.Windows.Forms.Button
        Me.lstNoPlayList = New System.Windows.Forms.ListView
        Me.chkNoPlay = New System.Windows.Forms.CheckBox
        Me.pnlViewTree.SuspendLayout()
        Me.pnlViewList.SuspendLayout()
        Me.pnlListSubDir.SuspendLayout()
        CType(Me.nupSubDir, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlViewWindow.SuspendLayout()
        CType(Me.nudOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPlay.SuspendLayout()
        Me.SuspendLayout()
        '
        'trvMenu
        '
        Me.trvMenu.Dock = System.Windows.Forms.DockStyle.Left
        Me.trvMenu.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.trvMenu.Location = New System.Drawing.Point(0, 0)
        Me.trvMenu.Name = "trvMenu"
        TreeNode1.Name = "ndePlay"
        TreeNode1.Text = "再生"
        TreeNode2.Name = "ndeTree"
        TreeNode2.Text = "Tree"
        TreeNode3.Name = "ndeList"
        TreeNode3.Text = "List"
        TreeNode4.Name = "ndeETC"
        TreeNode4.Text = "その他"
        TreeNode5.Name = "ndeView"
        TreeNode5.Text = "表示"
        TreeNode6.Name = "ndeDevice"
        TreeNode6.Text = "デバイス"
        Me.trvMenu.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode5, TreeNode6})
        Me.trvMenu.Size = New System.Drawing.Size(138, 379)
        Me.trvMenu.TabIndex = 0
        '
        'dlgFont
        '
        Me.dlgFont.AllowSimulations = False
        Me.dlgFont.AllowVerticalFonts = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(300, 301)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 30)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(400, 301)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(86, 30)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlViewTree
        '
        Me.pnlViewTree.Controls.Add(Me.lblTreePreview)
        Me.pnlViewTree.Controls.Add(Me.btnTreeBackColor)
        Me.pnlViewTree.Controls.Add(Me.btnTreeFontColor)
        Me.pnlViewTree.Controls.Add(Me.btnTreeFont)
        Me.pnlViewTree.Controls.Add(Me.lblTreeFont)
        Me.pnlViewTree.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlViewTree.Location = New System.Drawing.Point(138, 590)
        Me.pnlViewTree.Name = "pnlViewTree"
        Me.pnlViewTree.Size = New System.Drawing.Size(454, 295)
        Me.pnlViewTree.TabIndex = 3
        '
        'lblTreePreview
        '
        Me.lblTreePreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTreePreview.Location = New System.Drawing.Point(6, 113)
        Me.lblTreePreview.Name = "lblTreePreview"
        Me.lblTreePreview.Size = New System.Drawing.Size(264, 56)
        Me.lblTreePreview.TabIndex = 6
        Me.lblTreePreview.Text = "プレビュー"
        '
        'btnTreeBackColor
        '
        Me.btnTreeBackColor.Location = New System.Drawing.Point(97, 58)
        Me.btnTreeBackColor.Name = "btnTreeBackColor"
        Me.btnTreeBackColor.Size = New System.Drawing.Size(74, 34)
        Me.btnTreeBackColor.TabIndex = 5
        Me.btnTreeBackColor.Text = "背景色"
        Me.btnTreeBackColor.UseVisualStyleBackColor = True
        '
        'btnTreeFontColor
        '
        Me.btnTreeFontColor.Location = New System.Drawing.Point(5, 58)
        Me.btnTreeFontColor.Name = "btnTreeFontColor"
        Me.btnTreeFontColor.Size = New System.Drawing.Size(74, 34)
        Me.btnTreeFontColor.TabIndex = 4
        Me.btnTreeFontColor.Text = "文字色"
        Me.btnTreeFontColor.UseVisualStyleBackColor = True
        '
        'btnTreeFont
        '
        Me.btnTreeFont.Location = New System.Drawing.Point(276, 22)
        Me.btnTreeFont.Name = "btnTreeFont"
        Me.btnTreeFont.Size = New System.Drawing.Size(60, 22)
        Me.btnTreeFont.TabIndex = 3
        Me.btnTreeFont.Text = "..."
        Me.btnTreeFont.UseVisualStyleBackColor = True
        '
        'lblTreeFont
        '
        Me.lblTreeFont.BackColor = System.Drawing.SystemColors.Window
        Me.lblTreeFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTreeFont.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTreeFont.Location = New System.Drawing.Point(6, 21)
        Me.lblTreeFont.Name = "lblTreeFont"
        Me.lblTreeFont.Size = New System.Drawing.Size(264, 23)
        Me.lblTreeFont.TabIndex = 2
        Me.lblTreeFont.Text = "Label1"
        '
        'pnlViewList
        '
        Me.pnlViewList.Controls.Add(Me.pnlListSubDir)
        Me.pnlViewList.Controls.Add(Me.chkListSubDir)
        Me.pnlViewList.Controls.Add(Me.lblListPreview)
        Me.pnlViewList.Controls.Add(Me.btnListBackColor)
        Me.pnlViewList.Controls.Add(Me.btnListFontColor)
        Me.pnlViewList.Controls.Add(Me.btnListFont)
        Me.pnlViewList.Controls.Add(Me.lblListFont)
        Me.pnlViewList.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlViewList.Location = New System.Drawing.Point(138, 295)
        Me.pnlViewList.Name = "pnlViewList"
        Me.pnlViewList.Size = New System.Drawing.Size(454, 295)
        Me.pnlViewList.TabIndex = 4
        '
        'pnlListSubDir
        '
        Me.pnlListSubDir.Controls.Add(Me.chkListSubDirView)
        Me.pnlListSubDir.Controls.Add(Me.lblText_SubDir)
        Me.pnlListSubDir.Controls.Add(Me.nupSubDir)
        Me.pnlListSubDir.Location = New System.Drawing.Point(20, 203)
        Me.pnlListSubDir.Name = "pnlListSubDir"
        Me.pnlListSubDir.Size = New System.Drawing.Size(314, 71)
        Me.pnlListSubDir.TabIndex = 8
        '
        'chkListSubDirView
        '
        Me.chkListSubDirView.AutoSize = True
        Me.chkListSubDirView.Checked = True
        Me.chkListSubDirView.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkListSubDirView.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkListSubDirView.Location = New System.Drawing.Point(13, 34)
        Me.chkListSubDirView.Name = "chkListSubDirView"
        Me.chkListSubDirView.Size = New System.Drawing.Size(160, 20)
        Me.chkListSubDirView.TabIndex = 2
        Me.chkListSubDirView.Text = "フォルダ名を表示する"
        Me.chkListSubDirView.UseVisualStyleBackColor = True
        '
        'lblText_SubDir
        '
        Me.lblText_SubDir.AutoSize = True
        Me.lblText_SubDir.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblText_SubDir.Location = New System.Drawing.Point(10, 6)
        Me.lblText_SubDir.Name = "lblText_SubDir"
        Me.lblText_SubDir.Size = New System.Drawing.Size(173, 16)
        Me.lblText_SubDir.TabIndex = 1
        Me.lblText_SubDir.Text = "表示する階層（0:無制限）"
        '
        'nupSubDir
        '
        Me.nupSubDir.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nupSubDir.Location = New System.Drawing.Point(189, 4)
        Me.nupSubDir.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nupSubDir.Name = "nupSubDir"
        Me.nupSubDir.Size = New System.Drawing.Size(47, 23)
        Me.nupSubDir.TabIndex = 0
        Me.nupSubDir.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkListSubDir
        '
        Me.chkListSubDir.AutoSize = True
        Me.chkListSubDir.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkListSubDir.Location = New System.Drawing.Point(6, 182)
        Me.chkListSubDir.Name = "chkListSubDir"
        Me.chkListSubDir.Size = New System.Drawing.Size(227, 20)
        Me.chkListSubDir.TabIndex = 7
        Me.chkListSubDir.Text = "サブフォルダのファイルも表示する"
        Me.chkListSubDir.UseVisualStyleBackColor = True
        '
        'lblListPreview
        '
        Me.lblListPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblListPreview.Location = New System.Drawing.Point(6, 113)
        Me.lblListPreview.Name = "lblListPreview"
        Me.lblListPreview.Size = New System.Drawing.Size(264, 56)
        Me.lblListPreview.TabIndex = 6
        Me.lblListPreview.Text = "プレビュー"
        '
        'btnListBackColor
        '
        Me.btnListBackColor.Location = New System.Drawing.Point(97, 58)
        Me.btnListBackColor.Name = "btnListBackColor"
        Me.btnListBackColor.Size = New System.Drawing.Size(74, 34)
        Me.btnListBackColor.TabIndex = 5
        Me.btnListBackColor.Text = "背景色"
        Me.btnListBackColor.UseVisualStyleBackColor = True
        '
        'btnListFontColor
        '
        Me.btnListFontColor.Location = New System.Drawing.Point(5, 58)
        Me.btnListFontColor.Name = "btnListFontColor"
        Me.btnListFontColor.Size = New System.Drawing.Size(74, 34)
        Me.btnListFontColor.TabIndex = 4
        Me.btnListFontColor.Text = "文字色"
        Me.btnListFontColor.UseVisualStyleBackColor = True
        '
        'btnListFont
        '
        Me.btnListFont.Location = New System.Drawing.Point(276, 22)
        Me.btnListFont.Name = "btnListFont"
        Me.btnListFont.Size = New System.Drawing.Size(60, 22)
        Me.btnListFont.TabIndex = 3
        Me.btnListFont.Text = "..."
        Me.btnListFont.UseVisualStyleBackColor = True
        '
        'lblListFont
        '
        Me.lblListFont.BackColor = System.Drawing.SystemColors.Window
        Me.lblListFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblListFont.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblListFont.Location = New System.Drawing.Point(6, 21)
        Me.lblListFont.Name = "lblListFont"
        Me.lblListFont.Size = New System.Drawing.Size(264, 23)
        Me.lblListFont.TabIndex = 2
        Me.lblListFont.Text = "Label1"
        '
        'pnlViewWindow
        '
        Me.pnlViewWindow.Controls.Add(Me.nudOpacity)
        Me.pnlViewWindow.Controls.Add(Me.trbOpacity)
        Me.pnlViewWindow.Controls.Add(Me.lblTextOpacity)
        Me.pnlViewWindow.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlViewWindow.Location = New System.Drawing.Point(138, 885)
        Me.pnlViewWindow.Name = "pnlViewWindow"
        Me.pnlViewWindow.Size = New System.Drawing.Size(454, 295)
        Me.pnlViewWindow.TabIndex = 7
        '
        'trbOpacity
        '
        Me.trbOpacity.Location = New System.Drawing.Point(20, 37)
        Me.trbOpacity.Maximum = 100
        Me.trbOpacity.Minimum = 50
        Me.trbOpacity.Name = "trbOpacity"
        Me.trbOpacity.Size = New System.Drawing.Size(316, 42)
        Me.trbOpacity.TabIndex = 1
        Me.trbOpacity.Value = 97
        '
        'nudOpacity
        '
        Me.nudOpacity.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nudOpacity.Location = New System.Drawing.Point(342, 37)
        Me.nudOpacity.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudOpacity.Name = "nudOpacity"
        Me.nudOpacity.Size = New System.Drawing.Size(46, 23)
        Me.nudOpacity.TabIndex = 2
        Me.nudOpacity.Value = New Decimal(New Integer() {97, 0, 0, 0})
        '
        'lblTextOpacity
        '
        Me.lblTextOpacity.AutoSize = True
        Me.lblTextOpacity.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTextOpacity.Location = New System.Drawing.Point(2, 9)
        Me.lblTextOpacity.Name = "lblTextOpacity"
        Me.lblTextOpacity.Size = New System.Drawing.Size(72, 16)
        Me.lblTextOpacity.TabIndex = 0
        Me.lblTextOpacity.Text = "不透明度"
        '
        'pnlPlay
        '
        Me.pnlPlay.Controls.Add(Me.cmbNoPlayList2)
        Me.pnlPlay.Controls.Add(Me.Label2)
        Me.pnlPlay.Controls.Add(Me.txtNoPlayList)
        Me.pnlPlay.Controls.Add(Me.Label1)
        Me.pnlPlay.Controls.Add(Me.cmbNoPlayList)
        Me.pnlPlay.Controls.Add(Me.btnDelNoPlayList)
        Me.pnlPlay.Controls.Add(Me.btnAddNoPlayList)
        Me.pnlPlay.Controls.Add(Me.lstNoPlayList)
        Me.pnlPlay.Controls.Add(Me.chkNoPlay)
        Me.pnlPlay.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPlay.Location = New System.Drawing.Point(138, 0)
        Me.pnlPlay.Name = "pnlPlay"
        Me.pnlPlay.Size = New System.Drawing.Size(454, 295)
        Me.pnlPlay.TabIndex = 8
        '
        'cmbNoPlayList2
        '
        Me.cmbNoPlayList2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNoPlayList2.FormattingEnabled = True
        Me.cmbNoPlayList2.Location = New System.Drawing.Point(276, 37)
        Me.cmbNoPlayList2.Name = "cmbNoPlayList2"
        Me.cmbNoPlayList2.Size = New System.Drawing.Size(82, 20)
        Me.cmbNoPlayList2.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(256, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "を"
        '
        'txtNoPlayList
        '
        Me.txtNoPlayList.Location = New System.Drawing.Point(139, 38)
        Me.txtNoPlayList.Name = "txtNoPlayList"
        Me.txtNoPlayList.Size = New System.Drawing.Size(109, 19)
        Me.txtNoPlayList.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(118, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 12)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "に"
        '
        'cmbNoPlayList
        '
        Me.cmbNoPlayList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNoPlayList.FormattingEnabled = True
        Me.cmbNoPlayList.Location = New System.Drawing.Point(20, 38)
        Me.cmbNoPlayList.Name = "cmbNoPlayList"
        Me.cmbNoPlayList.Size = New System.Drawing.Size(92, 20)
        Me.cmbNoPlayList.TabIndex = 5
        '
        'btnDelNoPlayList
        '
        Me.btnDelNoPlayList.Location = New System.Drawing.Point(374, 94)
        Me.btnDelNoPlayList.Name = "btnDelNoPlayList"
        Me.btnDelNoPlayList.Size = New System.Drawing.Size(77, 23)
        Me.btnDelNoPlayList.TabIndex = 4
        Me.btnDelNoPlayList.Text = "削除"
        Me.btnDelNoPlayList.UseVisualStyleBackColor = True
        '
        'btnAddNoPlayList
        '
        Me.btnAddNoPlayList.Location = New System.Drawing.Point(374, 36)
        Me.btnAddNoPlayList.Name = "btnAddNoPlayList"
        Me.btnAddNoPlayList.Size = New System.Drawing.Size(77, 23)
        Me.btnAddNoPlayList.TabIndex = 2
        Me.btnAddNoPlayList.Text = "追加"
        Me.btnAddNoPlayList.UseVisualStyleBackColor = True
        '
        'lstNoPlayList
        '
        Me.lstNoPlayList.FullRowSelect = True
        Me.lstNoPlayList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstNoPlayList.Location = New System.Drawing.Point(20, 65)
        Me.lstNoPlayList.MultiSelect = False
        Me.lstNoPlayList.Name = "lstNoPlayList"
        Me.lstNoPlayList.Size = New System.Drawing.Size(348, 81)
        Me.lstNoPlayList.TabIndex = 1
        Me.lstNoPlayList.UseCompatibleStateImageBehavior = False
        Me.lstNoPlayList.View = System.Windows.Forms.View.Details
        '
        'chkNoPlay
        '
        Me.chkNoPlay.AutoSize = True
        Me.chkNoPlay.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkNoPlay.Location = New System.Drawing.Point(20, 12)
        Me.chkNoPlay.Name = "chkNoPlay"
        Me.chkNoPlay.Size = New System.Drawing.Size(258, 18)
        Me.chkNoPlay.TabIndex = 0
        Me.chkNoPlay.Text = "以下のファイルはリスト演奏時に演奏しない"
        Me.chkNoPlay.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 379)
        Me.Controls.Add(Me.pnlViewWindow)
        Me.Controls.Add(Me.pnlViewTree)
        Me.Controls.Add(Me.pnlViewList)
        Me.Controls.Add(Me.pnlPlay)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.trvMenu)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "初音 - 設定"
        Me.pnlViewTree.ResumeLayout(False)
        Me.pnlViewList.ResumeLayout(False)
        Me.pnlViewList.PerformLayout()
        Me.pnlListSubDir.ResumeLayout(False)
        Me.pnlListSubDir.PerformLayout()
        CType(Me.nupSubDir, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlViewWindow.ResumeLayout(False)
        Me.pnlViewWindow.PerformLayout()
        CType(Me.nudOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPlay.ResumeLayout(False)
        Me.pnlPlay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents trvMenu As System.Windows.Forms.TreeView
    Friend WithEvents dlgFont As System.Windows.Forms.FontDialog
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlViewTree As System.Windows.Forms.Panel
    Friend WithEvents lblTreePreview As System.Windows.Forms.Label
    Friend WithEvents btnTreeBackColor As System.Windows.Forms.Button
    Friend WithEvents btnTreeFontColor As System.Windows.Forms.Button
    Friend WithEvents btnTreeFont As System.Windows.Forms.Button
    Friend WithEvents lblTreeFont As System.Windows.Forms.Label
    Friend WithEvents pnlViewList As System.Windows.Forms.Panel
    Friend WithEvents lblListPreview As System.Windows.Forms.Label
    Friend WithEvents btnListBackColor As System.Windows.Forms.Button
    Friend WithEvents btnListFontColor As System.Windows.Forms.Button
    Friend WithEvents btnListFont As System.Windows.Forms.Button
    Friend WithEvents lblListFont As System.Windows.Forms.Label
    Friend WithEvents pnlListSubDir As System.Windows.Forms.Panel
    Friend WithEvents chkListSubDirView As System.Windows.Forms.CheckBox
    Friend WithEvents lblText_SubDir As System.Windows.Forms.Label
    Friend WithEvents nupSubDir As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkListSubDir As System.Windows.Forms.CheckBox
    Friend WithEvents pnlPlay As System.Windows.Forms.Panel
    Friend WithEvents pnlViewWindow As System.Windows.Forms.Panel
    Friend WithEvents nudOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents trbOpacity As System.Windows.Forms.TrackBar
    Friend WithEvents lblTextOpacity As System.Windows.Forms.Label
    Friend WithEvents cmbNoPlayList2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNoPlayList As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbNoPlayList As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelNoPlayList As System.Windows.Forms.Button
    Friend WithEvents btnAddNoPlayList As System.Windows.Forms.Button
    Friend WithEvents lstNoPlayList As System.Windows.Forms.ListView
    Friend WithEvents chkNoPlay As System.Windows.Forms.CheckBox
End Class
