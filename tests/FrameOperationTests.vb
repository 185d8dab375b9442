Imports System.Drawing
Imports System.IO
Imports Xunit

Public Class FrameOperationTests

    ''' <summary>
    ''' Writes the frame through the factory's operation for its ID and reads the bytes back
    ''' through a new operation, as a tag reader would.
    ''' </summary>
    Friend Shared Function RoundTrip(Of T As ID3v2Frame)(_ID3v2Frame As T) As T
        ' The operation the factory returns for this frame ID serialises the frame together with
        ' its 10-byte frame header.
        Dim Bytes As Byte() = ID3v2FrameOperationFactory.Create(_ID3v2Frame.FrameID).Create(_ID3v2Frame).ToArray()
        ' Skip(10) drops the ID, the size and the two flag bytes, leaving only the body that
        ' ReadBody parses.
        Return ReadBody(Of T)(_ID3v2Frame.FrameID, Bytes.Skip(10).ToArray())
    End Function

    ''' <summary>
    ''' Reads a frame body through the factory's operation for its ID, as a tag reader would.
    ''' </summary>
    Private Shared Function ReadBody(Of T As ID3v2Frame)(_FrameID As String, _Body As Byte()) As T
        ' The header carries the body length as Size and 16 flag bits that are all clear, so the
        ' parse sees no frame flags set.
        Dim Header As New FrameHeader With {.FrameID = _FrameID, .Size = _Body.Length, .Flags = New BitArray(16)}
        ' The cast to T makes the test fail if the factory builds a different frame type for this
        ' ID.
        Return CType(ID3v2FrameOperationFactory.Create(_FrameID).Create(Header, New MemoryStream(_Body)), T)
    End Function

    <Fact>
    Public Sub UserDefinedTextFrameKeepsDescriptionAndValue()
        Dim Read = RoundTrip(New UserDefinedTextInformationFrame With {.Description = "Mood", .Value = "calm"})

        Assert.Equal("Mood", Read.Description)
        Assert.Equal("calm", Read.Value)
    End Sub

    <Fact>
    Public Sub FrameFlagsGoInTheFirstFlagByteFirst()
        ' Bytes 8 and 9 are the flag bytes that follow the 4-byte ID and the 4-byte size. A new
        ' TENC frame is written with $40 in the first of them and 0 in the second.
        Dim Bytes = ID3v2FrameOperationFactory.Create("TENC").Create(New EncodedBy()).ToArray()

        Assert.Equal({CByte(&H40), CByte(0)}, Bytes.Skip(8).Take(2).ToArray())
    End Sub

    <Fact>
    Public Sub URLsAndOtherLatinStringsEndInAZeroByte()
        Dim Bytes = ID3v2FrameOperationFactory.Create("WOAR").Create(New OfficialArtistOrPerformerWebpage With {.URL = "http://a"}).ToArray()
        ' The body is the ASCII bytes of the URL followed by one $00, with no encoding byte in
        ' front.
        Assert.Equal({CByte(&H68), CByte(&H74), CByte(&H74), CByte(&H70), CByte(&H3A), CByte(&H2F), CByte(&H2F), CByte(&H61), CByte(0)}, Bytes.Skip(10).ToArray())

        Dim UserURL = RoundTrip(New UserDefinedURLLinkFrame With {.TextEncoding = TextEncoding.Unicode, .Description = "Shop", .URL = "http://s"})
        Assert.Equal("Shop", UserURL.Description)
        Assert.Equal("http://s", UserURL.URL)
    End Sub

    <Fact>
    Public Sub LyricsKeepTheirLanguage()
        Dim Read = RoundTrip(New UnsychronisedLyricsOrTextTranscription With {.Language = "eng", .ContentDescriptor = "d", .LyricsOrText = "la la"})

        Assert.Equal("eng", Read.Language)
        Assert.Equal("d", Read.ContentDescriptor)
        Assert.Equal("la la", Read.LyricsOrText)
    End Sub

    <Fact>
    Public Sub ReverbKeepsItsTwoByteValuesAndThoseAfterThem()
        Dim Written As New Reverb With {.ReverbLeft = 300, .ReverbRight = 2, .PremixRightToLeft = 9}
        Dim Bytes = ID3v2FrameOperationFactory.Create("RVRB").Create(Written).ToArray()
        ' The body has twelve bytes: the left and right values of two bytes each, then eight
        ' single bytes. 300 exceeds 255, so it needs both bytes of its field.
        Assert.Equal(12, Bytes.Length - 10)

        Dim Read = RoundTrip(Written)
        Assert.Equal(300, Read.ReverbLeft)
        Assert.Equal(2, Read.ReverbRight)
        Assert.Equal(9, Read.PremixRightToLeft)
    End Sub

    <Fact>
    Public Sub NumericTextFramesKeepTheCheckedValue()
        ' Information is read both through Year and through its TextInformationFrame base, so both
        ' paths must return the same value.
        Dim Read As Year = RoundTrip(New Year With {.Information = "1999"})

        Assert.Equal("1999", Read.Information)
        Assert.Equal("1999", CType(Read, TextInformationFrame).Information)
        ' A value that is not four digits, or a switch to Unicode, throws. The final assertion
        ' shows that the rejected setters left the stored value unchanged.
        Assert.Throws(Of ID3v2Exception)(Sub() Read.Information = "99")
        Assert.Throws(Of ID3v2Exception)(Sub() Read.TextEncoding = TextEncoding.Unicode)
        Assert.Equal("1999", Read.Information)
    End Sub

    <Fact>
    Public Sub UnicodeTextIsReadInTwoByteUnits()
        ' "a" and U+0100 give 61 00 00 01: a $00 $00 pair that is no terminator.
        Dim Read = RoundTrip(New UserDefinedTextInformationFrame With {.TextEncoding = TextEncoding.Unicode, .Description = "a" & ChrW(&H100), .Value = "Hello"})

        Assert.Equal(TextEncoding.Unicode, Read.TextEncoding)
        Assert.Equal("a" & ChrW(&H100), Read.Description)
        Assert.Equal("Hello", Read.Value)

        ' FE FF marks big-endian text, as other taggers may write it.
        Dim BigEndian As Byte() = {1, &HFE, &HFF, 0, &H61, 1, 0, 0, 0, &HFE, &HFF, 0, &H48, 0, &H69, 0, 0}
        ' Each string starts with its own FE FF mark and ends with a $00 $00 pair. Both strings
        ' are therefore read big-endian, although the frame's encoding byte is only 1.
        Dim ReadBigEndian = ReadBody(Of UserDefinedTextInformationFrame)("TXXX", BigEndian)
        Assert.Equal("a" & ChrW(&H100), ReadBigEndian.Description)
        Assert.Equal("Hi", ReadBigEndian.Value)
        Dim OtherVersionReader As New BinaryReader(New MemoryStream(BigEndian.Skip(1).ToArray()))
        ' The same reader is used for both calls, so the first call must stop right after its own
        ' two-byte terminator for the second string to start correctly.
        Assert.Equal("a" & ChrW(&H100), BinaryReadertensions.ReadTextStringAccordingToEncoding(OtherVersionReader, TextEncoding.Unicode))
        Assert.Equal("Hi", BinaryReadertensions.ReadTextStringAccordingToEncoding(OtherVersionReader, TextEncoding.Unicode))
    End Sub

    <Fact>
    Public Sub PopularimeterWithAndWithoutACounter()
        Dim Read = RoundTrip(New Popularimeter With {.EmailToUser = "a@b", .Rating = 5, .Counter = "1000"})
        Assert.Equal("a@b", Read.EmailToUser)
        Assert.Equal(5, Read.Rating)
        Assert.Equal("1000", Read.Counter)

        Dim WithoutCounter As New Popularimeter With {.EmailToUser = "a@b", .Rating = 5}
        Dim Bytes = ID3v2FrameOperationFactory.Create("POPM").Create(WithoutCounter).ToArray()
        ' Without a counter the body is 5 bytes: the e-mail text, its $00 terminator and the
        ' rating byte. Reading it back gives an empty Counter.
        Assert.Equal(5, Bytes.Length - 10)
        Assert.Equal("", RoundTrip(WithoutCounter).Counter)
    End Sub

    <Fact>
    Public Sub BufferSizeEncryptionAndLinkFramesRoundTrip()
        ' A BufferSize of &H10203 needs three bytes. OffsetToNextTag is given as four characters
        ' whose codes are byte values.
        Dim Buffer = RoundTrip(New RecommendedBufferSize With {.BufferSize = &H10203, .EmbeddedInfoFlag = 1, .OffsetToNextTag = ChrW(0) & ChrW(0) & ChrW(&H10) & ChrW(0)})
        Assert.Equal(&H10203, Buffer.BufferSize)
        Assert.Equal(1, Buffer.EmbeddedInfoFlag)
        Assert.Equal(ChrW(0) & ChrW(0) & ChrW(&H10) & ChrW(0), Buffer.OffsetToNextTag)

        Dim Encryption As New AudioEncryption With {.OwnerIdentifier = "owner", .PreviewStart = 300, .PreviewLength = 2}
        ' EncryptionInfo starts with $00, so the reader must take the rest of the body as raw
        ' bytes and must not stop at a terminator.
        Encryption.EncryptionInfo.AddRange({CByte(0), CByte(9)})
        Dim ReadEncryption = RoundTrip(Encryption)
        Assert.Equal("owner", ReadEncryption.OwnerIdentifier)
        Assert.Equal(300, ReadEncryption.PreviewStart)
        Assert.Equal(2, ReadEncryption.PreviewLength)
        Assert.Equal({CByte(0), CByte(9)}, ReadEncryption.EncryptionInfo)

        Dim Link = RoundTrip(New LinkedInformation With {.FrameIdentifier = "COM", .URL = "http://l", .IDAndAdditionalData = "eng"})
        Assert.Equal("COM", Link.FrameIdentifier)
        Assert.Equal("http://l", Link.URL)
        Assert.Equal("eng", Link.IDAndAdditionalData)
    End Sub

    <Fact>
    Public Sub ObjectFileIdentifierAndEncryptionFramesRoundTrip()
        Dim EncapsulatedObject As New GeneralEncapsulatedObject With {.MIMEType = "text/plain", .Filename = "a.txt", .ContentDescription = "d"}
        ' The object data ends in $00, and it still comes back with both of its bytes.
        EncapsulatedObject.EncapsulatedObject.AddRange({CByte(&H61), CByte(0)})
        Dim ReadObject = RoundTrip(EncapsulatedObject)
        Assert.Equal("text/plain", ReadObject.MIMEType)
        Assert.Equal("a.txt", ReadObject.Filename)
        Assert.Equal("d", ReadObject.ContentDescription)
        Assert.Equal({CByte(&H61), CByte(0)}, ReadObject.EncapsulatedObject)

        ' Identifier is raw bytes placed after the owner text and its terminator.
        Dim FileIdentifier = RoundTrip(New UniqueFileIdentifier With {.OwnerIdentifier = "http://o", .Identifier = {CByte(1), CByte(2)}})
        Assert.Equal("http://o", FileIdentifier.OwnerIdentifier)
        Assert.Equal({CByte(1), CByte(2)}, FileIdentifier.Identifier)

        Dim Encryption = RoundTrip(New EncryptionMethodRegistration With {.OwnerIdentifier = "http://e", .MethodSymbol = &H80})
        Assert.Equal("http://e", Encryption.OwnerIdentifier)
        Assert.Equal(&H80, Encryption.MethodSymbol)
    End Sub

    ''' <summary>
    ''' Reads a body as another tagger writes it, then checks that writing the frame gives back
    ''' the same body.
    ''' </summary>
    Private Shared Function ReadAndRewrite(Of T As ID3v2Frame)(_FrameID As String, _Body As Byte()) As T
        Dim Read = ReadBody(Of T)(_FrameID, _Body)
        ' The rewritten body, with its header stripped, must equal the input byte for byte. Any
        ' change to the body on write fails here.
        Assert.Equal(_Body, ID3v2FrameOperationFactory.Create(_FrameID).Create(Read).ToArray().Skip(10).ToArray())
        Return Read
    End Function

    <Fact>
    Public Sub DatesWithoutATerminatorAndEveryInvolvedPersonAreReadAndWrittenBack()
        Dim Latin = System.Text.Encoding.GetEncoding("iso-8859-1")

        ' The date field is eight characters with no $00 after it, so the reader takes a fixed
        ' eight bytes and the seller text starts right after them.
        Dim Ownership = ReadAndRewrite(Of OwnershipFrame)("OWNE", Latin.GetBytes(Chr(0) & "USD9.99" & Chr(0) & "20261215" & "Shop" & Chr(0)))
        Assert.Equal("USD9.99", Ownership.PricePayed)
        Assert.Equal("20261215", Ownership.DateOfPurch)
        Assert.Equal("Shop", Ownership.Seller)

        ' The date again has no terminator. It is followed by the contact URL ending in $00, a
        ' received-as byte of 1, the seller name and description each ending in $00, the MIME type
        ' with its $00, and the remaining bytes as the logo.
        Dim Commercial = ReadAndRewrite(Of CommercialFrame)("COMR", Latin.GetBytes(Chr(0) & "USD1.00" & Chr(0) & "20271231" & "http://c.example/" & Chr(0) & Chr(1) & "Seller" & Chr(0) & "Desc" & Chr(0) & "image/png" & Chr(0) & "LOGO"))
        Assert.Equal("USD1.00", Commercial.PriceString)
        Assert.Equal("20271231", Commercial.ValidUntil)
        Assert.Equal("http://c.example/", Commercial.ContactURL)
        Assert.Equal(1, Commercial.ReceivedAs)
        Assert.Equal("Seller", Commercial.NameOfSeller)
        Assert.Equal("Desc", Commercial.Description)
        Assert.Equal("image/png", Commercial.PictureMIMEType)
        Assert.Equal(Latin.GetBytes("LOGO"), Commercial.SellerLogo)

        Dim People = {"producer", "Ann", "mixer", "Bob"}
        ' The Latin list is one encoding byte, then roles and names in alternation, each ending in
        ' $00. PeopleListStrings joins them with ChrW(0).
        Dim LatinList = ReadAndRewrite(Of InvolvedPeopleList)("IPLS", Latin.GetBytes(Chr(0) & String.Join(Chr(0), People) & Chr(0)))
        Assert.Equal(String.Join(ChrW(0), People), LatinList.PeopleListStrings)

        ' In the Unicode body each entry carries its own FF FE mark and a two-byte terminator.
        ' Rewriting must reproduce the mark before every entry.
        Dim UnicodeBody As New List(Of Byte) From {1}
        For Each Person In People
            UnicodeBody.AddRange({CByte(&HFF), CByte(&HFE)})
            UnicodeBody.AddRange(System.Text.Encoding.Unicode.GetBytes(Person & ChrW(0)))
        Next
        Dim UnicodeList = ReadAndRewrite(Of InvolvedPeopleList)("IPLS", UnicodeBody.ToArray())
        Assert.Equal(TextEncoding.Unicode, UnicodeList.TextEncoding)
        Assert.Equal(String.Join(ChrW(0), People), UnicodeList.PeopleListStrings)
    End Sub

    <Fact>
    Public Sub EventsAndSyncedTextAreWrittenBack()
        ' The body is format byte 2, then two events, each a type byte followed by a four-byte
        ' big-endian time.
        Dim Events = ReadAndRewrite(Of EventTimingCodes)("ETCO", {2, 3, 0, 0, 3, &HE8, 4, 0, 0, 7, &HD0})
        Assert.Equal(TimeStampFormat.AbsoluteTime32BitSizedUsingMillisecondsAsUnit, Events.TimeStampFormat)

        ' The body is encoding 0, the language, format 2, content type 1, descriptor "x" with $00,
        ' then syllables, each made of text, $00 and a four-byte time.
        Dim Lyrics = ReadAndRewrite(Of SynchronisedLyricsOrText)("SYLT", System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(Chr(0) & "eng" & Chr(2) & Chr(1) & "x" & Chr(0) & "la" & Chr(0) & Chr(0) & Chr(0) & Chr(0) & "d" & "li" & Chr(0) & Chr(0) & Chr(0) & Chr(0) & ChrW(200)))
        Assert.Equal("x", Lyrics.ContentDescriptor)
    End Sub

    <Fact>
    Public Sub AttachedPictureKeepsItsImage()
        Dim Png As New MemoryStream()
        ' A 3x2 bitmap with one red pixel gives a PNG whose size and pixel can be checked after
        ' the round trip.
        Using Bitmap As New Bitmap(3, 2)
            Bitmap.SetPixel(2, 1, Color.Red)
            Bitmap.Save(Png, Imaging.ImageFormat.Png)
        End Using

        Dim Read = RoundTrip(New AttachedPicture With {.MIMEType = "image/png", .PictureType = PictureType.CoverFront, .Description = "front", .PictureData = Image.FromStream(Png)})

        Assert.Equal("image/png", Read.MIMEType)
        Assert.Equal(PictureType.CoverFront, Read.PictureType)
        Assert.Equal("front", Read.Description)
        Assert.Equal(3, Read.PictureData.Width)
        Assert.Equal(2, Read.PictureData.Height)
        Assert.Equal(Color.Red.ToArgb(), CType(Read.PictureData, Bitmap).GetPixel(2, 1).ToArgb())
    End Sub

    <Fact>
    Public Sub CountersReadShortBodiesAndRejectWhatTheyCannotHold()
        Dim Counter As New PlayCounter
        Assert.Throws(Of ID3v2Exception)(Sub() Counter.Counter = "-1")
        ' A negative counter value and a five-byte PCNT body both throw ID3v2Exception.
        Assert.Throws(Of ID3v2Exception)(Function() ReadBody(Of PlayCounter)("PCNT", New Byte(4) {}))
        Assert.Equal("258", RoundTrip(New PlayCounter With {.Counter = "258"}).Counter)
        ' A body of {1, 2} is read big-endian as 1 * 256 + 2 = 258.
        Assert.Equal("258", ReadBody(Of PlayCounter)("PCNT", {1, 2}).Counter)
        Assert.Equal("258", BinaryReadertensions.ReadCounter(New BinaryReader(New MemoryStream(New Byte() {1, 2}))))
        ' An empty stream gives an empty string, not an exception.
        Assert.Equal("", BinaryReadertensions.ReadCounter(New BinaryReader(New MemoryStream())))
    End Sub

End Class
