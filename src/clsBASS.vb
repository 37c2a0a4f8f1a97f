''' <summary>
''' Wraps the native BASS audio engine to play one file after another with no gap, using two stream
''' slots that swap roles. Play opens FullPath into the current slot and registers an end sync on
''' it. When that stream ends, LoopSyncProc opens NextFullPath into the other slot and starts it at
''' once. The sync raises no events itself: it leaves NextFlag or FinishFlag for a 50 ms Windows
''' Forms timer, which turns them into NextPlay and PlayFinish and reports ChangeTime in between.
''' FreeOldFile releases the ended stream and makes the other slot current, and EnginFinalize frees
''' both slots and the engine.
''' </summary>
Public Class clsBASS
    ''' <summary>
    ''' Results returned by the public methods. EnginInit and Play can report failure, while
    ''' EnginFinalize, Pause and PlayStop always return Success.
    ''' </summary>
    Public Enum MP3PlayErr As Integer
        Success = 0
        EnginInitErr = 1
        FileReadErr = 2
        DeviceOpenErr = 3
        UnKnowErr = 99
    End Enum
    ''' <summary>
    ''' Option numbers passed to BASS_SetConfig and BASS_GetConfig; EnginInit sets only
    ''' BASS_CONFIG_BUFFER.
    ''' </summary>
    Private Enum BASS_CONFIG As Integer
        BASS_CONFIG_BUFFER = 0
        BASS_CONFIG_UPDATEPERIOD = 1
        BASS_CONFIG_MAXVOL = 3
        BASS_CONFIG_GVOL_SAMPLE = 4
        BASS_CONFIG_GVOL_STREAM = 5
        BASS_CONFIG_GVOL_MUSIC = 6
        BASS_CONFIG_CURVE_VOL = 7
        BASS_CONFIG_CURVE_PAN = 8
        BASS_CONFIG_FLOATDSP = 9
        BASS_CONFIG_3DALGORITHM = 10
        BASS_CONFIG_NET_TIMEOUT = 11
        BASS_CONFIG_NET_BUFFER = 12
        BASS_CONFIG_PAUSE_NOPLAY = 13
        BASS_CONFIG_NET_PREBUF = 15
        BASS_CONFIG_NET_AGENT = 16
        BASS_CONFIG_NET_PROXY = 17
        BASS_CONFIG_NET_PASSIVE = 18
        BASS_CONFIG_MP3_CODEC = 19
    End Enum
    ''' <summary>
    ''' Each end sync in this class combines two of these, BASS_SYNC_END Or BASS_SYNC_MIXTIME, that
    ''' is 2 Or &amp;H40000000.
    ''' </summary>
    Private Enum BASS_SYNC_ATYPE As Integer
        BASS_SYNC_POS = 0
        BASS_SYNC_END = 2
        BASS_SYNC_META = 4
        BASS_SYNC_SLIDE = 5
        BASS_SYNC_STALL = 6
        BASS_SYNC_DOWNLOAD = 7
        BASS_SYNC_FREE = 8
        BASS_SYNC_MUSICPOS = 10
        BASS_SYNC_MUSICINST = 1
        BASS_SYNC_MUSICFX = 3
        BASS_SYNC_MESSAGE = &H20000000
        BASS_SYNC_MIXTIME = &H40000000
        BASS_SYNC_ONETIME = &H80000000
    End Enum
    Private Delegate Sub SyncProc(ByVal handle As Integer, ByVal channel As Integer, ByVal data As Integer, ByVal user As Integer)
    ''' <summary>
    ''' Held in a field so the delegate handed to the engine stays referenced for as long as this
    ''' object lives, since the engine calls it back later.
    ''' </summary>
    Private dlg As SyncProc = New SyncProc(AddressOf LoopSyncProc)
    Private Declare Function BASS_SetConfig Lib "bass.dll" (ByVal opt As BASS_CONFIG, ByVal value As Integer) As Integer
    Private Declare Function BASS_GetConfig Lib "bass.dll" (ByVal opt As BASS_CONFIG) As Integer

    Private Declare Function BASS_Init Lib "bass.dll" (ByVal device As Integer, ByVal freq As Integer, ByVal flags As Integer, ByVal win As Integer, ByVal clsid As Integer) As Integer
    Private Declare Function BASS_StreamCreateFile Lib "bass.dll" (ByVal mem As Integer, ByVal f As String, ByVal offset As Integer, ByVal length As Integer, ByVal flags As Integer) As Integer
    Private Declare Function BASS_ChannelPlay Lib "bass.dll" (ByVal handle As Integer, ByVal restart As Integer) As Integer
    Private Declare Function BASS_ChannelStop Lib "bass.dll" (ByVal handle As Integer) As Integer
    Private Declare Function BASS_ChannelPause Lib "bass.dll" (ByVal handle As Integer) As Integer
    Private Declare Function BASS_StreamFree Lib "bass.dll" (ByVal handle As Integer) As Integer
    Private Declare Function BASS_Stop Lib "bass.dll" () As Integer
    Private Declare Function BASS_Free Lib "bass.dll" () As Integer

    Private Declare Function BASS_ChannelGetPosition Lib "bass.dll" (ByVal handle As Integer) As Integer
    Private Declare Function BASS_ChannelGetLength Lib "bass.dll" (ByVal handle As Integer) As Integer
    Private Declare Function BASS_ChannelSetPosition Lib "bass.dll" (ByVal handle As Integer, ByVal pos As Integer, ByVal poshigh As Integer) As Integer

    Private Declare Function BASS_ChannelPreBuf Lib "bass.dll" (ByVal handle As Integer, ByVal length As Integer) As Integer
    Private Declare Function BASS_ChannelSetSync Lib "bass.dll" (ByVal handle As Integer, ByVal atype As BASS_SYNC_ATYPE, ByVal param As Integer, ByVal paramhigh As Integer, ByVal proc As SyncProc, ByVal user As Integer) As Integer

    Private blnCancel As Boolean = False
    ''' <summary>
    ''' PlayIndex names the slot that Position, Length, Pause and PlayStop act on. NextIndex is the
    ''' other slot, recomputed in LoopSyncProc as Abs(PlayIndex - 1), so 0 gives 1 and 1 gives 0.
    ''' </summary>
    Private PlayIndex As Integer = 0
    Private NextIndex As Integer = 1
    ''' <summary>
    ''' NextFlag is cleared by the tick that raises NextPlay; FinishFlag is cleared only by Play.
    ''' </summary>
    Private NextFlag As Boolean = False
    Private FinishFlag As Boolean = False
    ''' <summary>
    ''' Two stream handles at indices 0 and 1. A 0 marks an empty slot, which Position, Length and
    ''' the timer treat as nothing playing.
    ''' </summary>
    Private strm(1) As Integer
    Private pFullPath As String = String.Empty
    Private pNEXTPath As String = String.Empty
    ''' <summary>
    ''' Passed to BASS_Init, so FormHandle must be set before EnginInit for it to take effect.
    ''' </summary>
    Private hWnd As Integer = 0
    Private WithEvents pTimer As New Windows.Forms.Timer
    Public Event ChangeTime(ByVal intTime As Integer, ByVal intMaxTime As Integer)
    Public Event PlayFinish()
    Public Event NextPlay()
    Public Property FullPath() As String
        Get
            Return Me.pFullPath
        End Get
        Set(ByVal value As String)
            Me.pFullPath = value
        End Set
    End Property
    ''' <summary>
    ''' Read when the current stream ends. String.Empty means no new stream is opened at the end
    ''' sync, and it lets the timer raise PlayFinish once position equals length.
    ''' </summary>
    Public Property NextFullPath() As String
        Get
            Return Me.pNEXTPath
        End Get
        Set(ByVal value As String)
            Me.pNEXTPath = value
        End Set
    End Property
    Public WriteOnly Property FormHandle() As Integer
        Set(ByVal Value As Integer)
            Me.hWnd = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns 0 for an empty slot, and the setter then does nothing. A seek passes
    ''' Value as the low part with a high part of 0.
    ''' </summary>
    Public Property Position() As Integer
        Get
            If Me.strm(Me.PlayIndex) = 0 Then
                Return 0
            Else
                Return BASS_ChannelGetPosition(Me.strm(Me.PlayIndex))
            End If
        End Get
        Set(ByVal Value As Integer)
            If Me.strm(Me.PlayIndex) = 0 Then
                Exit Property
            Else
                BASS_ChannelSetPosition(Me.strm(Me.PlayIndex), Value, 0)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the same units as Position, so the timer can compare the two directly; 0 for an empty
    ''' slot.
    ''' </summary>
    Public ReadOnly Property Length() As Integer
        Get
            If Me.strm(Me.PlayIndex) = 0 Then
                Return 0
            Else
                Return BASS_ChannelGetLength(Me.strm(Me.PlayIndex))
            End If
        End Get
    End Property
    Public Sub New()
        ' A 50 ms tick gives about 20 ChangeTime events per second and bounds how late NextPlay or
        ' PlayFinish is raised after the end sync.
        Me.pTimer.Interval = 50
    End Sub
    Public Function EnginInit(Optional ByVal intFreq As Integer = 44100, Optional ByVal BufferSize As Integer = 0) As MP3PlayErr
        ' Device -1 selects the engine's default output device. A zero return means initialisation
        ' failed, and the buffer option is then left unset.
        If BASS_Init(-1, intFreq, 0, Me.hWnd, 0) = 0 Then Return MP3PlayErr.EnginInitErr
        ' A BufferSize of 0 or below keeps the engine's current buffer length.
        If BufferSize > 0 Then
            BASS_SetConfig(BASS_CONFIG.BASS_CONFIG_BUFFER, BufferSize)
        End If
        Me.blnCancel = False
        Return MP3PlayErr.Success
    End Function
    Public Function EnginFinalize() As MP3PlayErr
        ' Both slots are stopped, freed and reset to 0 so that Position, Length and the timer see
        ' no stream; the engine itself is stopped and freed last.
        BASS_ChannelStop(Me.strm(Me.PlayIndex))
        BASS_StreamFree(Me.strm(Me.PlayIndex))
        BASS_ChannelStop(Me.strm(Me.NextIndex))
        BASS_StreamFree(Me.strm(Me.NextIndex))
        Me.strm(Me.PlayIndex) = 0
        Me.strm(Me.NextIndex) = 0
        BASS_Stop()
        BASS_Free()
        Return MP3PlayErr.Success
    End Function
    Public Function Play() As MP3PlayErr
        Me.pTimer.Stop()
        Me.FinishFlag = False
        ' The old handle is kept so the new stream can start before the old one is stopped and
        ' freed.
        Dim OldPlay As Integer = Me.strm(Me.PlayIndex)
        Me.strm(Me.PlayIndex) = BASS_StreamCreateFile(0, Me.FullPath, 0, 0, 0)
        ' The end sync runs on the engine's own thread, not the UI thread. So LoopSyncProc must
        ' not touch controls; it only sets NextFlag or FinishFlag.
        BASS_ChannelSetSync(Me.strm(Me.PlayIndex), BASS_SYNC_ATYPE.BASS_SYNC_END Or BASS_SYNC_ATYPE.BASS_SYNC_MIXTIME, 1, 0, dlg, 0)
        BASS_ChannelPlay(Me.strm(Me.PlayIndex), 0)
        BASS_ChannelStop(OldPlay)
        BASS_StreamFree(OldPlay)
        ' On failure the slot holds 0, the previous stream has still been freed, and the timer
        ' stays stopped, so no ChangeTime or PlayFinish follows.
        If Me.strm(Me.PlayIndex) = 0 Then
            Return MP3PlayErr.FileReadErr
        Else
            Me.pTimer.Start()
            Return MP3PlayErr.Success
        End If

    End Function
    Public Function Pause() As MP3PlayErr
        BASS_ChannelPause(Me.strm(Me.PlayIndex))
        Return MP3PlayErr.Success
    End Function
    Public Function PlayStop() As MP3PlayErr
        BASS_ChannelStop(Me.strm(Me.PlayIndex))
        Return MP3PlayErr.Success
    End Function
    ''' <summary>
    ''' Starts the other slot's stream as soon as the current one ends, but leaves PlayIndex on the
    ''' ended stream. Position and Length keep reading that stream until FreeOldFile switches slots.
    ''' </summary>
    Public Sub LoopSyncProc(ByVal handle As Integer, ByVal channel As Integer, ByVal data As Integer, ByVal user As Integer)
        'strm 停止時に再生
        Me.NextIndex = System.Math.Abs(Me.PlayIndex - 1)
        ' With no next path the slot is not reassigned. Only if that slot already holds 0,
        ' FinishFlag hands PlayFinish to the UI thread, where the next timer tick raises it.
        If Me.pNEXTPath.Equals(String.Empty) Then
        Else
            Me.strm(Me.NextIndex) = BASS_StreamCreateFile(0, Me.pNEXTPath, 0, 0, 0)
        End If
        If Me.strm(Me.NextIndex) = 0 Then Me.FinishFlag = True : Exit Sub
        BASS_ChannelPlay(Me.strm(Me.NextIndex), 0)
        ' The new stream gets its own end sync, so the chain continues from file to file.
        BASS_ChannelSetSync(Me.strm(Me.NextIndex), BASS_SYNC_ATYPE.BASS_SYNC_END Or BASS_SYNC_ATYPE.BASS_SYNC_MIXTIME, 1, 0, dlg, 0)
        Me.NextFlag = True
    End Sub
    ''' <summary>
    ''' Frees the current slot and makes NextIndex current. If this runs before any end sync,
    ''' PlayIndex 0 moves to slot 1, which still holds 0, so Position and Length then return 0.
    ''' </summary>
    Public Sub FreeOldFile()
        BASS_ChannelStop(Me.strm(Me.PlayIndex))
        BASS_StreamFree(Me.strm(Me.PlayIndex))
        Me.strm(Me.PlayIndex) = 0
        Me.PlayIndex = Me.NextIndex
    End Sub
    Private Sub pTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pTimer.Tick
        If Me.NextFlag = True Then
            ' NextPlay gets a tick of its own: that tick raises no ChangeTime and skips the finish
            ' check.
            Me.NextFlag = False : RaiseEvent NextPlay() : Exit Sub
        End If
        ' An empty current slot also skips the finish check, so FinishFlag is acted on only while
        ' the current slot holds a stream.
        If Me.strm(Me.PlayIndex) = 0 Then Exit Sub
        Dim intPos As Integer = BASS_ChannelGetPosition(Me.strm(Me.PlayIndex))
        Dim intEnd As Integer = BASS_ChannelGetLength(Me.strm(Me.PlayIndex))
        RaiseEvent ChangeTime(intPos, intEnd)
        ' Position and length are compared as reported by the engine. PlayFinish fires on an exact
        ' match with no next path, or once the end sync found no next stream, and only once: the
        ' timer then stops until the next Play.
        If Me.FinishFlag Or (intPos = intEnd And Me.pNEXTPath.Equals(String.Empty)) Then
            Me.pTimer.Stop()
            RaiseEvent PlayFinish()
        End If
    End Sub
End Class
