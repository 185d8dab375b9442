' Converts between frame objects and their binary form. ID3v2FrameOperation holds one frame
' object. For reading, it copies the size and flags from a parsed FrameHeader into that frame,
' then the subclass's ReadField fills in the properties. For writing, WriteField serializes the
' properties and Create adds a 10-byte header in front: the ID, a big-endian size and two flag
' bytes. Each subclass supplies its frame object through its constructor.
' TextInformationFrameOperation gives every text frame one shared layout, an encoding byte
' followed by text in that encoding, and its subclasses differ only in which frame class they
' create.
Imports System.IO
Imports System.Text

' 1 バイナリを解釈してフレームオブジェクトを生成する。
' 2 フレームオブジェクトからバイナリを生成する。
Friend MustInherit Class ID3v2FrameOperation

    ''' <summary>
    ''' Set by the constructor and replaced by the writing Create, so after a write it holds the
    ''' last frame written.
    ''' </summary>
    Private _ID3v2Frame As ID3v2Frame

    ''' <summary>
    ''' Receives only the field bytes, without the header. SetFrameHeader has already run before
    ''' this is called.
    ''' </summary>
    Protected MustOverride Sub ReadField(ByVal _Field As MemoryStream)

    ''' <summary>
    ''' Returns only the field bytes. Create uses their Length as the frame size.
    ''' </summary>
    Protected MustOverride Function WriteField() As MemoryStream

    Protected ReadOnly Property ID3v2Frame As ID3v2Frame
        Get
            Return _ID3v2Frame
        End Get
    End Property

    Protected Sub New(ByVal _ID3v2Frame As ID3v2Frame)
        Me._ID3v2Frame = _ID3v2Frame
    End Sub

    ''' <summary>
    ''' Uses the same bit indices that Create writes into FlagBits, so a flag that is read and then
    ''' written back lands in the same position.
    ''' </summary>
    Private Sub SetFrameHeader(ByVal _FrameHeader As FrameHeader)

        _ID3v2Frame.SetSize(_FrameHeader.Size)
        _ID3v2Frame.IsTagAlterPreservation = _FrameHeader.Flags(&HF)
        _ID3v2Frame.IsFileAlterPreservation = _FrameHeader.Flags(&HE)
        _ID3v2Frame.IsReadOnly = _FrameHeader.Flags(&HD)
        _ID3v2Frame.IsCompression = _FrameHeader.Flags(&H7)
        _ID3v2Frame.IsEncryption = _FrameHeader.Flags(&H6)
        _ID3v2Frame.IsGroupingIdentity = _FrameHeader.Flags(&H5)

    End Sub

    ''' <summary>
    ''' The header state is set before the field is parsed. The frame returned is the one passed to
    ''' the constructor, so calling this twice on one instance refills and returns that same object.
    ''' </summary>
    Public Function Create(ByVal _FrameHeader As FrameHeader, ByVal _Field As MemoryStream) As ID3v2Frame

        SetFrameHeader(_FrameHeader)
        ReadField(_Field)

        Return Me._ID3v2Frame

    End Function

    ''' <summary>
    ''' The frame is stored first because WriteField reads it through the ID3v2Frame property.
    ''' </summary>
    Public Function Create(ByVal _ID3v2Frame As ID3v2Frame) As MemoryStream

        Me._ID3v2Frame = _ID3v2Frame
        Dim FieldStream As MemoryStream = WriteField()
        ' The size is taken from the field just built, so the header always matches the body. For
        ' example, a 300-byte field gives size 300 and a 310-byte result.
        _ID3v2Frame.SetSize(FieldStream.Length)

        Dim FlagBits As BitArray

        Dim SizeByteArray As Byte()
        Dim FlagByteArray As Byte()
        Dim DataStream As MemoryStream
        Dim DataWriter As BinaryWriter

        DataStream = New MemoryStream
        ' Output order is ID, size, flags, then field. The ID is converted to ASCII, where any
        ' non-ASCII character becomes '?', so only ASCII IDs come out unchanged.
        DataWriter = New BinaryWriter(DataStream)

        ' ID
        DataWriter.Write(System.Text.Encoding.Convert(System.Text.Encoding.Default,
                                                      System.Text.Encoding.ASCII,
                                                      System.Text.Encoding.Default.GetBytes(_ID3v2Frame.FrameID)))
        ' Size
        ' Array.Reverse assumes BitConverter gave little-endian bytes, as on x86. Example:
        ' size 300 (&H12C) is written 00 00 01 2C.
        SizeByteArray = BitConverter.GetBytes(CType(_ID3v2Frame.Size, UInt32))
        Array.Reverse(SizeByteArray)
        DataWriter.Write(SizeByteArray)

        ' Flags
        FlagByteArray = New Byte(1) {}
        ' A new BitArray starts all False, so any flag not set below is written as 0. For example,
        ' a frame with only IsFileAlterPreservation set gets the flag bytes 40 00.
        FlagBits = New BitArray(&H10)
        FlagBits(&HF) = _ID3v2Frame.IsTagAlterPreservation
        FlagBits(&HE) = _ID3v2Frame.IsFileAlterPreservation
        FlagBits(&HD) = _ID3v2Frame.IsReadOnly
        FlagBits(&H7) = _ID3v2Frame.IsCompression
        FlagBits(&H6) = _ID3v2Frame.IsEncryption
        FlagBits(&H5) = _ID3v2Frame.IsGroupingIdentity
        ' CopyTo puts index i in byte i \ 8 at bit i Mod 8, so index &HF becomes &H80 of
        ' FlagByteArray(1); the reversal makes that the first flag byte, as SetFrameHeader reads it.
        FlagBits.CopyTo(FlagByteArray, 0)
        Array.Reverse(FlagByteArray)
        ' Exactly two flag bytes are written, which completes the 10-byte header before the field.
        DataWriter.Write(FlagByteArray)

        ' Data
        DataWriter.Write(FieldStream.ToArray)

        ' Return.
        Return DataStream

    End Function

