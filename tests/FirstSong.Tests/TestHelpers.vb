''' <summary>
''' Makes the tests' FirstSong.ini and small .mp3 files, opens frmMain as the program does, and
''' reaches its controls and its private state.
''' </summary>
Module TestHelpers
    Public ReadOnly IniPath As String = Path.Combine(Application.StartupPath, "FirstSong.ini")

    ''' <summary>Starts from the shipped settings, then sets each "Section/Key", value pair.</summary>
    Public Sub ResetIni(ParamArray pairs() As String)
        File.Copy(Path.Combine(Application.StartupPath, "FirstSong.default.ini"), IniPath, True)
        For I As Integer = 0 To pairs.Length - 1 Step 2
            SetIni(pairs(I).Split("/"c)(0), pairs(I).Split("/"c)(1), pairs(I + 1))
        Next
    End Sub

    Public Sub SetIni(section As String, key As String, value As String)
        Dim cRWini As New clsRWini With {.FullPath = IniPath, .Section = section, .Key = key}
        cRWini.SetStringValue(value)
    End Sub

    Public Function GetIni(section As String, key As String) As String
        Dim cRWini As New clsRWini With {.FullPath = IniPath, .Section = section, .Key = key}
        Return cRWini.GetStringValue()
    End Function

    ''' <summary>A fresh, empty folder for one test, in this folder.</summary>
    Public Function NewMusicDir() As String
        Dim strDir As String = Path.Combine(Application.StartupPath, "music", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    ''' <summary>A folder's path as SaveIni saves one picked in the tree, e.g. "/a\b\".</summary>
    Public Function SavedPath(strDir As String) As String
        Return "/" & strDir.Substring(1).Replace("/"c, "\"c) & "\"
    End Function

    ''' <summary>A fresh folder of songs, each given as its path in the folder and its title.</summary>
    Public Function SongDir(size As Integer, ParamArray fileTitles() As String) As String
        Dim strDir As String = NewMusicDir()
        For I As Integer = 0 To fileTitles.Length - 1 Step 2
            Dim strFile As String = Path.Combine(strDir, fileTitles(I))
            Directory.CreateDirectory(Path.GetDirectoryName(strFile))
            WriteMp3(strFile, size, "TIT2", fileTitles(I + 1))
        Next
        Return strDir
    End Function

    ''' <summary>Writes an .mp3 with an ID3v2.3 tag of the given text frames ("TIT2", "Title", ...),
    ''' then padding up to size bytes.</summary>
    Public Sub WriteMp3(path As String, size As Integer, ParamArray frames() As String)
        Dim body As New List(Of Byte)
        For I As Integer = 0 To frames.Length - 1 Step 2
            body.AddRange(Frame(frames(I), 3, Text.Encoding.UTF8.GetBytes(frames(I + 1))))
        Next
        Dim data As New List(Of Byte)
        If body.Count > 0 Then data.AddRange(Tag(body.ToArray()))
        data.AddRange(New Byte(Math.Max(0, size - data.Count) - 1) {})
        File.WriteAllBytes(path, data.ToArray())
    End Sub

    Public Function Frame(id As String, encoding As Byte, bytText() As Byte) As Byte()
        Dim b As New List(Of Byte)(Text.Encoding.ASCII.GetBytes(id))
        Dim n As Integer = bytText.Length + 1
        b.AddRange({CByte(n >> 24), CByte((n >> 16) And 255), CByte((n >> 8) And 255), CByte(n And 255), 0, 0, encoding})
        b.AddRange(bytText)
        Return b.ToArray()
    End Function

    Public Function Tag(body() As Byte) As Byte()
        Dim n As Integer = body.Length
        Dim b As New List(Of Byte)({73, 68, 51, 3, 0, 0, CByte((n >> 21) And 127), CByte((n >> 14) And 127), CByte((n >> 7) And 127), CByte(n And 127)})
        b.AddRange(body)
        Return b.ToArray()
    End Function

    ''' <summary>Starts from the shipped settings with strDir as the saved folder and each
    ''' "Section/Key", value pair set, then opens the main window as the program does and waits
    ''' until it has loaded.</summary>
    Public Function OpenMain(strDir As String, ParamArray pairs() As String) As frmMain
        ResetIni({"Tree/Path", strDir}.Concat(pairs).ToArray())
        Dim f As New frmMain()
        f.Show()
        Pump(100)
        Return f
    End Function

    Public Sub Pump(ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While Now < until
    End Sub

    ''' <summary>Pumps messages until the condition holds, or fails after five seconds.</summary>
    Public Sub WaitFor(condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(5)
        Do Until condition()
            If Now > until Then Throw New TimeoutException()
            Pump(10)
        Loop
    End Sub

    Public Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Public Function Button(f As Form, name As String) As ToolStripItem
        Return Ctl(Of ToolStrip)(f, "tlsPlay").Items(name)
    End Function

    ''' <summary>Raises a control's event through its protected On... method, as a user action does.</summary>
    Public Sub Raise(target As Object, eventName As String, e As EventArgs)
        target.GetType().GetMethod("On" & eventName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Public Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>The titles of the list's rows, folder rows as "@".</summary>
    Public Function Rows(f As Form) As String()
        Return Ctl(Of ListView)(f, "ltvFile").Items.Cast(Of ListViewItem).Select(Function(r) If(r.Name.StartsWith("@"), "@", r.Text)).ToArray()
    End Function

    Public Function Status(f As Form) As String
        Return Ctl(Of StatusStrip)(f, "sspStatus").Items("sslWork").Text
    End Function
End Module
