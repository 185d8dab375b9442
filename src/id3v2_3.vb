' Converts the body bytes of individual ID3v2 frame types to and from the properties of a frame
' object, with one operation class per frame type. Each constructor hands a fresh frame instance
' to its base class. The overridden ReadField fills that instance from a MemoryStream holding the
' body, and WriteField builds a new MemoryStream from the same instance. Frames with a shared
' layout reuse one parser: the text-information and URL-link subclasses only choose their frame
' type. In every class, WriteField emits items in the order ReadField consumes them, so a change
' to one side must be mirrored in the other.
Imports System.IO

''' <summary>
''' Only chooses the frame instance and inherits all body handling from
''' TextInformationFrameOperation. The seven classes down to YearOperation follow the same pattern,
''' each with its own frame type.
''' </summary>
Friend Class RecordingDatesOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New RecordingDates())
	End Sub
End Class

Friend Class SizeOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New Size())
	End Sub
End Class

Friend Class SoftwareOrHardwareAndSettingsUsedForEncodingOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New SoftwareOrHardwareAndSettingsUsedForEncoding())
	End Sub
End Class

Friend Class SubtitleOrDescriptionRefinementOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New SubtitleOrDescriptionRefinement())
	End Sub
End Class

Friend Class TimeOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New Time())
	End Sub
End Class

Friend Class TitleOrSongnameOrContentDescriptionOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New TitleOrSongnameOrContentDescription())
	End Sub
End Class

Friend Class TrackNumberOrPositionInSetOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New TrackNumberOrPositionInSet())
	End Sub
End Class

Friend Class YearOperation
    Inherits TextInformationFrameOperation
	Public Sub New()
		MyBase.New(New Year())
	End Sub
End Class

''' <summary>
''' Body layout is an encoding byte, a description and a value, and both strings are decoded with
''' the frame's own encoding.
''' </summary>
Friend Class UserDefinedTextInformationFrameOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New UserDefinedTextInformationFrame())
	End Sub

	''' <summary>
	''' The encoding is read first because both strings depend on it. The description is read before
	''' the value, so the reader's position after the description is where the value begins.
	''' </summary>
	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, UserDefinedTextInformationFrame)
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			.Description = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.Value = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, UserDefinedTextInformationFrame)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			' The enum is narrowed to one byte here, which is the leading item ReadTextEncoding
			' consumes on the read side. Every encoded write below depends on this same value.
			_Writer.Write(CByte(_TextEncoding))
			_Writer.Write(.Description, _TextEncoding)
			_Writer.Write(.Value, _TextEncoding)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Unlike the other classes, this one takes its frame through the constructor, so the eight URL
''' subclasses below can share one layout: a single string with no encoding byte before it.
''' </summary>
Friend Class URLLinkFramesOperation
	Inherits ID3v2FrameOperation
	Public Sub New(ByVal _ID3v2Frame As ID3v2Frame)
		MyBase.New(_ID3v2Frame)
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, URLLinkFrames)
			' ReadTextString is used rather than the encoding-aware read, because nothing in this
			' body selects an encoding.
			.URL = _Reader.ReadTextString()
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, URLLinkFrames)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			' This is called as a shared method rather than in extension form. In Visual Basic an
			' instance method wins over an extension with the same signature, so
			' _Writer.Write(.URL) would bind to BinaryWriter.Write(String), which writes a length
			' prefix instead.
			BinaryWriterExtensions.Write(_Writer, .URL)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' From here to PublishersOfficialWebpageOperation, each class only supplies a different URL frame
''' instance to URLLinkFramesOperation.
''' </summary>
Friend Class CommercialInformationOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New CommercialInformation())
	End Sub
End Class

Friend Class CopyrightOrLegalInformationOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New CopyrightOrLegalInformation())
	End Sub
End Class

Friend Class OfficialArtistOrPerformerWebpageOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New OfficialArtistOrPerformerWebpage())
	End Sub
End Class

Friend Class OfficialAudioFileWebpageOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New OfficialAudioFileWebpage())
	End Sub
End Class

Friend Class OfficialAudioSourceWebpageOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New OfficialAudioSourceWebpage())
	End Sub
End Class

Friend Class OfficialInternetRadioStationHomepageOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New OfficialInternetRadioStationHomepage())
	End Sub
End Class

Friend Class PaymentOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New Payment())
	End Sub
End Class

Friend Class PublishersOfficialWebpageOperation
	Inherits URLLinkFramesOperation
	Public Sub New()
		MyBase.New(New PublishersOfficialWebpage())
	End Sub
End Class

''' <summary>
''' Mixes two string styles: the description follows the frame's encoding, while the URL is always
''' read and written without it.
''' </summary>
Friend Class UserDefinedURLLinkFrameOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New UserDefinedURLLinkFrame())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, UserDefinedURLLinkFrame)
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			.Description = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.URL = _Reader.ReadTextString()
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, UserDefinedURLLinkFrame)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			_Writer.Write(.Description, _TextEncoding)
			BinaryWriterExtensions.Write(_Writer, .URL)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Holds the whole list of people as one string, with its parts separated by ChrW(0), so callers
''' work with a single property instead of a collection.
''' </summary>
Friend Class InvolvedPeopleListOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New InvolvedPeopleList())
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
        Dim _Reader As New BinaryReader(_Field)
        With CType(ID3v2Frame, InvolvedPeopleList)
            Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
            .TextEncoding = _TextEncoding
            ' Every string of the body, each ended by its own $00 ($00 00 in Unicode), joined by
            ' ChrW(0).
            Dim _Strings As New List(Of String)()
            ' The loop body runs at least once, so even a body holding only the encoding byte adds
            ' one entry. Reading stops when the stream is exhausted or a read returns Nothing.
            ' Example: a body with two strings adds the first, finds Position still below Length
            ' and continues, then adds the second, reaches Length and stops.
            Do
                _Strings.Add(_Reader.ReadTextStringAccordingToEncoding(_TextEncoding))
            Loop While _Field.Position < _Field.Length AndAlso _Strings.Last() IsNot Nothing
            ' String.Join treats a Nothing entry as an empty string. A read that returned Nothing
            ' therefore leaves a trailing ChrW(0) instead of failing. Two strings "a" and "b" give
            ' "a" & ChrW(0) & "b".
            .PeopleListStrings = String.Join(ChrW(0), _Strings)
        End With
    End Sub

    Protected Overrides Function WriteField() As MemoryStream
        With CType(ID3v2Frame, InvolvedPeopleList)
            Dim _Field As New MemoryStream()
            Dim _Writer As New BinaryWriter(_Field)
            Dim _TextEncoding As TextEncoding = .TextEncoding
            _Writer.Write(CByte(_TextEncoding))
            For Each _String As String In .PeopleListStrings.Split(ChrW(0))
                _Writer.Write(_String, _TextEncoding)
            Next
            Return _Field
        End With
    End Function
End Class

''' <summary>
''' Keeps the body as opaque bytes; no table-of-contents structure is parsed, so the bytes are
''' written back as they were read.
''' </summary>
Friend Class MusicCDIdentifierOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New MusicCDIdentifier())
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
        Dim _Reader As New BinaryReader(_Field)
        With CType(ID3v2Frame, MusicCDIdentifier)
            ' AddRange appends, so anything already in CDTOC stays in front of the body bytes.
            .CDTOC.AddRange(_Reader.ReadBytesToEnd())
        End With
    End Sub

    Protected Overrides Function WriteField() As MemoryStream
        With CType(ID3v2Frame, MusicCDIdentifier)
            Dim _Field As New MemoryStream()
            Dim _Writer As New BinaryWriter(_Field)
            _Writer.Write(.CDTOC)
            Return _Field
        End With
    End Function
End Class

''' <summary>
''' Only the time stamp format byte is interpreted. The events after it stay as raw bytes and are
''' not split into individual entries.
''' </summary>
Friend Class EventTimingCodesOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New EventTimingCodes())
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
        Dim _Reader As New BinaryReader(_Field)
        With CType(ID3v2Frame, EventTimingCodes)
            ' The format has to be read before the event data, because ReadBytesToEnd takes
            ' everything that remains.
            .TimeStampFormat = _Reader.ReadTimeStampFormat()
            .EventData.AddRange(_Reader.ReadBytesToEnd())
        End With
    End Sub

    Protected Overrides Function WriteField() As MemoryStream
        With CType(ID3v2Frame, EventTimingCodes)
            Dim _Field As New MemoryStream()
            Dim _Writer As New BinaryWriter(_Field)
            _Writer.Write(CByte(.TimeStampFormat))
            _Writer.Write(.EventData)
            Return _Field
        End With
    End Function
End Class

''' <summary>
''' Stores the whole body as one byte array, with no parsing into table entries, so it round-trips
''' unchanged.
''' </summary>
Friend Class MPEGLocationLookupTableOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New MPEGLocationLookupTable())
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
        Dim _Reader As New BinaryReader(_Field)
        With CType(ID3v2Frame, MPEGLocationLookupTable)
            .Field = _Reader.ReadBytesToEnd()
        End With
    End Sub

    Protected Overrides Function WriteField() As MemoryStream
        With CType(ID3v2Frame, MPEGLocationLookupTable)
            Dim _Field As New MemoryStream()
            Dim _Writer As New BinaryWriter(_Field)
            _Writer.Write(.Field)
            Return _Field
        End With
    End Function
End Class

''' <summary>
''' Same shape as EventTimingCodesOperation: a time stamp format, then the tempo data kept as
''' unparsed bytes.
''' </summary>
Friend Class SynchronisedTempoCodesOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New SynchronisedTempoCodes())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, SynchronisedTempoCodes)
			.TimeStampFormat = _Reader.ReadTimeStampFormat()
			' The tempo data is appended rather than assigned, so earlier contents of TempoData
			' are kept ahead of the new bytes.
			.TempoData.AddRange(_Reader.ReadBytesToEnd())
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, SynchronisedTempoCodes)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			_Writer.Write(CByte(.TimeStampFormat))
			_Writer.Write(.TempoData)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is an encoding byte, a language, a content descriptor and the lyrics text, and only
''' the two strings use the encoding.
''' </summary>
Friend Class UnsychronisedLyricsOrTextTranscriptionOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New UnsychronisedLyricsOrTextTranscription())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, UnsychronisedLyricsOrTextTranscription)
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			' ReadLanguage takes no encoding argument. The language sits between the encoding byte
			' and the descriptor whatever encoding was chosen.
			.Language = _Reader.ReadLanguage()
			.ContentDescriptor = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.LyricsOrText = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
		End With
	End Sub

	''' <summary>
	''' The order of these writes must stay encoding, language, descriptor, text to match ReadField
	''' above.
	''' </summary>
	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, UnsychronisedLyricsOrTextTranscription)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			_Writer.WriteLanguage(.Language)
			_Writer.Write(.ContentDescriptor, _TextEncoding)
			_Writer.Write(.LyricsOrText, _TextEncoding)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Only the header items are interpreted. The synchronised text entries themselves remain a raw
''' byte list.
''' </summary>
Friend Class SynchronisedLyricsOrTextOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New SynchronisedLyricsOrText())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, SynchronisedLyricsOrText)
			' Order: encoding byte, language, time stamp format, content type, descriptor, then
			' the synced text to the end of the body. WriteField emits the same six items in the
			' same order.
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			.Language = _Reader.ReadLanguage()
			.TimeStampFormat = _Reader.ReadTimeStampFormat()
			.ContentType = CType(_Reader.ReadContentType(), ContentType)
			.ContentDescriptor = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.SyncedTextData.AddRange(_Reader.ReadBytesToEnd())
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, SynchronisedLyricsOrText)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			_Writer.WriteLanguage(.Language)
			_Writer.Write(CByte(.TimeStampFormat))
			' Both TimeStampFormat and ContentType are written as single bytes, so a value above
			' 255 in either enum would fail in CByte.
			_Writer.Write(CByte(.ContentType))
			_Writer.Write(.ContentDescriptor, _TextEncoding)
			_Writer.Write(.SyncedTextData)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Same layout as the unsynchronised lyrics frame: encoding byte, language, short descriptor, then
''' the text.
''' </summary>
Friend Class CommentsOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New Comments())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, Comments)
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			.Language = _Reader.ReadLanguage()
			' The short descriptor and the text are read in sequence with the same encoding. The
			' second read starts wherever the first one stopped.
			.ShortContentDescriptor = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.TheActualText = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, Comments)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			_Writer.WriteLanguage(.Language)
			_Writer.Write(.ShortContentDescriptor, _TextEncoding)
			_Writer.Write(.TheActualText, _TextEncoding)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Stores the whole body as raw bytes, and no volume fields are decoded.
''' </summary>
Friend Class RelativeVolumeAdjustmentOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New RelativeVolumeAdjustment())
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
        Dim _Reader As New BinaryReader(_Field)
        With CType(ID3v2Frame, RelativeVolumeAdjustment)
            ' ReadBytesToEnd assigns a new array here rather than appending, unlike the list-based
            ' frames elsewhere in this file.
            .Field = _Reader.ReadBytesToEnd()
        End With
    End Sub

    Protected Overrides Function WriteField() As MemoryStream
        With CType(ID3v2Frame, RelativeVolumeAdjustment)
            Dim _Field As New MemoryStream()
            Dim _Writer As New BinaryWriter(_Field)
            _Writer.Write(.Field)
            Return _Field
        End With
    End Function