End Class

Friend Class UniqueFileIdentifierOperation
    Inherits ID3v2FrameOperation

    Public Sub New()
        MyBase.New(New UniqueFileIdentifier)
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)

        ' The reads must run in field order: the owner string first, then whatever bytes follow
        ' it.
        Dim Reader As BinaryReader = New BinaryReader(_Field)
        Dim _Object As UniqueFileIdentifier = CType(ID3v2Frame, UniqueFileIdentifier)

        _Object.OwnerIdentifier = Reader.ReadTextString
        _Object.Identifier = Reader.ReadBytesToEnd

    End Sub

    Protected Overrides Function WriteField() As MemoryStream

        Dim _Object As UniqueFileIdentifier = CType(ID3v2Frame, UniqueFileIdentifier)
        Dim FieldStream As New MemoryStream
        Dim Writer As BinaryWriter = New BinaryWriter(FieldStream)

        ' Called explicitly because the instance method BinaryWriter.Write(String) would otherwise
        ' be chosen over the extension, and that method writes a length-prefixed string.
        BinaryWriterExtensions.Write(Writer, _Object.OwnerIdentifier)
        ' Writing a Nothing Identifier makes BinaryWriter throw ArgumentNullException, so the
        ' property must be set before writing.
        Writer.Write(_Object.Identifier)

        Return FieldStream

    End Function

End Class

