Imports System.IO
Imports System.Text
Imports Xunit

Public Class ID3v2TagReaderTests

    ''' <summary>
    ''' Builds a raw frame: the ID, the 4-byte body length, the given first flag byte, a zero second
    ''' flag byte, then the body. Array.Reverse makes the size big-endian only on a little-endian
    ''' machine.
    ''' </summary>
    Friend Shared Function Frame(_FrameID As String, _Body As Byte(), Optional _FirstFlagByte As Byte = 0) As Byte()
        Dim Size As Byte() = BitConverter.GetBytes(CUInt(_Body.Length))
        Array.Reverse(Size)
        Return Encoding.ASCII.GetBytes(_FrameID).Concat(Size).Concat({_FirstFlagByte, CByte(0)}).Concat(_Body).ToArray()
    End Function

    ''' <summary>
    ''' Builds a tag from "ID3", the major version (3 unless given), revision 0, the flags byte and
    ''' a size of 7 bits per byte. For example, a 130-byte body gives 00 00 01 02.
    ''' </summary>
    Friend Shared Function Tag(_Flags As Byte, _Body As Byte(), Optional _MajorVersion As Byte = 3) As Byte()
        Dim n As Integer = _Body.Length
        Dim Size As Byte() = {CByte((n >> 21) And &H7F), CByte((n >> 14) And &H7F), CByte((n >> 7) And &H7F), CByte(n And &H7F)}
        Return Encoding.ASCII.GetBytes("ID3").Concat({_MajorVersion, CByte(0), _Flags}).Concat(Size).Concat(_Body).ToArray()
    End Function

    Friend Shared Function Read(_Bytes As Byte()) As ID3v2Tag
        Using Reader As New ID3v2TagReader(New MemoryStream(_Bytes))
            Return Reader.Read()
        End Using
    End Function

    ''' <summary>
    ''' A TIT2 frame with encoding byte $00 and "Song" without a terminator: a 5-byte body, 15 bytes
    ''' as a whole frame.
    ''' </summary>
    Private Shared ReadOnly Title As Byte() = Frame("TIT2", Encoding.ASCII.GetBytes(ChrW(0) & "Song"))

    <Fact>
    Public Sub ReadsFramesInOrderPaddingAndAudio()
        ' Three frames, then five zero bytes. TENC has first flag byte $80, which the reader
        ' reports as tag alter preservation. XYZW comes back as an UndeclaredID3v2Frame.
        Dim Body = Title.Concat(Frame("TENC", Encoding.ASCII.GetBytes(ChrW(0) & "Me"), &H80)).Concat(Frame("XYZW", {1, 2, 3})).Concat(New Byte(4) {}).ToArray()
        ' The three bytes after the tag must come back as AudioData.
        Dim Result = Read(Tag(0, Body).Concat({&HFF, &HFB, 7}).ToArray())

        Assert.Equal(Body.Length, Result.ID3v2Size)
        Assert.Equal(3, Result.ID3v2Frames.Count)
        Assert.Equal("Song", CType(Result.ID3v2Frames(0), TitleOrSongnameOrContentDescription).Information)
        Dim EncodedBy = CType(Result.ID3v2Frames(1), EncodedBy)
        Assert.Equal("Me", EncodedBy.Information)
        Assert.True(EncodedBy.IsTagAlterPreservation)
        Assert.False(EncodedBy.IsFileAlterPreservation)
        Assert.False(EncodedBy.IsCompression)
        Assert.Equal({CByte(1), CByte(2), CByte(3)}, CType(Result.ID3v2Frames(2), UndeclaredID3v2Frame).Field)
        Assert.Equal(5, Result.Padding)
        Assert.False(Result.IsExtendedHeader)
        Assert.Equal({CByte(&HFF), CByte(&HFB), CByte(7)}, CType(Result.AudioData, MemoryStream).ToArray())
    End Sub

    <Fact>
    Public Sub RejectsAStreamWithoutATagAndOtherVersions()
        ' Ten bytes that do not start with "ID3" throw ID3v2Exception. A major version 4 tag
        ' throws ID3v2NotSupportedException, whose message names that version.
        Assert.Throws(Of ID3v2Exception)(Function() Read({&HFF, &HFB, 0, 0, 0, 0, 0, 0, 0, 0}))
        Dim e = Assert.Throws(Of ID3v2NotSupportedException)(Function() Read(Tag(0, Title, 4)))
        Assert.Contains("Major version 4", e.Message)
    End Sub

    <Fact>
    Public Sub RestoresAnUnsynchronisedTagBeforeParsing()
        ' TXXX "a" = FF E0, unsynchronised to FF 00 E0; the frame size counts the restored bytes.
        Dim Body = Frame("TXXX", {0, &H61, 0, &HFF, &HE0}).ToArray()
        ' The first 13 bytes are the 10-byte frame header plus $00, "a" and $00. FF E0 is replaced
        ' by FF 00 E0 while the frame size still says 5.
        Body = Body.Take(13).Concat({CByte(&HFF), CByte(0), CByte(&HE0)}).ToArray()
        ' Flags $80 set bit 7, so the body is resynchronised before frames are read. Padding 0
        ' shows that no byte was left over.
        Dim Result = Read(Tag(&H80, Body))

        Assert.True(Result.IsUnsynchronisation)
        Dim Frame1 = CType(Result.ID3v2Frames.Single(), UserDefinedTextInformationFrame)
        Assert.Equal("a", Frame1.Description)
        Assert.Equal(ChrW(&HFF) & ChrW(&HE0), Frame1.Value)
        Assert.Equal(0, Result.Padding)
    End Sub

    <Fact>
    Public Sub ReadsTheExtendedHeaderWithItsCRC()
        ' The extended header is size 10, flags $80 (CRC present), padding size 2, then the 4-byte
        ' CRC. The two zero bytes after the frame are that padding.
        Dim ExtendedHeader As Byte() = {0, 0, 0, 10, &H80, 0, 0, 0, 0, 2, &H12, &H34, &H56, &H78}
        Dim Result = Read(Tag(&H40, ExtendedHeader.Concat(Title).Concat({CByte(0), CByte(0)}).ToArray()))

        Assert.True(Result.IsExtendedHeader)
        With Result.ID3v2ExtendedHeader
            Assert.Equal(10L, .ExtendedHeaderSize)
            Assert.Equal(2L, .SizeOfPadding)
            Assert.True(.IsCRCDataPresent)
            Assert.Equal({CByte(&H12), CByte(&H34), CByte(&H56), CByte(&H78)}, .TotalFrameCRC)
        End With
        Assert.Equal("Song", CType(Result.ID3v2Frames.Single(), TextInformationFrame).Information)
        Assert.Equal(2, Result.Padding)
    End Sub

End Class