End Class

''' <summary>
''' Like RelativeVolumeAdjustmentOperation, this keeps the entire body as one uninterpreted byte
''' array.
''' </summary>
Friend Class EqualisationOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New Equalisation())
    End Sub

    Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
        Dim _Reader As New BinaryReader(_Field)
        With CType(ID3v2Frame, Equalisation)
            .Field = _Reader.ReadBytesToEnd()
        End With
    End Sub

    Protected Overrides Function WriteField() As MemoryStream
        With CType(ID3v2Frame, Equalisation)
            Dim _Field As New MemoryStream()
            Dim _Writer As New BinaryWriter(_Field)
            _Writer.Write(.Field)
            Return _Field
        End With
    End Function
End Class

''' <summary>
''' Fixed-layout body: two values read through the UInt16BE helpers, then eight single bytes. No
''' strings and no encoding byte are involved.
''' </summary>
Friend Class ReverbOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New Reverb())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, Reverb)
			' Read and write order must stay identical. Swapping two assignments here without
			' swapping the matching writes would move values between channels on save.
			.ReverbLeft = _Reader.ReadUInt16BEToInteger()
			.ReverbRight = _Reader.ReadUInt16BEToInteger()
			.ReverbBouncesLeft = _Reader.ReadByte()
			.ReverbBouncesRight = _Reader.ReadByte()
			.ReverbFeedbackLeftToLeft = _Reader.ReadByte()
			.ReverbFeedbackLeftToRight = _Reader.ReadByte()
			.ReverbFeedbackRightToRight = _Reader.ReadByte()
			.ReverbFeedbackRightToLeft = _Reader.ReadByte()
			.PremixLeftToRight = _Reader.ReadByte()
			.PremixRightToLeft = _Reader.ReadByte()
		End With
	End Sub

	''' <summary>
	''' Each ReadByte above pairs with a byte Write below, in the same sequence.
	''' </summary>
	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, Reverb)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			_Writer.WriteIntegerToUInt16BE(.ReverbLeft)
			_Writer.WriteIntegerToUInt16BE(.ReverbRight)
			_Writer.Write(.ReverbBouncesLeft)
			_Writer.Write(.ReverbBouncesRight)
			_Writer.Write(.ReverbFeedbackLeftToLeft)
			_Writer.Write(.ReverbFeedbackLeftToRight)
			_Writer.Write(.ReverbFeedbackRightToRight)
			_Writer.Write(.ReverbFeedbackRightToLeft)
			_Writer.Write(.PremixLeftToRight)
			_Writer.Write(.PremixRightToLeft)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is an encoding byte, a MIME type, a picture type, a description and the image bytes.
''' Only the description uses the encoding.
''' </summary>
Friend Class AttachedPictureOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New AttachedPicture())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, AttachedPicture)
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			' The MIME type is read without _TextEncoding, even though the encoding byte comes
			' before it.
			.MIMEType = _Reader.ReadTextString()
			.PictureType = _Reader.ReadPictureType()
			.Description = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			' The picture data comes last. ReadPictureData is the final read, and WriteField
			' writes the data after everything else.
			.PictureData = _Reader.ReadPictureData()
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, AttachedPicture)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			BinaryWriterExtensions.Write(_Writer, .MIMEType)
			' PictureType is narrowed to one byte, mirroring ReadPictureType on the read side.
			_Writer.Write(CByte(.PictureType))
			_Writer.Write(.Description, _TextEncoding)
			_Writer.Write(.PictureData)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is an encoding byte, a plain MIME type, an encoded filename and description, then
''' the object bytes to the end.
''' </summary>
Friend Class GeneralEncapsulatedObjectOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New GeneralEncapsulatedObject())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, GeneralEncapsulatedObject)
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			' Like the picture frame, this reads the MIME type as a plain string while the next
			' two strings follow the frame's encoding.
			.MIMEType = _Reader.ReadTextString()
			.Filename = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.ContentDescription = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			' The encapsulated object is appended from the reader's current position to the end of
			' the body, so nothing can follow it.
			.EncapsulatedObject.AddRange(_Reader.ReadBytesToEnd())
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, GeneralEncapsulatedObject)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			BinaryWriterExtensions.Write(_Writer, .MIMEType)
			_Writer.Write(.Filename, _TextEncoding)
			_Writer.Write(.ContentDescription, _TextEncoding)
			_Writer.Write(.EncapsulatedObject)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' The body is only the counter, handled by the ReadCounter and WriteCounter helpers.
''' </summary>
Friend Class PlayCounterOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New PlayCounter())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, PlayCounter)
			' No encoding byte or other field precedes the counter, so the reader starts at the
			' counter itself.
			.Counter = _Reader.ReadCounter()
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, PlayCounter)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			_Writer.WriteCounter(.Counter)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is a plain e-mail string, one rating byte, then the counter. There is no encoding
''' byte in this frame.
''' </summary>
Friend Class PopularimeterOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New Popularimeter())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, Popularimeter)
			' The rating is exactly one byte between the e-mail string and the counter, so it
			' fixes where the counter starts.
			.EmailToUser = _Reader.ReadTextString()
			.Rating = _Reader.ReadByte()
			.Counter = _Reader.ReadCounter()
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, Popularimeter)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			BinaryWriterExtensions.Write(_Writer, .EmailToUser)
			_Writer.Write(.Rating)
			_Writer.WriteCounter(.Counter)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is an encoding byte, a language, then the text, with the text in the frame's
