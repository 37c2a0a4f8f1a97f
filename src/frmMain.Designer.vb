<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tscToolStrip = New System.Windows.Forms.ToolStripContainer()
        Me.sspStatus = New System.Windows.Forms.StatusStrip()
        Me.sslWork = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sslDeviceInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.prbDeviceSize = New System.Windows.Forms.ToolStripProgressBar()
        Me.sptContainer = New System.Windows.Forms.SplitContainer()
        Me.tbcTree = New System.Windows.Forms.TabControl()
        Me.TabFolder = New System.Windows.Forms.TabPage()
        Me.trvDir = New System.Windows.Forms.TreeView()
        Me.TabLib = New System.Windows.Forms.TabPage()
        Me.trvLib = New System.Windows.Forms.TreeView()
        Me.ltvFile = New System.Windows.Forms.ListView()
        Me.trbTime = New System.Windows.Forms.TrackBar()
        Me.mnuFile = New System.Windows.Forms.MenuStrip()
        Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPlayMusic = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsPlay = New System.Windows.Forms.ToolStrip()
        Me.tsbPlay = New System.Windows.Forms.ToolStripButton()
        Me.tsbPause = New System.Windows.Forms.ToolStripButton()
        Me.tsbStop = New System.Windows.Forms.ToolStripButton()
        Me.tsbBack = New System.Windows.Forms.ToolStripButton()
        Me.tsbNext = New System.Windows.Forms.ToolStripButton()
        Me.ilsIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.tsmConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.tscToolStrip.BottomToolStripPanel.SuspendLayout()
        Me.tscToolStrip.ContentPanel.SuspendLayout()
        Me.tscToolStrip.TopToolStripPanel.SuspendLayout()
        Me.tscToolStrip.SuspendLayout()
        Me.sspStatus.SuspendLayout()
        Me.sptContainer.Panel1.SuspendLayout()
        Me.sptContainer.Panel2.SuspendLayout()
        Me.sptContainer.SuspendLayout()
        Me.tbcTree.SuspendLayout()
        Me.TabFolder.SuspendLayout()
        Me.TabLib.SuspendLayout()
        CType(Me.trbTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuFile.SuspendLayout()
        Me.tlsPlay.SuspendLayout()
        Me.SuspendLayout()
        '
        'tscToolStrip
        '
        '
        'tscToolStrip.BottomToolStripPanel
        '
        Me.tscToolStrip.BottomToolStripPanel.Controls.Add(Me.sspStatus)
        '
        'tscToolStrip.ContentPanel
        '
        Me.tscToolStrip.ContentPanel.Controls.Add(Me.sptContainer)
        Me.tscToolStrip.ContentPanel.Size = New System.Drawing.Size(621, 388)
        Me.tscToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tscToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.tscToolStrip.Name = "tscToolStrip"
        Me.tscToolStrip.Size = New System.Drawing.Size(621, 462)
        Me.tscToolStrip.TabIndex = 0
        Me.tscToolStrip.Text = "ToolStripContainer1"
        '
        'tscToolStrip.TopToolStripPanel
        '
        Me.tscToolStrip.TopToolStripPanel.Controls.Add(Me.mnuFile)
        Me.tscToolStrip.TopToolStripPanel.Controls.Add(Me.tlsPlay)
        ' Both rows, menu and toolbar: Mono's ToolStripPanel sizes itself to the first row only.
        Me.tscToolStrip.TopToolStripPanel.AutoSize = False
        Me.tscToolStrip.TopToolStripPanel.Size = New System.Drawing.Size(621, 49)
        '
        'sspStatus
        '
        Me.sspStatus.Dock = System.Windows.Forms.DockStyle.None
        Me.sspStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sslWork, Me.sslDeviceInfo, Me.prbDeviceSize})
        Me.sspStatus.Location = New System.Drawing.Point(0, 0)
        Me.sspStatus.Name = "sspStatus"
        Me.sspStatus.Size = New System.Drawing.Size(621, 25)
        Me.sspStatus.TabIndex = 0
        '
        'sslWork
        '
        Me.sslWork.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.sslWork.Name = "sslWork"
        Me.sslWork.Size = New System.Drawing.Size(464, 20)
        Me.sslWork.Spring = True
        Me.sslWork.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sslDeviceInfo
        '
        Me.sslDeviceInfo.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.sslDeviceInfo.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.sslDeviceInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.sslDeviceInfo.Name = "sslDeviceInfo"
        Me.sslDeviceInfo.Size = New System.Drawing.Size(40, 20)
        Me.sslDeviceInfo.Text = "X:\"
        Me.sslDeviceInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'prbDeviceSize
        '
        Me.prbDeviceSize.Name = "prbDeviceSize"
        Me.prbDeviceSize.Size = New System.Drawing.Size(100, 19)
        Me.prbDeviceSize.Step = 5
        '
        'sptContainer
        '
        Me.sptContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sptContainer.Location = New System.Drawing.Point(0, 0)
        Me.sptContainer.Name = "sptContainer"
        '
        'sptContainer.Panel1
        '
        Me.sptContainer.Panel1.Controls.Add(Me.tbcTree)
        '
        'sptContainer.Panel2
        '
        Me.sptContainer.Panel2.Controls.Add(Me.ltvFile)
        Me.sptContainer.Panel2.Controls.Add(Me.trbTime)
        Me.sptContainer.Size = New System.Drawing.Size(621, 388)
        Me.sptContainer.SplitterDistance = 306
        Me.sptContainer.TabIndex = 0
        '
        'tbcTree
        '
        Me.tbcTree.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tbcTree.Controls.Add(Me.TabFolder)
        Me.tbcTree.Controls.Add(Me.TabLib)
        Me.tbcTree.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbcTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcTree.HotTrack = True
        Me.tbcTree.Location = New System.Drawing.Point(0, 0)
        Me.tbcTree.Name = "tbcTree"
        Me.tbcTree.SelectedIndex = 0
        Me.tbcTree.Size = New System.Drawing.Size(306, 388)
        Me.tbcTree.TabIndex = 0
        '
        'TabFolder
        '
        Me.TabFolder.Controls.Add(Me.trvDir)
        Me.TabFolder.Location = New System.Drawing.Point(4, 24)
        Me.TabFolder.Name = "TabFolder"
        Me.TabFolder.Padding = New System.Windows.Forms.Padding(3)
        Me.TabFolder.Size = New System.Drawing.Size(298, 360)
        Me.TabFolder.TabIndex = 0
        Me.TabFolder.Text = "Folder"
        Me.TabFolder.UseVisualStyleBackColor = True
        '
        'trvDir
        '
        Me.trvDir.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvDir.Location = New System.Drawing.Point(3, 3)
        Me.trvDir.Name = "trvDir"
        Me.trvDir.Size = New System.Drawing.Size(292, 354)
        Me.trvDir.TabIndex = 0
        '
        'TabLib
        '
        Me.TabLib.Controls.Add(Me.trvLib)
        Me.TabLib.Location = New System.Drawing.Point(4, 24)
        Me.TabLib.Name = "TabLib"
        Me.TabLib.Padding = New System.Windows.Forms.Padding(3)
        Me.TabLib.Size = New System.Drawing.Size(298, 360)
        Me.TabLib.TabIndex = 1
        Me.TabLib.Text = "Liblary"
        Me.TabLib.UseVisualStyleBackColor = True
        '
        'trvLib
        '
        Me.trvLib.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvLib.Location = New System.Drawing.Point(3, 3)
        Me.trvLib.Name = "trvLib"
        Me.trvLib.Size = New System.Drawing.Size(292, 354)
        Me.trvLib.TabIndex = 0
        '
        'ltvFile
        '
        Me.ltvFile.AllowColumnReorder = True
        Me.ltvFile.BackgroundImageTiled = True
        Me.ltvFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ltvFile.FullRowSelect = True
        Me.ltvFile.Location = New System.Drawing.Point(0, 25)
        Me.ltvFile.Name = "ltvFile"
        Me.ltvFile.Size = New System.Drawing.Size(311, 363)
        Me.ltvFile.TabIndex = 1
        Me.ltvFile.UseCompatibleStateImageBehavior = False
        Me.ltvFile.View = System.Windows.Forms.View.Details
        '
        'trbTime
        '
        Me.trbTime.AutoSize = False
        Me.trbTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.trbTime.LargeChange = 100
        Me.trbTime.Location = New System.Drawing.Point(0, 0)
        Me.trbTime.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.trbTime.Maximum = 1000
        Me.trbTime.Name = "trbTime"
        Me.trbTime.Size = New System.Drawing.Size(311, 25)
        Me.trbTime.TabIndex = 0
        Me.trbTime.TabStop = False
        Me.trbTime.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'mnuFile
        '
        Me.mnuFile.Dock = System.Windows.Forms.DockStyle.None
        Me.mnuFile.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.mnuFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmPlayMusic, Me.tsmTool, Me.tsmHelp})
        Me.mnuFile.Location = New System.Drawing.Point(0, 0)
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(621, 24)
        Me.mnuFile.TabIndex = 0
        Me.mnuFile.Text = "MenuStrip1"
        '
        'tsmFile
        '
        Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmExit})
        Me.tsmFile.Name = "tsmFile"
        Me.tsmFile.Size = New System.Drawing.Size(100, 20)
        Me.tsmFile.Text = "ファイル(&F)"
        '
        'tsmExit
        '
        Me.tsmExit.Name = "tsmExit"
        Me.tsmExit.Size = New System.Drawing.Size(152, 22)
        Me.tsmExit.Text = "終了(&X)"
        '
        'tsmPlayMusic
        '
        Me.tsmPlayMusic.Name = "tsmPlayMusic"
        Me.tsmPlayMusic.Size = New System.Drawing.Size(77, 20)
        Me.tsmPlayMusic.Text = "演奏(&P)"
        '
        'tsmTool
        '
        Me.tsmTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmConfig})
        Me.tsmTool.Name = "tsmTool"
        Me.tsmTool.Size = New System.Drawing.Size(92, 20)
        Me.tsmTool.Text = "ツール(&T)"
        '
        'tsmHelp
        '
        Me.tsmHelp.Name = "tsmHelp"
        Me.tsmHelp.Size = New System.Drawing.Size(92, 20)
        Me.tsmHelp.Text = "ヘルプ(&H)"
        '
        'tlsPlay
        '
        Me.tlsPlay.Dock = System.Windows.Forms.DockStyle.None
        Me.tlsPlay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbPlay, Me.tsbPause, Me.tsbStop, Me.tsbBack, Me.tsbNext})
        Me.tlsPlay.Location = New System.Drawing.Point(3, 24)
        Me.tlsPlay.Name = "tlsPlay"
        Me.tlsPlay.Size = New System.Drawing.Size(127, 25)
        Me.tlsPlay.TabIndex = 1
        '
        'tsbPlay
        '
        Me.tsbPlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPlay.Image = CType(resources.GetObject("tsbPlay.Image"), System.Drawing.Image)
        Me.tsbPlay.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbPlay.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.tsbPlay.Name = "tsbPlay"
        Me.tsbPlay.Size = New System.Drawing.Size(23, 22)
        Me.tsbPlay.Text = "再生"
        Me.tsbPlay.ToolTipText = "再生"
        '
        'tsbPause
        '
        Me.tsbPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPause.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tsbPause.Image = CType(resources.GetObject("tsbPause.Image"), System.Drawing.Image)
        Me.tsbPause.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPause.Name = "tsbPause"
        Me.tsbPause.Size = New System.Drawing.Size(23, 22)
        Me.tsbPause.Text = "一時停止"
        Me.tsbPause.ToolTipText = "一時停止"
        '
        'tsbStop
        '
        Me.tsbStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbStop.Image = CType(resources.GetObject("tsbStop.Image"), System.Drawing.Image)
        Me.tsbStop.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbStop.Name = "tsbStop"
        Me.tsbStop.Size = New System.Drawing.Size(23, 22)
        Me.tsbStop.Text = "停止"
        Me.tsbStop.ToolTipText = "停止"
        '
        'tsbBack
        '
        Me.tsbBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBack.Image = CType(resources.GetObject("tsbBack.Image"), System.Drawing.Image)
        Me.tsbBack.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBack.Name = "tsbBack"
        Me.tsbBack.Size = New System.Drawing.Size(23, 22)
        Me.tsbBack.Text = "前曲"
        Me.tsbBack.ToolTipText = "前曲"
        '
        'tsbNext
        '
        Me.tsbNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNext.Image = CType(resources.GetObject("tsbNext.Image"), System.Drawing.Image)
        Me.tsbNext.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNext.Name = "tsbNext"
        Me.tsbNext.Size = New System.Drawing.Size(23, 22)
        Me.tsbNext.Text = "次曲"
        Me.tsbNext.ToolTipText = "次曲"
        '
        'ilsIcon
        '
        Me.ilsIcon.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilsIcon.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilsIcon.TransparentColor = System.Drawing.Color.Transparent
        '
        'tsmConfig
        '
        Me.tsmConfig.Name = "tsmConfig"
        Me.tsmConfig.Size = New System.Drawing.Size(152, 22)
        Me.tsmConfig.Text = "設定(&S)"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(621, 462)
        Me.Controls.Add(Me.tscToolStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuFile
        Me.Name = "frmMain"
        Me.Text = "初音"
        Me.tscToolStrip.BottomToolStripPanel.ResumeLayout(False)
        Me.tscToolStrip.BottomToolStripPanel.PerformLayout()
        Me.tscToolStrip.ContentPanel.ResumeLayout(False)
        Me.tscToolStrip.TopToolStripPanel.ResumeLayout(False)
        Me.tscToolStrip.TopToolStripPanel.PerformLayout()
        Me.tscToolStrip.ResumeLayout(False)
        Me.tscToolStrip.PerformLayout()
        Me.sspStatus.ResumeLayout(False)
        Me.sspStatus.PerformLayout()
        Me.sptContainer.Panel1.ResumeLayout(False)
        Me.sptContainer.Panel2.ResumeLayout(False)
        Me.sptContainer.ResumeLayout(False)
        Me.tbcTree.ResumeLayout(False)
        Me.TabFolder.ResumeLayout(False)
        Me.TabLib.ResumeLayout(False)
        CType(Me.trbTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuFile.ResumeLayout(False)
        Me.mnuFile.PerformLayout()
        Me.tlsPlay.ResumeLayout(False)
        Me.tlsPlay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tscToolStrip As System.Windows.Forms.ToolStripContainer
    Friend WithEvents sptContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents tbcTree As System.Windows.Forms.TabControl
    Friend WithEvents TabFolder As System.Windows.Forms.TabPage
    Friend WithEvents TabLib As System.Windows.Forms.TabPage
    Friend WithEvents trvDir As System.Windows.Forms.TreeView
    Friend WithEvents trvLib As System.Windows.Forms.TreeView
    Friend WithEvents ilsIcon As System.Windows.Forms.ImageList
    Friend WithEvents mnuFile As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPlayMusic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsPlay As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbPlay As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents sspStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents sslWork As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sslDeviceInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents prbDeviceSize As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ltvFile As System.Windows.Forms.ListView
    Friend WithEvents trbTime As System.Windows.Forms.TrackBar
    Friend WithEvents tsmConfig As System.Windows.Forms.ToolStripMenuItem
End Class
