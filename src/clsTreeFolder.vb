''' <summary>
''' Turns a caller-supplied TreeView into a folder browser that loads lazily. Create adds one node
''' per logical drive, each with a placeholder child so that it can be expanded. The BeforeExpand
''' handler calls SetSubDir, which replaces the placeholder with the sorted subfolders. The
''' AfterSelect handler stores the chosen node's Tag path and raises Selected. Every node's Tag
''' holds its full path ending in "\", and each child's path is built by appending its name to that
''' Tag. Icons come from the shell for each drive or folder, or from two fixed folder images loaded
''' by GetIcons, all kept in the ImageList by key. Assign TreeView, and also ImageList unless
''' IconMode is NoIcon, before calling Create.
''' </summary>
Public Class clsTreeFolder
    ''' <summary>
    ''' Mirrors the shell's file-info record in ANSI with fixed 260- and 80-character buffers; its
    ''' Marshal.SizeOf is passed as cbFileInfo.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Private Structure SHFILEINFO
        Dim hIcon As IntPtr
        Dim iIcon As Integer
        Dim dwAttributes As Integer
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    <Runtime.InteropServices.DllImport("shell32.dll", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function SHGetFileInfo(ByVal pszPath As String, _
                            ByVal dwFileAttributes As Integer, _
                            ByRef psfi As SHFILEINFO, _
                            ByVal cbFileInfo As Integer, _
                            ByVal uFlags As SHGFI) As IntPtr
    End Function

    ''' <summary>
    ''' Flags for SHGetFileInfo, combined with Or; with ICON the call returns an icon handle that
    ''' has to be released with DestroyIcon.
    ''' </summary>
    Private Enum SHGFI
        LARGEICON = &H0
        SMALLICON = &H1
        OPENICON = &H2
        SHELLICONSIZE = &H4
        PIDL = &H8
        ICON = &H100
        DISPLAYNAME = &H200
        TYPENAME = &H400
        SYSICONINDEX = &H4000
    End Enum

    ''' <summary>
    ''' Orders DirectoryInfo entries by Name with String.Compare, which is culture-aware and
    ''' case-sensitive.
    ''' </summary>
    Private Class DirSorter
        Implements IComparer
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim dirInfoX As System.IO.DirectoryInfo
            Dim dirInfoY As System.IO.DirectoryInfo

            dirInfoX = CType(x, System.IO.DirectoryInfo)
            dirInfoY = CType(y, System.IO.DirectoryInfo)

            Compare = String.Compare(dirInfoX.Name, dirInfoY.Name)
        End Function
    End Class

    <Runtime.InteropServices.DllImport("User32.dll", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Bound to the ANSI entry point; GetIcons asks it for one icon and receives a large and a
    ''' small handle.
    ''' </summary>
    <Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="ExtractIconExA", SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function ExtractIconEx(ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef hiconLarge As IntPtr, ByRef hIconSmall As IntPtr, ByVal nIcons As Integer) As Integer
    End Function

    Public Enum DisplayIconMode
        NoIcon = 0         'アイコンを表示しない
        Folder = 1         'フォルダアイコンのみを表示
        All = 2             '全てのアイコンを表示
    End Enum

    'EVENT
    Public Event Selected(ByVal Path As String)

    '初期化イベントは内部で所有
    Private WithEvents EvtTreeView As TreeView

#Region "Variables"
    Private objTreeView As TreeView
    Private objImgList As ImageList
    ''' <summary>
    ''' The last path reported: set by AfterSelect to the selected node's Tag and by Create to its
    ''' Path argument.
    ''' </summary>
    Private pstrPath As String
    Private pIconMode As DisplayIconMode = DisplayIconMode.Folder

    ''' <summary>
    ''' Image keys of the closed and open folder icons that GetIcons loads for Folder mode.
    ''' </summary>
    Private Const CLOSE_ICON_KEY As String = "CLOSE"
    Private Const OPEN_ICON_KEY As String = "OPEN"
    ''' <summary>
    ''' Key and text of the placeholder child; SetSubDir reads a node's folders only while its first
    ''' child is this placeholder.
    ''' </summary>
    Private Const DUMMY As String = "?"
#End Region