''' encoding.
''' </summary>
Friend Class TermsOfUseFrameOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New TermsOfUseFrame())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, TermsOfUseFrame)
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			.Language = _Reader.ReadLanguage()
			' The text is the last item, read with a single encoding-aware call after the
			' language.
			.TheActualText = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, TermsOfUseFrame)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			_Writer.WriteLanguage(.Language)
			_Writer.Write(.TheActualText, _TextEncoding)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is an encoding byte, a plain price string, an 8-byte date and the seller in the
''' frame's encoding.
''' </summary>
Friend Class OwnershipFrameOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New OwnershipFrame())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, OwnershipFrame)
			' The price is read with ReadTextString and the purchase date as 8 ISO-8859-1 bytes with
			' no $00, not in the frame's encoding. Only Seller uses _TextEncoding, and WriteField
			' matches that split.
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			.PricePayed = _Reader.ReadTextString()
			' BinaryReader.ReadBytes returns fewer than 8 bytes when the stream ends early, so a
			' truncated body gives a shorter DateOfPurch instead of an exception.
			.DateOfPurch = System.Text.Encoding.GetEncoding("iso-8859-1").GetString(_Reader.ReadBytes(8))
			.Seller = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, OwnershipFrame)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			BinaryWriterExtensions.Write(_Writer, .PricePayed)
			' ISO-8859-1 maps each character to one byte. An 8-character DateOfPurch writes 8
			' bytes, but any other length changes the count and shifts where Seller begins on the
			' next read.
			_Writer.Write(System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(.DateOfPurch))
			_Writer.Write(.Seller, _TextEncoding)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' The frame mixes plain strings, fixed 8-byte text, a single byte, encoded strings and trailing
