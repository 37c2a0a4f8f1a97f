''' <summary>
''' Reads an MP3 file's ID3v2 frames and its last 128 bytes (an ID3v1 block) into FrameList, a
''' sorted list keyed by four-character frame ID, which GetTextFrameData then queries. Set FullPATH,
''' and EncodingMode if encoding byte 0 should be read as Latin1, before calling ReadTag. ReadTag
''' must run before GetTextFrameData, because the list is created there. For ID3v2, ReadTag uses
''' GetSynchsafe for the tag size and CheckFrameHeader to stop at padding, and reads each frame
''' header with GetFrameID and GetFrameLength. ID3v1 fields then fill only the IDs the ID3v2 pass
''' left unset.
''' </summary>
Public Class clsID3TAG
    Enum ENCODING_MODE
        SHIFT_JIS
        LATIN1
    End Enum

#Region "variables"
    ''' <summary>
    ''' Path opened by ReadTag; in VB an unset (Nothing) string also compares equal to String.Empty,
    ''' so ReadTag returns False for it as well.
    ''' </summary>
    Private strFile As String
    ''' <summary>
    ''' Maps frame ID to decoded string; keys are unique, so a later frame with the same ID replaces
    ''' an earlier one. Recreated at the start of every ReadTag.
    ''' </summary>
    Private FrameList As SortedList
    ''' <summary>
    ''' Only decides how encoding byte 0 is read in T and WXXX frames; ID3v1 fields are decoded as
    ''' Shift-JIS whatever this is set to.
    ''' </summary>
    Private pEncMode As ENCODING_MODE = ENCODING_MODE.SHIFT_JIS
#End Region

#Region "Properties"
    Public Property FullPATH() As String
        Get
            Return strFile
        End Get
        Set(ByVal Value As String)
            strFile = Value
        End Set
    End Property

    Public Property EncodingMode() As ENCODING_MODE
        Get
            Return pEncMode
        End Get
        Set(ByVal Value As ENCODING_MODE)
            pEncMode = Value
        End Set
    End Property
#End Region

#Region "Public Function"
    ''' <summary>
    ''' Returns True when at least one value was stored. Exceptions inside the Try are swallowed and
    ''' the values gathered so far are kept, so a malformed tag still yields a partial list.
    ''' </summary>
    Public Function ReadTag() As Boolean
        Dim fs As System.IO.FileStream
        Dim bytV1(), bytV1data(), bytData(9), bytExtHeader(), bytFrameData() As Byte
        Dim bytFlag As Byte
        Dim fi As System.IO.FileInfo
        Dim iLen As Integer
        Dim iTagLen As Integer
        Dim iOffset As Integer = 0
        Dim strID As String
        Dim strVal As String
        Dim bytEnc() As Byte
        Dim i As Integer

        ' Reset before the early returns, so a failed call leaves an empty list rather than the
        ' previous file's values.
        FrameList = New System.Collections.SortedList()

        If strFile = String.Empty Then
            Return False
        End If

        fi = New System.IO.FileInfo(strFile)
        If (fi.Exists = False) Then
            Return False
        End If

        fs = New System.IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read)
        Dim tmpBuf(9) As Byte
        ' Header layout: bytes 0-2 "ID3", 3-4 version, 5 flags, 6-9 synchsafe tag size.
        fs.Read(tmpBuf, 0, tmpBuf.Length)

        Try
            If tmpBuf(0).Equals(CByte(Asc("I"c))) And tmpBuf(1).Equals(CByte(Asc("D"c))) And tmpBuf(2).Equals(CByte(Asc("3"c))) Then
                ' Flag bit 0x40 marks an extended header; its four size bytes are decoded as
                ' synchsafe and become the number of bytes skipped after the 10-byte header.
                If (tmpBuf(5) And 64).Equals(64) Then
                    'Read Extended Header
                    ReDim bytExtHeader(3)
                    fs.Read(bytExtHeader, 0, bytExtHeader.Length)
                    iOffset = GetSynchsafe(New Byte() {bytExtHeader(0), bytExtHeader(1), bytExtHeader(2), bytExtHeader(3)})
                End If

                ' The tag size excludes the 10-byte header, so frames end at 10 + iTagLen +
                ' iOffset; size bytes 00 00 02 01 give 2*128 + 1 = 257.
                iTagLen = GetSynchsafe(New Byte() {tmpBuf(6), tmpBuf(7), tmpBuf(8), tmpBuf(9)})

                fs.Position = 10 + iOffset

                Do While (fs.Position < (iTagLen + 10 + iOffset))
                    ' A tag cut short by the end of the file ends reading, as padding does.
                    If fs.Read(bytData, 0, bytData.Length) < bytData.Length Then Exit Do

                    ' Ten zero bytes mean padding has begun and no frames follow.
                    If CheckFrameHeader(bytData) = False Then
                        Exit Do
                    End If

                    strID = GetFrameID(New Byte() {bytData(0), bytData(1), bytData(2), bytData(3)})
                    ' Frame size is a plain big-endian 32-bit value, not synchsafe; header bytes
                    ' 8-9, the frame flags, are not read.
                    iLen = GetFrameLength(New Byte() {bytData(4), bytData(5), bytData(6), bytData(7)})

                    ' A zero length gives an empty array; a T or WXXX frame then fails on
                    ' bytFrameData(0), and the Catch ends parsing with the frames read so far. A
                    ' short read leaves the missing tail as zero bytes.
                    ReDim bytFrameData(iLen - 1)
                    fs.Read(bytFrameData, 0, bytFrameData.Length)

                    If FrameList.IndexOfKey(strID) > -1 Then
                        FrameList.Remove(strID)
                    End If

                    ' The first true Case wins, so WXXX must stay above the general W case; TXXX
                    ' is treated as an ordinary T frame, and IDs matching no case are read and
                    ' dropped.
                    Select Case True
                        Case strID.StartsWith("T")
                            bytFlag = bytFrameData(0)

                            ' Byte 0 is the encoding and the rest is text: frame 00 41 42 gives
                            ' bytEnc 41 42, decoded as "AB". Any terminating zero bytes are
                            ' decoded along with the text.
                            ReDim bytEnc(bytFrameData.Length - 2)
                            Array.ConstrainedCopy(bytFrameData, 1, bytEnc, 0, bytEnc.Length)
                            ' Encoding byte 1 is read as little-endian UTF-16, 2 as big-endian
                            ' UTF-16 and 3 as UTF-8; any other value falls back to Shift-JIS.
                            Select Case bytFlag
                                Case 0
                                    If pEncMode = ENCODING_MODE.SHIFT_JIS Then
                                        strVal = System.Text.Encoding.GetEncoding("Shift-JIS").GetString(bytEnc)
                                    Else
                                        strVal = System.Text.Encoding.GetEncoding("Latin1").GetString(bytEnc)
                                    End If

                                Case 1
                                    strVal = System.Text.Encoding.Unicode.GetString(bytEnc)
                                Case 2
                                    strVal = System.Text.Encoding.BigEndianUnicode.GetString(bytEnc)
                                Case 3
                                    strVal = System.Text.Encoding.UTF8.GetString(bytEnc)
                                Case Else
                                    'Byte配列をString変換
                                    strVal = System.Text.Encoding.GetEncoding("Shift-JIS").GetString(bytEnc)
                            End Select

                            FrameList.Add(strID, strVal)
                        Case strID.Equals("WXXX")
                            'ユーザー定義URL
                            bytFlag = bytFrameData(0)

                            ' Finds the zero byte ending the description; if there is none, the
                            ' For leaves i equal to bytFrameData.Length.
                            For i = 1 To bytFrameData.Length - 1
                                If bytFrameData(i) = &H0 Then
                                    Exit For
                                End If
                            Next

                            strVal = ""
                            ' i = 1 means an empty description, so strVal stays empty. Example:
                            ' frame 00 41 00 68 74 stops at i = 2, so bytEnc is the single byte
                            ' 41.
                            If i > 1 Then
                                ReDim bytEnc(i - 2)
                                Array.ConstrainedCopy(bytFrameData, 1, bytEnc, 0, bytEnc.Length)

                                Select Case bytFlag
                                    Case 0
                                        If pEncMode = ENCODING_MODE.SHIFT_JIS Then
                                            strVal = System.Text.Encoding.GetEncoding("Shift-JIS").GetString(bytEnc)
                                        Else
                                            strVal = System.Text.Encoding.GetEncoding("Latin1").GetString(bytEnc)
                                        End If

                                    Case 1
                                        strVal = System.Text.Encoding.Unicode.GetString(bytEnc)
                                    Case 2
                                        strVal = System.Text.Encoding.BigEndianUnicode.GetString(bytEnc)
                                    Case 3
                                        strVal = System.Text.Encoding.UTF8.GetString(bytEnc)
                                    Case Else
                                        strVal = System.Text.Encoding.GetEncoding("Shift-JIS").GetString(bytEnc)
                                End Select
                            End If


                            ' Bytes after the terminator are the URL, always decoded as Latin1 and
                            ' appended in parentheses; the example gives 68 74 and "A(ht)". With
                            ' no terminator, or one in the last byte, nothing is appended.
                            If i < bytFrameData.Length - 1 Then
                                ReDim bytEnc(bytFrameData.Length - 1 - i - 1)
                                Array.ConstrainedCopy(bytFrameData, i + 1, bytEnc, 0, bytEnc.Length)
                                strVal = strVal & "(" & System.Text.Encoding.GetEncoding("Latin1").GetString(bytEnc) & ")"
                            End If


                            FrameList.Add(strID, strVal)

                        ' Other URL frames have no encoding byte, so the whole body is decoded as
                        ' Latin1.
                        Case strID.StartsWith("W")
                            'Byte配列をString変換
                            strVal = System.Text.Encoding.GetEncoding("Latin1").GetString(bytFrameData)
                            FrameList.Add(strID, strVal)
                    End Select
                Loop
            End If

            ' The last 128 bytes are checked whether or not an ID3v2 tag was found. In a file
            ' shorter than 128 bytes this position is negative, which throws and is absorbed by
            ' the Catch.
            fs.Position = fi.Length - 128

            ReDim bytV1(2)
            fs.Read(bytV1, 0, bytV1.Length)

            ' Layout after "TAG": 30 title, 30 artist, 30 album, 4 year, 30 comment, 1 genre, so
            ' 3+30+30+30+4+30+1 = 128. Fields are decoded at full width, so padding bytes stay in
            ' the strings.
            If bytV1(0).Equals(CByte(Asc("T"c))) And bytV1(1).Equals(CByte(Asc("A"c))) And bytV1(2).Equals(CByte(Asc("G"c))) Then
                'タイトル
                ReDim bytV1data(29)
                fs.Read(bytV1data, 0, bytV1data.Length)

                strVal = System.Text.Encoding.GetEncoding("Shift-jis").GetString(bytV1data)

                ' ID3v2 values take precedence; ID3v1 only fills IDs still missing.
                If FrameList.IndexOfKey("TIT2") = -1 Then
                    FrameList.Add("TIT2", strVal)
                End If

                ReDim bytV1data(29)
                ' The second 30-byte field is the artist, stored under TPE1.
                fs.Read(bytV1data, 0, bytV1data.Length)
                strVal = System.Text.Encoding.GetEncoding("Shift-jis").GetString(bytV1data)

                If FrameList.IndexOfKey("TPE1") = -1 Then
                    FrameList.Add("TPE1", strVal)
                End If

                ReDim bytV1data(29)
                fs.Read(bytV1data, 0, bytV1data.Length)
                strVal = System.Text.Encoding.GetEncoding("Shift-jis").GetString(bytV1data)

                If FrameList.IndexOfKey("TALB") = -1 Then
                    FrameList.Add("TALB", strVal)
                End If

                ReDim bytV1data(3)
                fs.Read(bytV1data, 0, bytV1data.Length)
                strVal = System.Text.Encoding.GetEncoding("Shift-jis").GetString(bytV1data)

                If FrameList.IndexOfKey("TYER") = -1 Then
                    FrameList.Add("TYER", strVal)
                End If

                ReDim bytV1data(29)
                fs.Read(bytV1data, 0, bytV1data.Length)
                strVal = System.Text.Encoding.GetEncoding("Shift-jis").GetString(bytV1data)

                If FrameList.IndexOfKey("COMM") = -1 Then
                    FrameList.Add("COMM", strVal)
                End If

                'ジャンル
                ReDim bytV1data(0)
                fs.Read(bytV1data, 0, bytV1data.Length)

                ' The genre byte is stored as its decimal number, so byte 17 becomes "17", not a
                ' genre name.
                strVal = CInt(bytV1data(0))

                If FrameList.IndexOfKey("TCON") = -1 Then
                    FrameList.Add("TCON", strVal)
                End If
            End If

            ' The Finally still runs and closes the stream before this return.
            If (FrameList.Count > 0) Then
                Return True
            End If
        Catch ex As Exception
        Finally
            fs.Close()
        End Try

        ' Reached when the Catch swallowed an exception or nothing was stored.
        Return FrameList.Count > 0
    End Function

    ''' <summary>
    ''' Needs ReadTag first, since FrameList is created there. Looks up an ID such as "TIT2" and
    ''' returns an empty string when it is absent; URL frame values are returned the same way.
    ''' </summary>
    Public Function GetTextFrameData(ByVal TextFrameID As String) As String
        'テキストインフォメーションフレームの値を返す

        Dim idx As Integer = FrameList.IndexOfKey(TextFrameID)

        If idx > -1 Then
            Return FrameList.GetByIndex(idx)
        End If

        Return String.Empty
    End Function
#End Region

#Region "Private Function"
    ''' <summary>
    ''' Each byte carries 7 bits with its top bit masked off: 00 00 02 01 gives 2*128 + 1 = 257, so
    ''' the largest result is 2^28 - 1.
    ''' </summary>
    Private Function GetSynchsafe(ByVal bytData() As Byte) As Integer
        Return (2097152 * (bytData(0) And &H7F)) + (16384 * (bytData(1) And &H7F)) + (128 * (bytData(2) And &H7F)) + (bytData(3) And &H7F)
    End Function

    Private Function GetFrameLength(ByVal bytData() As Byte) As Integer
        ' Uses all 8 bits of each byte; a first byte of 128 or more overflows Integer and throws,
        ' which ReadTag's Catch absorbs.
        Return (16777216 * bytData(0)) + (65536 * bytData(1)) + (256 * bytData(2)) + bytData(3)
    End Function

    Private Function GetFrameID(ByVal bytData() As Byte) As String
        Return Chr(bytData(0)) & Chr(bytData(1)) & Chr(bytData(2)) & Chr(bytData(3))
    End Function

    ''' <summary>
    ''' True when any of the ten header bytes is non-zero; ten zeros mean padding.
    ''' </summary>
    Private Function CheckFrameHeader(ByVal bytData() As Byte) As Boolean
        Dim i As Integer

        For i = 0 To 9
            If Not bytData(i).Equals(CByte(0)) Then Return True
        Next
        Return False
    End Function
#End Region

End Class