''' <summary>
''' Subclasses only supply the frame object; every text frame shares this read and write logic.
''' </summary>
Friend MustInherit Class TextInformationFrameOperation
    Inherits ID3v2FrameOperation

    Public Sub New(ByVal _ID3v2Frame As ID3v2Frame)
        MyBase.New(_ID3v2Frame)
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)

        Dim Reader As BinaryReader = New BinaryReader(_Field)
        Dim _Object As TextInformationFrame = CType(ID3v2Frame, TextInformationFrame)

        Dim te As TextEncoding

        ' The encoding is read first and is also used to decode the text, so the same encoding is
        ' stored on the object and written back later.
        te = Reader.ReadTextEncoding
        _Object.TextEncoding = te
        _Object.Information = Reader.ReadTextStringAccordingToEncoding(te)

    End Sub

    Protected Overrides Function WriteField() As MemoryStream

        Dim _Object As TextInformationFrame = CType(ID3v2Frame, TextInformationFrame)
        Dim FieldStream As New MemoryStream
        Dim Writer As BinaryWriter = New BinaryWriter(FieldStream)
        Dim te As TextEncoding

        te = _Object.TextEncoding
        ' CByte writes the encoding as a single byte at the start of the field, mirroring
        ' ReadTextEncoding on the read side.
        Writer.Write(CByte(te))
        ' BinaryWriter has no (String, TextEncoding) overload, so this call goes to an extension
        ' method that encodes the text with te.
        Writer.Write(_Object.Information, te)

        Return FieldStream

    End Function

End Class

Friend Class AlbumOrMovieOrShowTitleOperation
    Inherits TextInformationFrameOperation

    ''' <summary>
    ''' Each new operation creates a fresh frame object. Using one operation instance per frame read
    ''' keeps parsed frames from sharing an object.
    ''' </summary>
    Public Sub New()
        MyBase.New(New AlbumOrMovieOrShowTitle)
    End Sub

End Class

Friend Class BandOrOrchestraOrAccompanimentOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New BandOrOrchestraOrAccompaniment)
    End Sub

End Class

Friend Class BPMOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        ' The tempo stays text like any other text frame; no number is parsed on this path.
        MyBase.New(New BPM)
    End Sub

End Class

Friend Class ComposersOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New Composers)
    End Sub

End Class

Friend Class ConductorOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New Conductor)
    End Sub

End Class

Friend Class ContentGroupDescriptionOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New ContentGroupDescription)
    End Sub

End Class

Friend Class ContentTypeOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        ' Creates ContentTypeFrame, so the read result must be cast to that class, not
        ' ContentType.
        MyBase.New(New ContentTypeFrame)
    End Sub

End Class

Friend Class CopyrightMessageOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New CopyrightMessage)
    End Sub

End Class

Friend Class DateFrameOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        ' The date is kept as text exactly as read or assigned; no format check happens in this
        ' path.
        MyBase.New(New DateFrame)
    End Sub

End Class

Friend Class EncodedByOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New EncodedBy)
    End Sub

End Class

Friend Class FileOwnerOrLicenseeOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New FileOwnerOrLicensee)
    End Sub

End Class

Friend Class FileTypeOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New FileType)
    End Sub

End Class

Friend Class InitialKeyOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New InitialKey)
    End Sub

End Class

Friend Class InternetRadioStationNameOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New InternetRadioStationName)
    End Sub

End Class

Friend Class InternetRadioStationOwnerOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New InternetRadioStationOwner)
    End Sub

End Class

Friend Class InterpretedRemixedOrOtherwiseModifiedByOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New InterpretedRemixedOrOtherwiseModifiedBy)
    End Sub

End Class

Friend Class ISRCOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New ISRC)
    End Sub

End Class

Friend Class LanguagesOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New Languages)
    End Sub

End Class

Friend Class LeadArtistsOrLeadPerformersOrSoloistsOrPerformingGroupOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New LeadArtistsOrLeadPerformersOrSoloistsOrPerformingGroup)
    End Sub

End Class

Friend Class LengthOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        ' Like BPM, the length is carried as text; any conversion to a number happens elsewhere,
        ' if at all.
        MyBase.New(New Length)
    End Sub

End Class

Friend Class LyricistsOrTextWritersOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New LyricistsOrTextWriters)
    End Sub

End Class

Friend Class MediaTypeOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New MediaType)
    End Sub

End Class

Friend Class OriginalAlbumOrMovieOrShowTitleOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New OriginalAlbumOrMovieOrShowTitle)
    End Sub

End Class

Friend Class OriginalArtistsOrPerformersOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New OriginalArtistsOrPerformers)
    End Sub

End Class

Friend Class OriginalFilenameOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New OriginalFilename)
    End Sub

End Class

Friend Class OriginalLyricistsOrTextWritersOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New OriginalLyricistsOrTextWriters)
    End Sub

End Class

Friend Class OriginalReleaseYearOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New OriginalReleaseYear)
    End Sub

End Class

Friend Class PartOfASetOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New PartOfASet)
    End Sub

End Class

Friend Class PlaylistDelayOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        MyBase.New(New PlaylistDelay)
    End Sub

End Class

Friend Class PublisherOperation
    Inherits TextInformationFrameOperation

    Public Sub New()
        ' Same pattern as the operations above; only the frame class differs.
        MyBase.New(New Publisher)
    End Sub

End Class