''' raw bytes. The write order below mirrors that sequence.
''' </summary>
Friend Class CommercialFrameOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New CommercialFrame())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, CommercialFrame)
			' Three fields read without the frame's encoding come first: the price string, the
			' valid-until date as 8 bytes with no $00, and the contact URL. A single ReceivedAs byte
			' follows, then seller name and description in _TextEncoding. After those come the
			' picture MIME type and the logo.
			Dim _TextEncoding As TextEncoding = _Reader.ReadTextEncoding()
			.TextEncoding = _TextEncoding
			.PriceString = _Reader.ReadTextString()
			.ValidUntil = System.Text.Encoding.GetEncoding("iso-8859-1").GetString(_Reader.ReadBytes(8))
			.ContactURL = _Reader.ReadTextString()
			' ReceivedAs is a single byte between the contact URL and the seller name. Moving it
			' would misalign both encoded strings.
			.ReceivedAs = _Reader.ReadByte()
			.NameOfSeller = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.Description = _Reader.ReadTextStringAccordingToEncoding(_TextEncoding)
			.PictureMIMEType = _Reader.ReadTextString()
			.SellerLogo.AddRange(_Reader.ReadBytesToEnd())
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, CommercialFrame)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			Dim _TextEncoding As TextEncoding = .TextEncoding
			_Writer.Write(CByte(_TextEncoding))
			BinaryWriterExtensions.Write(_Writer, .PriceString)
			_Writer.Write(System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(.ValidUntil))
			BinaryWriterExtensions.Write(_Writer, .ContactURL)
			_Writer.Write(.ReceivedAs)
			_Writer.Write(.NameOfSeller, _TextEncoding)
			_Writer.Write(.Description, _TextEncoding)
			BinaryWriterExtensions.Write(_Writer, .PictureMIMEType)
			_Writer.Write(.SellerLogo)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is a plain owner identifier, one method symbol byte, then the encryption data to the
