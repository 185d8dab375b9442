Imports System.IO
Imports Xunit

Public Class ID3v2TagWriterTests

    ''' <summary>
    ''' The writer leaves the MemoryStream open, so ToArray returns the whole output.
    ''' </summary>
    Private Shared Function Write(_ID3v2Tag As ID3v2Tag) As Byte()
        Dim Output As New MemoryStream()
        Call New ID3v2TagWriter(Output).Write(_ID3v2Tag)
        Return Output.ToArray()
    End Function

    <Fact>
    Public Sub WrittenTagReadsBackWithExtendedHeaderCRCPaddingAndAudio()
        ' Audio bytes, the experimental flag, an extended header with CRC and 200 bytes of padding
        ' cover every part the writer emits.
        Dim Tag As New ID3v2Tag(New MemoryStream({CByte(&HFF), CByte(&HFB), CByte(9)}))
        Tag.IsExperimentalIndicator = True
        Tag.SetIsExtendedHeader(True)
        Tag.ID3v2ExtendedHeader.IsCRCDataPresent = True
        Tag.Padding = 200
        Tag.ID3v2Frames.Add(New TitleOrSongnameOrContentDescription With {.Information = "Song"})

        Dim Bytes = Write(Tag)
        Dim Result = ID3v2TagReaderTests.Read(Bytes)

        ' 4 + 10 extended header bytes, a 16-byte frame and 200 bytes of padding: 230 = 1 * 128 + 102.
        Assert.Equal({CByte(0), CByte(0), CByte(1), CByte(102)}, Bytes.Skip(6).Take(4).ToArray())
        ' Write stores the computed body size back into the tag it was given.
        Assert.Equal(230, Tag.ID3v2Size)
        ' Header byte 5 holds the flags: extended header ($40) plus experimental ($20) gives $60.
        Assert.Equal(&H60, Bytes(5))
        Assert.True(Result.IsExperimentalIndicator)
        Assert.False(Result.IsUnsynchronisation)
        With Result.ID3v2ExtendedHeader
            Assert.Equal(10L, .ExtendedHeaderSize)
            ' The writer sets SizeOfPadding from Padding, so 200 also comes back through the
            ' extended header.
            Assert.Equal(200L, .SizeOfPadding)
            ' zlib's CRC-32 of the TIT2 frame's 16 bytes.
            Assert.Equal({CByte(&H12), CByte(&HC1), CByte(&H8F), CByte(&HC8)}, .TotalFrameCRC)
        End With
        ' The CRC the writer placed in the source tag's extended header matches the one the reader
        ' got.
        Assert.Equal(Tag.ID3v2ExtendedHeader.TotalFrameCRC, Result.ID3v2ExtendedHeader.TotalFrameCRC)
        Assert.Equal("Song", CType(Result.ID3v2Frames.Single(), TitleOrSongnameOrContentDescription).Information)
        Assert.Equal(200, Result.Padding)
        Assert.Equal({CByte(&HFF), CByte(&HFB), CByte(9)}, CType(Result.AudioData, MemoryStream).ToArray())
    End Sub

    <Fact>
    Public Sub UnsynchronisedTagHidesFalseSyncsAndReadsBackTheSame()
        Dim Tag As New ID3v2Tag(New MemoryStream())
        Tag.IsUnsynchronisation = True
        Tag.ID3v2Frames.Add(New UserDefinedTextInformationFrame With {.Description = "a", .Value = ChrW(&HFF) & ChrW(&HE0) & ChrW(&HFF)})

        Dim Bytes = Write(Tag)
        Dim Result = ID3v2TagReaderTests.Read(Bytes)

        ' FF E0 and FF 00 (the value's terminator) each get a $00 between them.
        Assert.Equal({CByte(&HFF), CByte(0), CByte(&HE0), CByte(&HFF), CByte(0), CByte(0)}, Bytes.Skip(Bytes.Length - 6).ToArray())
        ' The ID3v2Size read back counts the stored bytes after the 10-byte header, inserted $00
        ' bytes included.
        Assert.Equal(Bytes.Length - 10, Result.ID3v2Size)
        Assert.True(Result.IsUnsynchronisation)
        Assert.Equal(ChrW(&HFF) & ChrW(&HE0) & ChrW(&HFF), CType(Result.ID3v2Frames.Single(), UserDefinedTextInformationFrame).Value)
    End Sub

    <Fact>
    Public Sub ReadTagIsWrittenBackByteForByteUnknownFramesIncluded()
        ' The $80 flag on TENC, the XYZW and MCDI frames and the five bytes of padding must all
        ' survive a read followed by a write.
        Dim Body = ID3v2TagReaderTests.Frame("TIT2", {0, &H53, 0}).Concat(ID3v2TagReaderTests.Frame("TENC", {0, &H4D, 0}, &H80)) _
            .Concat(ID3v2TagReaderTests.Frame("XYZW", {1, 2, 3})).Concat(ID3v2TagReaderTests.Frame("MCDI", {9, 8})).Concat(New Byte(4) {}).ToArray()
        Dim Original = ID3v2TagReaderTests.Tag(0, Body).Concat({&HFF, &HFB, 7}).ToArray()

        ' Byte-for-byte equality shows that the header, the frame order, the flags, the padding
        ' and the audio are all preserved.
        Assert.Equal(Original, Write(ID3v2TagReaderTests.Read(Original)))
    End Sub

    <Fact>
    Public Sub EditedTagIsWrittenAsEdited()
        Dim Tag As New ID3v2Tag(New MemoryStream())
        Dim Album As New AlbumOrMovieOrShowTitle With {.Information = "A"}
        Tag.ID3v2Frames.Add(New TitleOrSongnameOrContentDescription With {.Information = "T"})
        Tag.ID3v2Frames.Add(Album)
        ' Insert at 0 puts TPE1 first. After Album.Remove(), the frames read back are TPE1 then
        ' TIT2.
        Tag.ID3v2Frames.Insert(0, New LeadArtistsOrLeadPerformersOrSoloistsOrPerformingGroup With {.Information = "P"})
        Album.Remove()
        Tag.SetIsExtendedHeader(True)
        Tag.ID3v2ExtendedHeader.IsCRCDataPresent = True
        ' Calling SetIsExtendedHeader(True) a second time keeps the CRC setting, as the read-back
        ' result shows.
        Tag.SetIsExtendedHeader(True)

        Dim Result = ID3v2TagReaderTests.Read(Write(Tag))
        Assert.Equal({"TPE1", "TIT2"}, Result.ID3v2Frames.Select(Function(Frame) Frame.FrameID))
        Assert.True(Result.ID3v2ExtendedHeader.IsCRCDataPresent)

        ' SetIsExtendedHeader(False) leaves ID3v2ExtendedHeader as Nothing. The next write has no
        ' extended header but still the same two frames.
        Tag.SetIsExtendedHeader(False)
        Assert.Null(Tag.ID3v2ExtendedHeader)
        Result = ID3v2TagReaderTests.Read(Write(Tag))
        Assert.False(Result.IsExtendedHeader)
        Assert.Equal(2, Result.ID3v2Frames.Count)
    End Sub

End Class
