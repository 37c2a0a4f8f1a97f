''' <summary>
''' Main window of an MP3 player: on load it starts the clsBASS engine with settings from
''' FirstSong.ini, restores the window and list layout, loads display and skip settings through
''' LoadConfig, builds the folder tree and fills the file list for the saved folder. Choosing a
''' folder fills ltvFile with one row per .mp3 file, built from ID3 text frames by MakeItem, plus
''' optional folder rows whose Name starts with "@". Playback state lives in two keys,
''' strPlayFilePath and strNextFilePath, which hold the Name (full path) of the playing row and of
''' the row queued in the engine. Every place that queues a song uses the same rule: take the next
''' row, wrap to 0, step over one folder row, pass the result through CheckNoPlayList when skipping
''' is on, then call NextIndex. The engine's NextPlay event moves the queued key into the playing
''' key, and closing the form shuts the engine down and writes the layout back through SaveIni.
''' </summary>
Public Class frmMain
    'ツリーコントロール操作クラス
    Private WithEvents cTF As clsTreeFolder
    'MP3操作クラス
    Private WithEvents cMP3Play As clsBASS

    'ヘッダーID格納用ArrayList
    Private HeaderID() As String
    ''' <summary>
    ''' Runs parallel to HeaderID, one entry per column: the text placed between braces of a
    ''' String.Format item, so "0" shows the value as is and "0,-20" pads it left-aligned to 20
    ''' characters.
    ''' </summary>
    Private strItemFormat() As String

    'ファイル名、サイズのインデックス
    Private intTitleIndex As Integer
    ''' <summary>
    ''' Both indices come from the [List] File and Size keys and default to 0. When both are 0 they
    ''' share one column, and the title fallback in MakeItem fills it first, so the size fallback
    ''' then finds it non-empty and is skipped.
    ''' </summary>
    Private intSizeIndex As Integer

    'トラックバー移動中
    Private blnTime As Boolean = False
    'ソートスイッチ
    Private flgSort As Integer = 0
    '再生中フォルダパス
    Private strPlayFilePath As String = String.Empty
    '次曲フォルダパス
    Private strNextFilePath As String = String.Empty

    'サブディレクトリサーチ
    Private blnSubDir As Boolean = True
    'サブディレクトリの場合に変わりを強制的に表示
    Private blnShowDir As Boolean = True


    'サブディレクトリのサーチ階層
    Private HierarchyLevel As Integer = 1

    'パス読しない
    Private blnNoPlayList As Boolean = False

    '読飛設定部構造体
    Private Structure NoPlayList
        '読飛のタイプ
        '0=ファイル名
        '1=タイトル
        Dim TAGTYPE As Integer
        'タグに検索する文字列
        Dim TEXT As String
        '文字を含む→真
        '文字を含まない→偽
        Dim CONTAIN As Boolean
    End Structure
    ''' <summary>
    ''' Sized Count+1 by LoadConfig; slots past the last TAG_nn keep default values (TAGTYPE 0, TEXT
    ''' Nothing, CONTAIN False), and CheckNoPlayList stops its scan at the first type-0 slot with
    ''' Nothing text.
    ''' </summary>
    Dim struNoPlayList() As NoPlayList


    '初期化
    Public Sub New()

        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加
    End Sub

    '終了処理
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Both calls share one Try, so an exception from EnginFinalize also skips SaveIni, and the
        ' close goes ahead either way.
        Try
            'エンジン終了処理
            cMP3Play.EnginFinalize()

            '設定保存
            SaveIni()

        Catch ex As Exception

        End Try

    End Sub

    '起動処理
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'クラス初期化
        cMP3Play = New clsBASS()

        ' The engine must be ready before LoadIni runs, because filling the list queues a song in
        ' it.
        If Not EnginInit() Then
            MessageBox.Show("初期化に失敗しました", "FirstSong", MessageBoxButtons.OK)
            Me.Close()
            ' Clears the stored frequency so the next start's EnginInit falls back to its 44100
            ' default.
            Dim cRWini As New clsRWini
            cRWini.FullPath = Application.StartupPath & "\FirstSong.ini"
            cRWini.Section = "etc"
            cRWini.Key = "Freq"
            cRWini.SetStringValue("")
            ' Leaves before LoadIni, so no tree or list is built for a form that is closing.
            Exit Sub
        End If

        '設定読込
        LoadIni()

    End Sub

    '設定読込
    Private Sub LoadIni()
        Dim cRWini As New clsRWini
        Dim strHeader() As String
        Dim strHeaderSplit() As String
        Dim strHeaderElement As String
        Dim I As Integer

        ' Every key below is applied only when its value is non-empty, so a missing setting leaves
        ' the designer value in place.
        cRWini.FullPath = Application.StartupPath & "\FirstSong.ini"

        '位置復元
        cRWini.Section = "Window"
        ' X, Y, Width and Height are written by SaveIni only while the window is in the Normal
        ' state.
        cRWini.Key = "X"
        Dim strIniData As String = cRWini.GetStringValue
        If strIniData.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            Me.Left = CInt(strIniData)
        End If

        cRWini.Key = "Y"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            Me.Top = CInt(strIniData)
        End If

        cRWini.Key = "Width"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            Me.Width = CInt(strIniData)
        End If

        cRWini.Key = "Height"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            Me.Height = CInt(strIniData)
        End If

        cRWini.Key = "WindowState"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            ' The state is stored as the enum's integer, for example 2 for Maximized; size and
            ' position are applied before it.
            Me.WindowState = CInt(strIniData)
        End If

        cRWini.Key = "Split"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            Me.sptContainer.SplitterDistance = CInt(strIniData)
        End If

        '幅復元
        cRWini.Section = "List"
        cRWini.Key = "Columns"
        ' Columns is a comma-separated list of header texts, one column each, with widths from
        ' ColumWidth_00, ColumWidth_01 and so on, default 120. For example "Title,Artist,Size"
        ' gives three columns; an empty value still splits into one element, giving one column
        ' with an empty header.
        strHeaderSplit = cRWini.GetStringValue.Split(",")
        I = 0

        For Each strHeaderElement In strHeaderSplit
            cRWini.Key = "ColumWidth_" & I.ToString("00")
            strIniData = cRWini.GetStringValue()
            If strIniData.Equals(String.Empty) Then
                Me.ltvFile.Columns.Add(strHeaderElement, 120, HorizontalAlignment.Left)
            Else
                Me.ltvFile.Columns.Add(strHeaderElement, CInt(strIniData), HorizontalAlignment.Left)
            End If
            I += 1
        Next

        cRWini.Key = "ID"
        ' One comma-separated entry per column; MakeItem reads HeaderID(I) for every column index,
        ' and each entry may list several frame IDs separated by ";".
        strHeader = cRWini.GetStringValue.Split(",")
        ReDim HeaderID(strHeader.Length - 1)
        HeaderID = strHeader.Clone()


        ' FORMAT_00, FORMAT_01 and so on are read for each ID entry and kept as raw text for
        ' MakeItem's format items.
        ReDim strItemFormat(strHeader.Length - 1)
        For I = 0 To strHeader.Length - 1
            cRWini.Key = "FORMAT_" & I.ToString("00")
            strIniData = cRWini.GetStringValue()
            strItemFormat(I) = strIniData
        Next

        cRWini.Key = "File"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            ' Column that shows the title; MakeItem fills it with the file name when no frame
            ' gives a value, and type-1 skip rules test it.
            intTitleIndex = 0
        Else
            intTitleIndex = CInt(strIniData)
        End If

        cRWini.Key = "Size"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            intSizeIndex = 0
        Else
            ' Column that gets the size in kilobytes when no frame gives a value.
            intSizeIndex = CInt(strIniData)
        End If


        '設定読込
        LoadConfig()

        'ツリー初期化
        'クラス初期化
        cTF = New clsTreeFolder
        ' TreeView and ImageList are assigned before Clear and Create, which build nodes into
        ' them.
        With cTF
            .TreeView = Me.trvDir
            .ImageList = Me.ilsIcon
            .IconMode = clsTreeFolder.DisplayIconMode.Folder

            'ツリー構築用
            .Clear()
            cRWini.Section = "Tree"
            cRWini.Key = "Path"
            strIniData = cRWini.GetStringValue
            ' Falls back to the current directory when no path is saved or the saved folder no
            ' longer exists; after Create, cTF_Selected is called directly with SelectPath so the
            ' file list is filled for the restored folder.
            If strIniData.Equals(String.Empty) Or Not My.Computer.FileSystem.DirectoryExists(strIniData) Then
                .Create(My.Computer.FileSystem.CurrentDirectory)
            Else
                .Create(strIniData)
            End If

            'これでとりあえず保存パスを呼び出し
            cTF_Selected(cTF.SelectPath)
        End With

    End Sub

    '設定読込
    Private Sub LoadConfig()
        ' Called from LoadIni at startup and again after the config dialog closes, so every
        ' setting here is re-applied from the ini each time, and the skip rules are rebuilt from
        ' scratch.
        Dim cRWini As New clsRWini
        Dim I As Integer
        Dim J As Integer

        Dim intNoPlayListCount As Integer = 0
        cRWini.FullPath = Application.StartupPath & "\FirstSong.ini"
        cRWini.Section = "List"
        ' Any non-empty value, even "0", turns subfolder listing on; only a missing key turns it
        ' off, overriding the field's True default.
        cRWini.Key = "ShowSubDir"
        Dim strIniData As String = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            blnSubDir = False
        Else
            blnSubDir = True
        End If

        cRWini.Key = "ShowDir"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            blnShowDir = False
        Else
            blnShowDir = True
        End If

        ' Depth passed to GetSubDir; the default 1 lists the folder and its direct subfolders
        ' only.
        cRWini.Key = "SearchLevel"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            HierarchyLevel = 1
        Else
            HierarchyLevel = CInt(strIniData)
        End If

        '背景画像ロード
        cRWini.Key = "BackImage"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO NOTHING
        Else
            Me.ltvFile.BackgroundImageTiled = True
            ' The list gets a clone and the bitmap loaded from the path is disposed right away.
            Dim bmp As New Bitmap(strIniData)
            Me.ltvFile.BackgroundImage = CType(bmp.Clone, Image)
            bmp.Dispose()
        End If

        '読込
        cRWini.Key = "FontName"
        Dim strFontName As String = cRWini.GetStringValue
        cRWini.Key = "FontSize"
        Dim strFontSize As String = cRWini.GetStringValue
        cRWini.Key = "FontStyle"
        Dim strFontStyle As String = cRWini.GetStringValue
        ' A font is built only when a name is set; size defaults to 12 points and style to 0
        ' (Regular). Style is the FontStyle flag value, for example 1 for Bold or 3 for Bold with
        ' Italic.
        If strFontName.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            If strFontSize = String.Empty Then
                strFontSize = "12"
            End If
            If strFontStyle = String.Empty Then
                strFontStyle = "0"
            End If
            Me.ltvFile.Font = New System.Drawing.Font(strFontName, CInt(strFontSize), CType(CInt(strFontStyle), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point)
        End If

        '前景色読込
        cRWini.Key = "FontColor"
        strIniData = cRWini.GetStringValue
        If strIniData.Equals(String.Empty) Then
            'DO NOTHING
        Else
            ' Colors are stored as six hex digits RRGGBB; each pair is prefixed with "&H" and
            ' converted to an integer, so "FF8000" gives red 255, green 128, blue 0. A value
            ' shorter than six characters makes Substring throw.
            Me.ltvFile.ForeColor = System.Drawing.Color.FromArgb("&H" + strIniData.Substring(0, 2), "&H" + strIniData.Substring(2, 2), "&H" + strIniData.Substring(4, 2))
        End If

        '背景色読込
        cRWini.Key = "BackColor"
        strIniData = cRWini.GetStringValue
        If strIniData.Equals(String.Empty) Then
            'DO NOTHING
        Else
            Me.ltvFile.BackColor = System.Drawing.Color.FromArgb("&H" + strIniData.Substring(0, 2), "&H" + strIniData.Substring(2, 2), "&H" + strIniData.Substring(4, 2))

        End If

        'ツリー読込
        cRWini.Section = "Tree"
        cRWini.Key = "FontName"
        strFontName = cRWini.GetStringValue
        cRWini.Key = "FontSize"
        strFontSize = cRWini.GetStringValue
        cRWini.Key = "FontStyle"
        strFontStyle = cRWini.GetStringValue
        If strFontName.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            If strFontSize = String.Empty Then
                strFontSize = "12"
            End If
            If strFontStyle = String.Empty Then
                strFontStyle = "0"
            End If
            Me.trvDir.Font = New System.Drawing.Font(strFontName, CInt(strFontSize), CType(CInt(strFontStyle), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point)
        End If

        '前景色読込
        cRWini.Key = "FontColor"
        strIniData = cRWini.GetStringValue
        If strIniData.Equals(String.Empty) Then
            'DO NOTHING
        Else
            Me.trvDir.ForeColor = System.Drawing.Color.FromArgb("&H" + strIniData.Substring(0, 2), "&H" + strIniData.Substring(2, 2), "&H" + strIniData.Substring(4, 2))
        End If

        '背景色読込
        cRWini.Key = "BackColor"
        strIniData = cRWini.GetStringValue
        If strIniData.Equals(String.Empty) Then
            'DO NOTHING
        Else
            Me.trvDir.BackColor = System.Drawing.Color.FromArgb("&H" + strIniData.Substring(0, 2), "&H" + strIniData.Substring(2, 2), "&H" + strIniData.Substring(4, 2))

        End If

        'ツールストリップの背景画像いじり
        cRWini.Section = "ToolStrip"
        'Itemに設定
        cRWini.Key = "BackImage"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO NOTHING
        Else
            ' Each of the six targets gets its own clone of the image, and the loaded bitmap is
            ' then disposed.
            Dim bmp As New Bitmap(strIniData)
            Me.tscToolStrip.TopToolStripPanel.BackgroundImage = CType(bmp.Clone, Image)
            Me.tscToolStrip.BottomToolStripPanel.BackgroundImage = CType(bmp.Clone, Image)
            Me.tscToolStrip.RightToolStripPanel.BackgroundImage = CType(bmp.Clone, Image)
            Me.tscToolStrip.LeftToolStripPanel.BackgroundImage = CType(bmp.Clone, Image)
            Me.mnuFile.BackgroundImage = CType(bmp.Clone, Image)
            Me.tlsPlay.BackgroundImage = CType(bmp.Clone, Image)
            bmp.Dispose()
        End If

        'ウィンドウの透過率設定
        cRWini.Section = "Window"
        cRWini.Key = "Opacity"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO NOTHING
        Else
            ' Form.Opacity takes a fraction, so for example "0.9" gives 90 percent opacity.
            Me.Opacity = CDbl(strIniData)
        End If

        I = 0
        J = 0

        '読飛ロード
        cRWini.Section = "NoPlayList"
        cRWini.Key = "ENABLE"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            'DO　NOTHING
        Else
            ' The number is converted to Boolean: "0" turns skipping off and any other integer
            ' turns it on.
            blnNoPlayList = CInt(strIniData)
        End If

        cRWini.Section = "NoPlayList"
        cRWini.Key = "Count"
        strIniData = cRWini.GetStringValue()
        If strIniData.Equals(String.Empty) Then
            ReDim struNoPlayList(0)
        Else
            ' Count is the highest rule index, not the number of rules: Count 2 makes slots 0 to 2
            ' and reads TAG_00 to TAG_02. With no Count, one slot is made and TAG_00 is still
            ' read.
            ReDim struNoPlayList(CInt(strIniData))
            J = CInt(strIniData)
        End If

        ' Stops at the first missing TAG_nn, so rules must be numbered without gaps.
        Do While J >= I
            cRWini.Key = "TAG_" & I.ToString("00")
            strIniData = cRWini.GetStringValue()
            If strIniData.Equals(String.Empty) Then
                Exit Do
            Else
            ' "ファイル名" selects a match on the full path (type 0) and "タイトル" a match on the title
            ' column (type 1); any other text leaves the slot's type at 0.
            Select Case strIniData
                Case "ファイル名"
                    struNoPlayList(I).TAGTYPE = 0
                Case "タイトル"
                    struNoPlayList(I).TAGTYPE = 1
            End Select

            cRWini.Key = "TEXT_" & I.ToString("00")
            struNoPlayList(I).TEXT = cRWini.GetStringValue()

            cRWini.Key = "CONT_" & I.ToString("00")
            ' Only the exact text "含む" makes the rule match rows that contain TEXT; any other
            ' value, including a missing key, makes it match rows that lack it.
            If cRWini.GetStringValue.Equals("含む") Then
                struNoPlayList(I).CONTAIN = True
            Else
                struNoPlayList(I).CONTAIN = False
            End If
            I += 1
            End If
        Loop

    End Sub

    '設定保存
    Private Sub SaveIni()
        '設定の保存はこいつ
        Dim cRWini As New clsRWini
        Dim I As Integer

        ' Writes back the same file LoadIni reads; column names, IDs and formats are not written
        ' here, only widths.
        cRWini.FullPath = Application.StartupPath & "\FirstSong.ini"

        cRWini.Section = "Window"
        '位置復元
        If Me.WindowState = FormWindowState.Normal Then
            cRWini.Key = "X"
            cRWini.SetStringValue(Me.Left.ToString)
            cRWini.Key = "Y"
            cRWini.SetStringValue(Me.Top.ToString)
            cRWini.Key = "Width"
            cRWini.SetStringValue(Me.Width.ToString)
            cRWini.Key = "Height"
            cRWini.SetStringValue(Me.Height.ToString)
        End If

        cRWini.Key = "WindowState"
        cRWini.SetStringValue(CInt(Me.WindowState))
        cRWini.Key = "Split"
        cRWini.SetStringValue(Me.sptContainer.SplitterDistance.ToString)

        '幅記録
        cRWini.Section = "List"
        ' Widths are saved by position, matching the ColumWidth_nn keys LoadIni reads in the same
        ' order.
        For I = 0 To Me.ltvFile.Columns.Count - 1
            cRWini.Key = "ColumWidth_" & I.ToString("00")
            cRWini.SetStringValue(Me.ltvFile.Columns.Item(I).Width.ToString)
        Next


        'ツリー
        cRWini.Section = "Tree"
        cRWini.Key = "Path"
        ' The selected tree folder is what LoadIni reopens at the next start.
        cRWini.SetStringValue(cTF.SelectPath)

    End Sub

    'ディレクトリが選択されたよ
    Private Sub cTF_Selected(ByVal Path As String) Handles cTF.Selected
        ' Rebuilds the list for a folder: the queued path in the engine is cleared first, rows are
        ' added inside BeginUpdate/EndUpdate, the playing row is highlighted again if present, and
        ' the Finally block queues the next song from the playing row's position.
        Dim I As Integer

        '処理中カーソル
        Me.Cursor = Cursors.WaitCursor

        '次曲フォルダのパスをクリア
        cMP3Play.NextFullPath = String.Empty

        '再描画一時停止
        Me.ltvFile.BeginUpdate()

        ' Any exception, such as a folder that cannot be read, ends the fill early; the Finally
        ' block still restores drawing and the cursor and queues a song if any rows were added.
        Try
            Dim cFIB As IO.FileInfo
            Dim cDIB As IO.DirectoryInfo

            Me.ltvFile.Items.Clear()

            cDIB = New IO.DirectoryInfo(Path)


            If blnSubDir Then
                'サブディレクトリ含有
                Dim ArrayList As New ArrayList()
                ' The chosen folder comes first, then GetSubDir appends subfolders depth first, so
                ' each folder's files follow its own row.
                ArrayList.Add(cDIB.FullName)

                'サブディレクトリスキャン
                GetSubDir(cDIB.FullName, ArrayList, HierarchyLevel)
                For Each ALItem As String In ArrayList
                    Dim flgCount As Integer = 0

                    ' With blnShowDir, each folder gets a row whose title column shows the part of
                    ' its path after Path, prefixed with "."; when Path is "C:\Music\", the folder
                    ' "C:\Music\Rock" shows as ".\Rock".
                    If blnShowDir Then
                        '強制表示するので表示
                        Dim saSubItems(Me.ltvFile.Columns.Count - 1) As String

                        'こんな感じでカラム対応
                        'ファイル名とサイズをあらかじめ検出したインデックス対応

                        saSubItems(intTitleIndex) = "." & Mid(ALItem, Len(Path))
                        'アイテム生成
                        Dim LVI As New ListViewItem(saSubItems)
                        'タグにフルパス
                        LVI.Tag = ALItem
                        'なんかちゃんとした使い方聞いておかないとまずいから
                        'とりあえず記録
                        LVI.Name = "@" & ALItem
                        Me.ltvFile.Items.Add(LVI)
                    End If

                    ' Only *.mp3 files directly in each listed folder are added; deeper levels
                    ' come from their own entries in the list.
                    cDIB = New IO.DirectoryInfo(ALItem)

                    For Each cFIB In cDIB.GetFiles("*.mp3")
                        Me.ltvFile.Items.Add(MakeItem(cFIB))
                        flgCount += 1
                    Next

                    ' The folder row was the last item added before its files, so when a folder
                    ' has no mp3 files that last item is its own row, and removing it keeps empty
                    ' folders out of the list.
                    If blnShowDir Then
                        If flgCount = 0 Then
                            Me.ltvFile.Items.Remove(Me.ltvFile.Items.Item(Me.ltvFile.Items.Count - 1))
                        End If
                    End If

                Next
            Else
                'サブディレクトリ探さない
                For Each cFIB In cDIB.GetFiles("*.mp3")
                    Me.ltvFile.Items.Add(MakeItem(cFIB))
                Next
            End If

            'ちゃんと流れてないのでまだインデックスがあったら描画
            I = Me.ltvFile.Items.IndexOfKey(strPlayFilePath)
            ' The playing song may still be in the new list; its row is highlighted again because
            ' the rows were rebuilt with default colors.
            If I > -1 Then
                SetListItemColor(False, I)

            End If


        Catch ex As Exception
            'フォルダーエラー以外だったら
            '無茶しないほうがいいみたいなので

        Finally
            '再描画許可
            Me.ltvFile.EndUpdate()

            '通常カーソル
            Me.Cursor = Cursors.Default

            '順番セット
            If Me.ltvFile.Items.Count > 0 Then
                'NowPlayingのインデックスセット
                I += 1
                If I > Me.ltvFile.Items.Count - 1 Then
                    '最後ならはじっこへ
                    I = 0
                End If

                'もしリリースしてるのが強制表示アイテムならその次のアイテムをインデックスに
                If Me.ltvFile.Items(I).Name.Chars(0) = "@" Then
                    I += 1
                End If

                ' With skipping on, the queued row moves forward past rows matched by the skip
                ' rules.
                If blnNoPlayList Then
                    I = CheckNoPlayList(I)
                End If

                ' Hands the chosen row's path to the engine as the next song to play.
                NextIndex(I)
            End If
        End Try

    End Sub

    'サブディレクトリ取得
    Private Sub GetSubDir(ByVal BaseDir As String, ByRef SubDirList As ArrayList, ByVal Level As Integer)

        ' Level is the remaining depth: at 0 the loop exits before adding anything. From C:\A with
        ' Level 2 and a tree B\C, B is added, then C at Level 1, and the call at Level 0 adds
        ' nothing.
        For Each strPath As String In System.IO.Directory.GetDirectories(BaseDir)

            'サブディレクトリなら
            If Level = 0 Then
                Exit For
            End If

            SubDirList.Add(strPath)
            ' An exception while listing a child's own subfolders, such as denied access, removes
            ' that child from the list; an exception on BaseDir itself goes to the caller.
            Try
                GetSubDir(strPath, SubDirList, Level - 1)
            Catch ex As System.Exception
                'アクセス権がないならはずす！！！
                SubDirList.Remove(strPath)
            End Try

        Next

    End Sub

    'リストアイテム生成！
    Private Function MakeItem(ByVal FileInfo As System.IO.FileInfo) As System.Windows.Forms.ListViewItem
        ' Reads the file's ID3 tag as Shift-JIS and builds one cell per column: the entry in
        ' HeaderID is split on ";" and the first frame ID with a non-empty value wins. For example
        ' "TIT2;TIT1" with an empty TIT2 and TIT1 "Intro" shows "Intro".
        Dim cID3TAG As New clsID3TAG()

        Dim I As Integer
        Dim I2 As Integer

        Dim strIdData As String = ""
        Dim saHeader() As String
        Dim saSubItems(Me.ltvFile.Columns.Count - 1) As String

        With cID3TAG
            '*****************************
            '読み込みフルパスとかして
            .FullPATH = FileInfo.FullName
            'エンコードモード（とりあえず通常）
            .EncodingMode = clsID3TAG.ENCODING_MODE.SHIFT_JIS
            '読み込み
            .ReadTag()
            '*****************************

            For I = 0 To Me.ltvFile.Columns.Count - 1
                'カンマ区切りのID取得(カラムの数)
                '例えばTPE1とTPE2があったら
                'TPE1でデータを取得→TPE1か空なら　TPE2でデータを取得
                'TPE2まで空ならからっぽにするけど。
                saHeader = HeaderID(I).Split(";")


                'フォーマットが指定されてたらそのフォマットに
                For I2 = 0 To saHeader.Length - 1

                    ' When every frame in the entry is empty, the value left here is the last
                    ' frame's empty text.
                    strIdData = .GetTextFrameData(saHeader(I2))

                    If Not strIdData = String.Empty Then
                        Exit For
                    End If
                Next

                '適した書式で
                saSubItems(I) = String.Format("{" & strItemFormat(I) & "}", strIdData)
            Next

            'もしTITLが空だったらファイル名を突っ込んじまえ！
            If saSubItems(intTitleIndex).Trim = String.Empty Then
                ' The file name is formatted with the title column's format, so padding stays the
                ' same as for tag values.
                saSubItems(intTitleIndex) = String.Format("{" & strItemFormat(intTitleIndex) & "}", FileInfo.Name)
            End If
            If saSubItems(intSizeIndex).Trim = String.Empty Then
                'サイズだったら空の人はキロバイト単位でもどーか
                saSubItems(intSizeIndex) = String.Format("{" & strItemFormat(intSizeIndex) & "}", CInt(FileInfo.Length / 1024).ToString())
            End If

        End With

        ' Name holds the full path and is the key that IndexOfKey looks up for playing and queued
        ' songs. Tag holds the folder.
        Dim LVI As New ListViewItem(saSubItems)
        'パス入れるよ
        LVI.Tag = FileInfo.DirectoryName
        'とりあえず記録
        LVI.Name = FileInfo.FullName
        Return LVI

    End Function

    'エンジン初期化用
    Private Function EnginInit() As Boolean

        'ウィンドウハンドル指定
        cMP3Play.FormHandle = Me.Handle

        ' The window handle is given to the engine before init; frequency defaults to 44100 and
        ' buffer to 0 when the [etc] keys are empty, and the result is True only when the engine
        ' reports Success.
        Dim vFreq As Object
        Dim vBuffer As Object

        Dim cRWini As New clsRWini
        cRWini.FullPath = Application.StartupPath & "\FirstSong.ini"
        cRWini.Section = "etc"

        cRWini.Key = "Freq"
        vFreq = cRWini.GetStringValue
        If vFreq = String.Empty Then
            vFreq = "44100"
        End If

        cRWini.Key = "Buffer"
        vBuffer = cRWini.GetStringValue
        If vBuffer = String.Empty Then
            vBuffer = "0"
        End If
        '初期化

        If cMP3Play.EnginInit(CInt(vFreq), CInt(vBuffer)) = clsBASS.MP3PlayErr.Success Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Position updates are ignored while the user drags the bar (blnTime) and when the time is
    ''' negative or past the song length.
    ''' </summary>
    Private Sub cMP3Play_ChangeTime(ByVal intTime As Integer, ByVal intMaxTime As Integer) Handles cMP3Play.ChangeTime
        If Not blnTime Then
            If intTime < 0 Then
                Exit Sub
            End If
            '1曲まるまる再生が終わった時　例外処理
            If intTime > intMaxTime Then
                Exit Sub
            End If

            ' Maximum is set before Value because a TrackBar rejects a Value above its Maximum.
            Me.trbTime.Maximum = intMaxTime
            Me.trbTime.Value = intTime

            ' A page step is a twelfth of the length, so a length of 240 gives 20.
            Me.trbTime.LargeChange = CInt(intMaxTime / 12)
        End If
    End Sub

    ''' <summary>
    ''' Handler for the engine's NextPlay event: frees the previous file, restores the old row's
    ''' colors, highlights the queued row and shows its title, moves the queued key into the playing
    ''' key, then queues the row after it with the usual next-row rule.
    ''' </summary>
    Private Sub cMP3Play_NextPlay() Handles cMP3Play.NextPlay

        Dim I As Integer
        Dim I2 As Integer

        '前回演奏曲の色戻し
        cMP3Play.FreeOldFile()

        ' Both rows are looked up by key because sorting or refilling the list changes their
        ' positions.
        I = Me.ltvFile.Items.IndexOfKey(strPlayFilePath)

        I2 = Me.ltvFile.Items.IndexOfKey(strNextFilePath)

        '色まわり
        If I > -1 Then
            SetListItemColor(True, I)

        End If
        SetListItemColor(False, I2)


        '再生している曲の情報をセット
        Me.sslWork.Text = Me.ltvFile.Items.Item(I2).SubItems(intTitleIndex).Text
        strPlayFilePath = strNextFilePath
        strNextFilePath = String.Empty


        '次の曲設定
        I2 += 1
        If I2 > Me.ltvFile.Items.Count - 1 Then
            I2 = 0
        End If

        'もしさっき再生したのがリストアイテム扱いされてない第一カラムならもう1つ進ませる
        If Me.ltvFile.Items.Item(I2).Name.Chars(0) = "@" Then
            I2 += 1
        End If

        If blnNoPlayList Then
            I2 = CheckNoPlayList(I2)
        End If

        NextIndex(I2)

    End Sub

    Private Sub cMP3Play_PlayFinish() Handles cMP3Play.PlayFinish
        '終わった時処理
        '次流れてないなら終わったことに

    End Sub

    '曲流れた時
    Private Sub PlayIndex(ByVal intIndex As Integer)
        ' The engine path is set before Play, and the row's Name is recorded as the playing key
        ' that the other handlers look up.
        Dim LVI As ListViewItem
        LVI = Me.ltvFile.Items.Item(intIndex)
        Me.cMP3Play.FullPath = LVI.Name
        strPlayFilePath = LVI.Name
        Me.cMP3Play.Play()
        '曲名表示
        Me.sslWork.Text = LVI.SubItems(intTitleIndex).Text
        LVI = Nothing

        '色変え
        SetListItemColor(False, intIndex)

    End Sub

    ''' <summary>
    ''' strNextFilePath mirrors the engine's queued path so NextPlay and the Next button can find
    ''' the row by key.
    ''' </summary>
    Private Sub NextIndex(ByVal intIndex As Integer)
        Dim LVI As ListViewItem
        LVI = Me.ltvFile.Items.Item(intIndex)
        Me.cMP3Play.NextFullPath = LVI.Name
        strNextFilePath = LVI.Name
        LVI = Nothing

    End Sub

    'ソート
    Private Sub ltvFile_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ltvFile.ColumnClick
        ' The sorter gets the clicked column, the current direction and whether folder rows are
        ' hidden; setting ListViewItemSorter sorts the list.
        Me.ltvFile.ListViewItemSorter = New ListViewItemComparer(e.Column, flgSort, Not blnShowDir)
        ' Toggles between 0 and 1: (0 - 1)^2 is 1 and (1 - 1)^2 is 0.
        flgSort = (flgSort - 1) ^ 2
        '次の曲開始
        Dim I As Integer

        ' Sorting moved the rows, so the queued song is recomputed from the playing row's new
        ' position; with nothing playing, -1 + 1 gives row 0.
        I = Me.ltvFile.Items.IndexOfKey(strPlayFilePath) + 1

        If I > Me.ltvFile.Items.Count - 1 Then

            '最後ならはじっこへ
            I = 0
        End If

        If Me.ltvFile.Items.Item(I).Name.Chars(0) = "@" Then
            I += 1
        End If

        If blnNoPlayList Then
            I = CheckNoPlayList(I)
        End If

        NextIndex(I)
    End Sub


    'ダブルクリックでストリーム開いて再生開始
    Private Sub ltvFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ltvFile.DoubleClick
        Dim I As Integer

        ' Takes the first selected row; tsbPlay calls this only when a row is selected.
        For I = 0 To Me.ltvFile.Items.Count - 1
            If Me.ltvFile.Items(I).Selected = True Then
                '選んだやつ
                Exit For
            End If
        Next

        ' Folder rows are labels and are not played.
        If Me.ltvFile.Items.Item(I).Name.Chars(0) = "@" Then
            '強制表示フォルダーはよけい
            Exit Sub
        End If

        PlayRow(I)
    End Sub

    '指定行を再生して次の曲を設定
    Private Sub PlayRow(ByVal I As Integer)
        ' Restores the old row, plays row I, then queues the row after it with the same wrap,
        ' folder-row and skip-rule steps as the other handlers.
        Dim I2 As Integer

        'ここでキャッチとか厳しいか！！？】

        Try
            '前回演奏曲の色戻し
            I2 = Me.ltvFile.Items.IndexOfKey(strPlayFilePath)
            ' When no row holds the playing key, IndexOfKey gives -1 and the item lookup in
            ' SetListItemColor throws; the empty Catch lets playback start anyway.
            SetListItemColor(True, I2)
            'All Exception
        Catch ex As Exception

        End Try


        PlayIndex(I)

        I2 = I + 1
        If I2 > Me.ltvFile.Items.Count - 1 Then
            '再生順処理
            I2 = 0
        End If

        If Me.ltvFile.Items.Item(I2).Name.Chars(0) = "@" Then
            I2 += 1
        End If

        If blnNoPlayList Then
            I2 = CheckNoPlayList(I2)
        End If

        NextIndex(I2)

    End Sub

    '再生ボタン：選択している曲
    Private Sub tsbPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPlay.Click
        If Me.ltvFile.SelectedItems.Count > 0 Then
            ltvFile_DoubleClick(sender, e)
        End If
    End Sub

    Private Sub tsbPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPause.Click
        cMP3Play.Pause()
    End Sub

    Private Sub tsbStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbStop.Click
        cMP3Play.PlayStop()
    End Sub

    '次曲：予約済みの曲
    Private Sub tsbNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNext.Click
        ' Plays the queued row at once; when the queued key is not in the list, nothing happens.
        Dim I As Integer = Me.ltvFile.Items.IndexOfKey(strNextFilePath)
        If I > -1 Then
            PlayRow(I)
        End If
    End Sub

    '前曲：強制表示フォルダーはよけて、最初なら最後へ
    Private Sub tsbBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBack.Click
        ' Walks backward from the playing row, wrapping to the last row and passing over folder
        ' rows; with nothing playing, -1 steps to -2 and wraps to the last row.
        Dim I As Integer = Me.ltvFile.Items.IndexOfKey(strPlayFilePath)
        If Me.ltvFile.Items.Count = 0 Then
            Exit Sub
        End If
        Do
            I -= 1
            If I < 0 Then
                I = Me.ltvFile.Items.Count - 1
            End If
        Loop While Me.ltvFile.Items.Item(I).Name.Chars(0) = "@"
        PlayRow(I)
    End Sub

    Private Sub tsmExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmExit.Click
        Me.Close()
    End Sub

    '手動クリックイベント主にトラックバー
    Private Sub trbTime_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trbTime.MouseDown
        ' Blocks ChangeTime from moving the bar while the user drags it.
        blnTime = True
    End Sub

    Private Sub trbTime_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trbTime.MouseUp
        ' Seeks to the bar's value on release, in the same units ChangeTime reports.
        Me.cMP3Play.Position = trbTime.Value
        blnTime = False
    End Sub

    '曲順用表示色指定
    '0:流れている曲
    '1:流れていない曲

    Private Sub SetListItemColor(ByVal Flag As Boolean, ByVal intIndex As Integer)
        '流れる場所が残っていたら終わり
        If intIndex > Me.ltvFile.Items.Count - 1 Then
            Exit Sub
        End If

        ' True restores the list's default font and colors; False shows the row bold with fore and
        ' back colors swapped. Indexes past the last row are ignored.
        If Flag Then
            '戻し
            Me.ltvFile.Items.Item(intIndex).Font = _
            New System.Drawing.Font(Me.ltvFile.Font.FontFamily, Me.ltvFile.Font.Size, Me.ltvFile.Font.Style, System.Drawing.GraphicsUnit.Point)
            Me.ltvFile.Items.Item(intIndex).ForeColor = Me.ltvFile.ForeColor
            Me.ltvFile.Items.Item(intIndex).BackColor = Me.ltvFile.BackColor
        Else
            '太字パステル
            Me.ltvFile.Items.Item(intIndex).Font = _
            New System.Drawing.Font(Me.ltvFile.Font.FontFamily, Me.ltvFile.Font.Size, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
            Me.ltvFile.Items.Item(intIndex).ForeColor = Me.ltvFile.BackColor
            Me.ltvFile.Items.Item(intIndex).BackColor = Me.ltvFile.ForeColor
        End If
    End Sub

    '設定呼出
    Private Sub tsmConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmConfig.Click
        '設定保存
        SaveIni()

        ' The layout is saved before the modal dialog and LoadConfig re-reads the ini after it
        ' closes; columns and window bounds are read only by LoadIni at startup.
        Dim cFM As New frmConfig()
        cFM.ShowDialog()

        LoadConfig()
    End Sub

    '読飛判定
    Private Function CheckNoPlayList(ByVal intIndex As Integer, Optional ByVal intStart As Integer = -1) As Integer
        ' intStart is -1 on the first call and then carries the first index checked through the
        ' recursion; IRev is the row being checked and is returned when no rule matches it.
        Dim flgResult As Boolean = False
        Dim I As Integer
        Dim IRev As Integer = intIndex
        Dim strTitle As String
        Dim strFull As String

        strTitle = Me.ltvFile.Items.Item(intIndex).SubItems(intTitleIndex).Text
        strFull = Me.ltvFile.Items.Item(intIndex).Name

        ' The first rule that matches moves on to the next row, so later rules are not tested for
        ' this row.
        For I = 0 To struNoPlayList.Length - 1
            Select Case struNoPlayList(I).TAGTYPE
                Case 0
                    If IsNothing(struNoPlayList(I).TEXT) Then
                        Exit For
                    End If
                    ' A rule fires when "contains TEXT" equals CONTAIN. For example, with CONTAIN
                    ' False and TEXT "live", every row whose full path (Name) lacks "live" is skipped.
                    If strFull.Contains(struNoPlayList(I).TEXT) = struNoPlayList(I).CONTAIN Then
                        flgResult = True
                    End If

                Case 1
                    If strTitle.Contains(struNoPlayList(I).TEXT) = struNoPlayList(I).CONTAIN Then
                        flgResult = True
                    End If
            End Select

            ' For example, with rows 0 to 3, a match on row 1 and no match on row 2, the call for
            ' row 1 returns 2.
            If flgResult Then
                '読飛対象
                intIndex += 1
                If intIndex > Me.ltvFile.Items.Count - 1 Then
                    intIndex = 0
                End If

                If Me.ltvFile.Items.Item(intIndex).Name.Chars(0) = "@" Then
                    intIndex += 1
                End If
                ' On a match, moves to the next row, wrapping to 0 and stepping over one folder
                ' row, then checks again recursively. The returned index is the first row that no
                ' rule matches; when every row matches, the row first checked (intStart) is kept.
                If intStart = -1 Then intStart = IRev
                If intIndex = intStart Then Return intStart
                IRev = CheckNoPlayList(intIndex, intStart)

                Exit For
            End If

        Next

        Return IRev

    End Function

End Class