''' end.
''' </summary>
Friend Class EncryptionMethodRegistrationOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New EncryptionMethodRegistration())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, EncryptionMethodRegistration)
			.OwnerIdentifier = _Reader.ReadTextString()
			' The method symbol is read as exactly one byte, and WriteField writes it back as one
			' byte in the same place.
			.MethodSymbol = _Reader.ReadByte()
			.EncryptionData.AddRange(_Reader.ReadBytesToEnd())
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, EncryptionMethodRegistration)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			BinaryWriterExtensions.Write(_Writer, .OwnerIdentifier)
			_Writer.Write(.MethodSymbol)
			_Writer.Write(.EncryptionData)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Fixed layout with no encoding byte; the existing comments describe how wide each field is.
''' </summary>
Friend Class RecommendedBufferSizeOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New RecommendedBufferSize())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, RecommendedBufferSize)
			' Layout: 3-byte buffer size, one flag byte, then the 4-byte offset to the next tag.
			.BufferSize = _Reader.ReadUInt24BEToInteger()
			.EmbeddedInfoFlag = _Reader.ReadByte()
			.OffsetToNextTag = _Reader.ReadOffsetToNextTag()
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, RecommendedBufferSize)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			_Writer.WriteIntegerToUInt24BE(.BufferSize)
			_Writer.Write(.EmbeddedInfoFlag)
			' The same bytes that ReadOffsetToNextTag turned into text.
			_Writer.Write(EncodingEx.Convert(System.Text.Encoding.Default, System.Text.Encoding.ASCII, .OffsetToNextTag))
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is a plain owner identifier, preview start and length through the UInt16BE helpers,
''' then opaque encryption info.
''' </summary>
Friend Class AudioEncryptionOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New AudioEncryption())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, AudioEncryption)
			' Layout: owner identifier string, 2-byte preview start and length, then the
			' encryption info to the end of the body.
			.OwnerIdentifier = _Reader.ReadTextString()
			.PreviewStart = _Reader.ReadUInt16BEToInteger()
			.PreviewLength = _Reader.ReadUInt16BEToInteger()
			.EncryptionInfo.AddRange(_Reader.ReadBytesToEnd())
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, AudioEncryption)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			BinaryWriterExtensions.Write(_Writer, .OwnerIdentifier)
			_Writer.WriteIntegerToUInt16BE(.PreviewStart)
			_Writer.WriteIntegerToUInt16BE(.PreviewLength)
			_Writer.Write(.EncryptionInfo)
			Return _Field
		End With
	End Function
End Class

''' <summary>
''' Body layout is a 3-byte identifier, a plain URL, then ISO-8859-1 text to the end of the body.
''' </summary>
Friend Class LinkedInformationOperation
	Inherits ID3v2FrameOperation
	Public Sub New()
		MyBase.New(New LinkedInformation())
	End Sub

	Protected Overrides Sub ReadField(ByVal _Field As MemoryStream)
		Dim _Reader As New BinaryReader(_Field)
		With CType(ID3v2Frame, LinkedInformation)
			' Layout: 3-byte frame identifier, URL string, then ID and additional data as
			' ISO-8859-1 text to the end of the body.
			.FrameIdentifier = EncodingEx.Convert(System.Text.Encoding.ASCII, System.Text.Encoding.Default, _Reader.ReadBytes(3))
			.URL = _Reader.ReadTextString()
			.IDAndAdditionalData = System.Text.Encoding.GetEncoding("iso-8859-1").GetString(_Reader.ReadBytesToEnd())
		End With
	End Sub

	Protected Overrides Function WriteField() As MemoryStream
		With CType(ID3v2Frame, LinkedInformation)
			Dim _Field As New MemoryStream()
			Dim _Writer As New BinaryWriter(_Field)
			_Writer.Write(EncodingEx.Convert(System.Text.Encoding.Default, System.Text.Encoding.ASCII, .FrameIdentifier))
			BinaryWriterExtensions.Write(_Writer, .URL)
			' ISO-8859-1 is one byte per character, so the bytes written here equal the character
			' count of IDAndAdditionalData. This keeps the field's length in step with what
			' ReadBytesToEnd produced.
			_Writer.Write(System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(.IDAndAdditionalData))
			Return _Field
		End With
	End Function
End Class
