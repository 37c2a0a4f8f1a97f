''' <summary>
''' Checks clsID3TAG against tags built byte by byte with Frame and Tag. Read writes the bytes to
''' t.mp3 in a fresh folder, sets the path and encoding mode, and asserts that ReadTag succeeds,
''' then returns the reader for GetTextFrameData lookups. V1 builds an ID3v1 trailer to append at a
''' file's end.
''' </summary>
Public Class ID3TagTests
    Private Function Read(bytFile() As Byte, Optional mode As clsID3TAG.ENCODING_MODE = clsID3TAG.ENCODING_MODE.SHIFT_JIS) As clsID3TAG
        Dim strFile As String = Path.Combine(NewMusicDir(), "t.mp3")
        File.WriteAllBytes(strFile, bytFile)
        Dim cID3TAG As New clsID3TAG With {.FullPATH = strFile, .EncodingMode = mode}
        Assert.True(cID3TAG.ReadTag())
        Return cID3TAG
    End Function

    ''' <summary>An ID3v1 trailer with title and artist.</summary>
    Private Function V1(strTitle As String, strArtist As String) As Byte()
        ' b(127) gives 128 zero bytes. "TAG" and the title start at offset 0, and the artist
        ' starts at offset 33, after the 3 + 30 bytes of marker and title.
        Dim b(127) As Byte
        Text.Encoding.ASCII.GetBytes("TAG" & strTitle).CopyTo(b, 0)
        Text.Encoding.ASCII.GetBytes(strArtist).CopyTo(b, 33)
        Return b
    End Function

    <Fact>
    Public Sub FramesAreReadAsTheListShowsThem()
        Dim sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift-JIS")
        ' The 70000-byte APIC frame comes first, so the text frames are found only if the reader
        ' steps over a large frame. The text frames use encodings 0 to 3; encoding 0 is read in
        ' the given mode, Shift-JIS here.
        Dim cID3TAG As clsID3TAG = Read(Tag(Frame("APIC", 0, New Byte(69999) {}).
            Concat(Frame("TIT2", 0, sjis.GetBytes("初音"))).
            Concat(Frame("TPE1", 1, Text.Encoding.Unicode.GetBytes("ミク"))).
            Concat(Frame("TALB", 2, Text.Encoding.BigEndianUnicode.GetBytes("盤"))).
            Concat(Frame("TCON", 3, Text.Encoding.UTF8.GetBytes("ポップ"))).
            Concat(Frame("WXXX", 0, Text.Encoding.ASCII.GetBytes("ab" & vbNullChar & "http://x"))).ToArray()))
        Assert.Equal({"初音", "ミク", "盤", "ポップ", "ab(http://x)"},
                     {"TIT2", "TPE1", "TALB", "TCON", "WXXX"}.Select(Function(id) cID3TAG.GetTextFrameData(id)))
        ' A frame that is absent reads as an empty string.
        Assert.Equal("", cID3TAG.GetTextFrameData("TCOM"))

        cID3TAG = Read(Tag(Frame("TIT2", 0, {&HE9})).Concat(New Byte(127) {}).ToArray(), clsID3TAG.ENCODING_MODE.LATIN1)
        ' In LATIN1 mode, the encoding-0 byte 0xE9 reads as é.
        Assert.Equal("é", cID3TAG.GetTextFrameData("TIT2"))
    End Sub

    <Fact>
    Public Sub ID3v1FillsOnlyWhatID3v2Lacks()
        ' 100 zero bytes separate the v2 tag from the v1 trailer at the end of the file.
        Dim cID3TAG As clsID3TAG = Read(Tag(Frame("TIT2", 3, Text.Encoding.UTF8.GetBytes("V2"))).Concat(New Byte(99) {}).Concat(V1("V1", "Artist")).ToArray())
        Assert.Equal("V2", cID3TAG.GetTextFrameData("TIT2"))
        ' The title comes from v2 although v1 has one too. The artist, which v2 lacks, comes from
        ' v1, with its zero padding trimmed.
        Assert.Equal("Artist", cID3TAG.GetTextFrameData("TPE1").TrimEnd(ChrW(0)))
    End Sub

    <Fact>
    Public Sub TagCutShortByEndOfFileEndsReading()
        Dim bytFile() As Byte = Tag(Frame("TIT2", 0, Text.Encoding.ASCII.GetBytes("Cut")).Concat(Frame("APIC", 0, New Byte(199) {})).ToArray())
        ' Byte 8 is the third of the four 7-bit size bytes. Changing it from 1 to 127 raises the
        ' declared tag size from 225 to 127 × 128 + 97 = 16353 bytes, while the whole file is only
        ' 235 bytes.
        bytFile(8) = 127
        ' The read runs on another task with a five-second limit, so a reader stuck at end of file
        ' fails the test instead of hanging it.
        Dim tskRead As Task(Of clsID3TAG) = Task.Run(Function() Read(bytFile))
        Assert.True(tskRead.Wait(5000))
        Assert.Equal("Cut", tskRead.Result.GetTextFrameData("TIT2"))
    End Sub

    <Fact>
    Public Sub ReadTagFailsWithoutFile()
        ' Both an empty path and a file that does not exist make ReadTag return False.
        Assert.False(New clsID3TAG With {.FullPATH = ""}.ReadTag())
        Assert.False(New clsID3TAG With {.FullPATH = Path.Combine(NewMusicDir(), "none.mp3")}.ReadTag())
    End Sub
End Class