#Region "Property"
    ''' <summary>
    ''' TreeViewコントロールを取得・設定します。
    ''' </summary>
    Public Property TreeView() As TreeView
        Get
            Return objTreeView
        End Get
        Set(ByVal Value As TreeView)
            ' Each assignment adds both handlers again without removing earlier ones, so assigning
            ' the same control twice raises Selected twice per selection.
            objTreeView = Value

            'イベントのハンドリング
            AddHandler objTreeView.BeforeExpand, AddressOf EvtTreeView_BeforeExpand
            AddHandler objTreeView.AfterSelect, AddressOf EvtTreeView_AfterSelect
        End Set
    End Property

    ''' <summary>
    ''' ImageListコントロールを取得・設定します。
    ''' </summary>
    Public Property ImageList() As ImageList
        Get
            Return objImgList
        End Get
        Set(ByVal Value As ImageList)
            objImgList = Value
        End Set
    End Property

    Public ReadOnly Property SelectPath() As String
        Get
            Return pstrPath
        End Get
    End Property

    Public Property IconMode() As DisplayIconMode
        Get
            Return pIconMode
        End Get
        Set(ByVal Value As DisplayIconMode)
            pIconMode = Value
        End Set
    End Property

#End Region


#Region "Public Function"
    ''' <summary>
    ''' TreeViewコントロールの全てのノードをクリアします。
    ''' </summary>
    Public Sub Clear()
        If IsNothing(objTreeView) Then Exit Sub

        objTreeView.Nodes.Clear()
    End Sub


    ''' <summary>
    ''' 初期表示を作成します。
    ''' </summary>
    ''' <param name="Path">初期表示パス</param>
    ''' <returns>True 成功/Flase 失敗</returns>
    ''' <remarks>開始階層のパスを指定することで警報以降のノードを自動展開します。</remarks>
    Public Function Create(ByVal Path As String) As Boolean
        ' Returns False without a TreeView, or without an ImageList when icons are shown. Existing
        ' nodes are kept, and the drive nodes are appended after them.
        If IsNothing(objTreeView) Then Return False

        Dim tmpIcon As System.Drawing.Icon

        Dim ChildNode As TreeNode
        Dim AddNode As TreeNode
        Dim shfi As SHFILEINFO = New SHFILEINFO()

        Dim strDrives() As String
        Dim strDrive As String
        Dim strNodeName As String = String.Empty
        Dim iCount As Integer
        Dim aryPath() As String

        ' Icons need the ImageList, which is attached to the tree and emptied on every Create.
        If (Me.IconMode <> DisplayIconMode.NoIcon) Then
            'アイコン表示の場合はイメージリストコントロールを必須とする対応でいきます。
            If IsNothing(objImgList) Then Return False
            'ImageListをTreeViewに関連付け
            objTreeView.ImageList = objImgList
            '初期化を兼ねてイメージリストをクリア
            objImgList.Images.Clear()
        End If

        ' Folder mode uses the same two fixed images for every subfolder, loaded once here; All
        ' mode fetches a shell icon for each folder in SetSubDir.
        If (Me.IconMode = DisplayIconMode.Folder) Then
            'フォルダアイコンの事前読込み
            Call GetIcons()
        End If

        '更新を一時停止
        objTreeView.BeginUpdate()

        '表示階層のノードを作成
        strDrives = System.Environment.GetLogicalDrives()
        For Each strDrive In strDrives
            'ドライブ情報の取得
            strDrive = strDrive.ToUpper()
            ' Fills in the display name, a small icon handle and its system image index; the icon
            ' is requested and destroyed even in NoIcon mode.
            clsTreeFolder.SHGetFileInfo(strDrive, _
                0, _
                shfi, _
                System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                SHGFI.DISPLAYNAME Or SHGFI.ICON Or SHGFI.SMALLICON)

            'イメージリストにまだ登録されていない場合はイメージリストへ追加
            'Treeviewの階層変更してもイメージリストへの追加はそのまま継続してロードされる
            If Me.IconMode <> DisplayIconMode.NoIcon Then
                ' Images are keyed by system image index, so drives that share an index share one
                ' image.
                If IsNothing(objImgList.Images(shfi.iIcon.ToString)) Then
                    tmpIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                    objImgList.Images.Add(shfi.iIcon.ToString, tmpIcon)
                    tmpIcon.Dispose()
                End If
            End If


            'Icon情報の開放
            clsTreeFolder.DestroyIcon(shfi.hIcon)

            'コントロール一覧に追加
            strNodeName = strDrive.Replace("\", String.Empty)
            With objTreeView
                AddNode = .Nodes.Add(strNodeName, shfi.szDisplayName)
                ' The placeholder makes the drive expandable before any of its folders are read.
                AddNode.Nodes.Add(DUMMY, DUMMY)
                .Nodes(strNodeName).Tag = strDrive

                'ImageListにシェルのアイコンを使用している場合のみ情報設定
                'シェルのアイコンを使用していない場合は値を設定しない <-最初に落ちてました。
                If Me.IconMode <> DisplayIconMode.NoIcon Then
                    .Nodes(strNodeName).ImageKey = shfi.iIcon.ToString
                    .Nodes(strNodeName).SelectedImageKey = shfi.iIcon.ToString
                End If
            End With
        Next
        objTreeView.EndUpdate()

        ' Path looks like "C:\Windows\System32". A part matching no child yields Nothing, and a
        ' further part then returns False. On Unix "/" splits like "\" and the first, empty part is the "/" root.
        aryPath = Path.Replace(IO.Path.DirectorySeparatorChar, "\"c).Split("\"c)
        If aryPath(0) = String.Empty Then aryPath(0) = IO.Path.DirectorySeparatorChar
        ' Example: "C:\Windows" splits into "C:" and "Windows"; a trailing backslash adds an empty
        ' last part, whose lookup yields Nothing.
        ChildNode = objTreeView.Nodes(aryPath(0))

        ' Expand raises BeforeExpand, whose handler runs SetSubDir synchronously, so the child
        ' looked up next already exists. A missing last part leaves ChildNode as Nothing with no
        ' further check, so nothing is selected, yet True is returned.
        For iCount = 1 To aryPath.Length - 1
            If IsNothing(ChildNode) Then Return False
            'サブディレクトリの設定
            ChildNode.Expand()
            ChildNode = ChildNode.Nodes(aryPath(iCount))
        Next

        ' Raises AfterSelect, so Selected fires with the node's Tag, which ends in "\".
        objTreeView.SelectedNode = ChildNode

        ' Overwrites the Tag that AfterSelect just stored, so SelectPath equals the argument as
        ' given.
        pstrPath = Path

        Return True
    End Function
#End Region

#Region "Private Function"
    ''' <summary>
    ''' Expects ParentNode.Tag to hold a directory path ending in "\".
    ''' </summary>
    Private Sub SetSubDir(ByVal ParentNode As TreeNode)
        'objTreeViewに割り当てられたディレクトリ情報を表示する
        Dim di As System.IO.DirectoryInfo
        Dim AddNode As TreeNode
        Dim tmpIcon As System.Drawing.Icon
        Dim shfi As SHFILEINFO = New SHFILEINFO()
        Dim strCloseIcon As String = ""
        Dim strOpenIcon As String = ""

        Dim dirs() As System.IO.DirectoryInfo

        ' A node already loaded has a real folder as its first child, so expanding it again does
        ' not read the disk.
        Try
            '対象となるノードのダミーを削除
            If Not ParentNode.Nodes(0).Text = DUMMY Then Exit Sub
            ' The placeholder is removed before the folder is listed, so if GetDirectories throws,
            ' for example when access is denied, the Catch leaves the node empty and it is never
            ' read again.
            ParentNode.Nodes(DUMMY).Remove()

            '表示対象のディレクトリ情報を取得
            di = New System.IO.DirectoryInfo(ParentNode.Tag)
            shfi = New SHFILEINFO()
            strCloseIcon = ""
            strOpenIcon = ""

            'SubDirectory配下をソートしながら取得
            dirs = di.GetDirectories()
            Array.Sort(dirs, New DirSorter())

            objTreeView.BeginUpdate()
            For Each dirSub As System.IO.DirectoryInfo In dirs
                '表示するディレクトリ情報を設定

                AddNode = ParentNode.Nodes.Add(dirSub.Name, dirSub.Name)
                AddNode.Nodes.Add(DUMMY, DUMMY)

                '表示アイコン名の設定
                Select Case Me.IconMode
                    ' Every folder gets the same two keys loaded by GetIcons.
                    Case DisplayIconMode.Folder
                        'フォルダアイコンを設定
                        strCloseIcon = CLOSE_ICON_KEY
                        strOpenIcon = OPEN_ICON_KEY

                    Case DisplayIconMode.All
                        ' Closed icon, keyed by the folder's system image index.
                        clsTreeFolder.SHGetFileInfo(dirSub.FullName, _
                            0, _
                            shfi, _
                            System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                            SHGFI.ICON Or SHGFI.SMALLICON)

                        'イメージリストコントロールに画像を未登録ならば追加
                        strCloseIcon = shfi.iIcon.ToString
                        If IsNothing(objImgList.Images(strCloseIcon)) Then
                            tmpIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                            objImgList.Images.Add(strCloseIcon, tmpIcon)
                        End If

                        'Icon情報開放("Shell32.dllをロードしない場合最初にここで例外発生しました")
                        clsTreeFolder.DestroyIcon(shfi.hIcon)

                        ' OPENICON gives the open form, which is shown while the folder node is
                        ' selected.
                        clsTreeFolder.SHGetFileInfo(dirSub.FullName, _
                            0, _
                            shfi, _
                            System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                            SHGFI.ICON Or SHGFI.OPENICON Or SHGFI.SMALLICON)

                        strOpenIcon = shfi.iIcon.ToString
                        If IsNothing(objImgList.Images(strOpenIcon)) Then
                            tmpIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                            objImgList.Images.Add(strOpenIcon, tmpIcon)
                            tmpIcon.Dispose()
                        End If

                        'Icon情報の開放(しないと参照を開放する必要がつらそう)
                        clsTreeFolder.DestroyIcon(shfi.hIcon)

                End Select

                'フォルダのフルパスを保持
                With ParentNode
                    ' Tag = parent Tag + name + "\": "C:\" and "Windows" give "C:\Windows\".
                    .Nodes(dirSub.Name).Tag = New System.Text.StringBuilder().Append(.Tag).Append(dirSub.Name).Append("\").ToString

                    '表示するアイコンの設定 (!NoIcon = Icon設定する)
                    If Me.IconMode <> DisplayIconMode.NoIcon Then
                        .Nodes(dirSub.Name).ImageKey = strCloseIcon
                        .Nodes(dirSub.Name).SelectedImageKey = strOpenIcon
                    End If
                End With
            Next

        Catch ex As System.Exception
        Finally
            ' EndUpdate runs even after an exception, so the tree resumes drawing.
            objTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Reads "file,index" strings for the closed (value "3") and open (value "4") folder icons from
    ''' the registry's Shell Icons key, falling back to Shell32.dll in the system folder with index
    ''' 3 or 4. Errors are swallowed, so a failure leaves the remaining key without an image.
    ''' </summary>
    Private Sub GetIcons()
        'フォルダアイコン情報の取得
        Dim tmpIcon As System.Drawing.Icon
        Dim hKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Icons")
        Dim strSysPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
        Dim hiconLarge As IntPtr
        Dim hIconSmall As IntPtr
        Dim aryIcon() As String = Nothing
        Dim strIcon As String = String.Empty

        Try
            strIcon = String.Empty
            If Not IsNothing(hKey) Then
                strIcon = hKey.GetValue("3", String.Empty).ToString
            End If
            If strIcon = String.Empty Then
                strIcon = strSysPath & "\Shell32.dll,3"        'Win9x用(SHELIC32.dllもあり)
            End If

            ' Part 0 is the file and part 1 the icon index; a value without a comma makes
            ' aryIcon(1) throw.
            aryIcon = strIcon.Split(","c)

            'アイコンのロード
            clsTreeFolder.ExtractIconEx(aryIcon(0), CType(aryIcon(1), Integer), hiconLarge, hIconSmall, 1)
            ' Only the small icon becomes the image; both handles from ExtractIconEx are destroyed
            ' afterwards.
            tmpIcon = System.Drawing.Icon.FromHandle(hIconSmall)
            objImgList.Images.Add(CLOSE_ICON_KEY, tmpIcon)
            tmpIcon.Dispose()
            clsTreeFolder.DestroyIcon(hIconSmall)
            clsTreeFolder.DestroyIcon(hiconLarge)

            'オープンフォルダアイコン
            If Not IsNothing(hKey) Then
                strIcon = hKey.GetValue("4", String.Empty).ToString
            Else
                strIcon = String.Empty
            End If
            If strIcon = String.Empty Then
                strIcon = strSysPath & "\Shell32.dll,4"
            End If
            aryIcon = strIcon.Split(","c)

            'アイコンのロード
            clsTreeFolder.ExtractIconEx(aryIcon(0), CType(aryIcon(1), Integer), hiconLarge, hIconSmall, 1)
            tmpIcon = System.Drawing.Icon.FromHandle(hIconSmall)
            objImgList.Images.Add(OPEN_ICON_KEY, tmpIcon)
            tmpIcon.Dispose()
            clsTreeFolder.DestroyIcon(hIconSmall)
            clsTreeFolder.DestroyIcon(hiconLarge)

        Catch ex As System.Exception
        Finally
            If Not IsNothing(hKey) Then
                hKey.Close()
            End If
        End Try
    End Sub

#End Region

#Region "Control Event"
    ''' <summary>
    ''' Runs through the handler attached in the TreeView setter; the node's Tag is a folder path
    ''' ending in "\".
    ''' </summary>
    Private Sub EvtTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles EvtTreeView.AfterSelect
        '選択されたフォルダ情報を通知
        pstrPath = e.Node.Tag
        RaiseEvent Selected(pstrPath)
    End Sub

    ''' <summary>
    ''' Shows the wait cursor while SetSubDir reads the disk; SetSubDir swallows its own exceptions,
    ''' so the cursor is reset afterwards.
    ''' </summary>
    Private Sub EvtTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles EvtTreeView.BeforeExpand
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Call Me.SetSubDir(e.Node)
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region

End Class
