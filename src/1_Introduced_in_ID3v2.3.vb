' Holds one data class for each kind of frame. Each class derives from ID3v2Frame and passes a
' fixed four-character frame ID to the base constructor. The classes have no parsing or writing
' logic; they only hold field values. Strings start empty, enums and numbers start at fixed
' defaults, and raw content is kept either in a read-only List(Of Byte) that is filled in place or
' in a Byte() property that starts as Nothing. Some constructors preset the preservation flags,
' and the counter properties reject text that is not digits. UndeclaredID3v2Frame instead takes
' its frame ID from the caller.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Text.RegularExpressions
' Chapter 4.
Public Class UserDefinedURLLinkFrame
    Inherits ID3v2Frame

    ''' <summary>
    ''' Each constructor hands its own four-character ID to the base class, so the class chosen
    ''' fixes the ID the frame is written with.
    ''' </summary>
    Public Sub New()
        MyBase.New("WXXX")
    End Sub
    ''' <summary>
    ''' These defaults make a new frame complete without any assignment: ISO-8859-1 encoding and
    ''' empty strings.
    ''' </summary>
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property Description As String = ""
    Public Property URL As String = ""

End Class
' Chapter 4.
Public Class InvolvedPeopleList
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("IPLS")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property PeopleListStrings As String = ""

End Class
' Chapter 4.
Public Class MusicCDIdentifier
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("MCDI")
    End Sub
    ''' <summary>
    ''' Read-only and created with the object, so it is never Nothing; callers add bytes to this
    ''' list rather than assign a new one.
    ''' </summary>
    Public ReadOnly Property CDTOC As New List(Of Byte)

End Class
' Chapter 4.
Public Class EventTimingCodes
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("ETCO")
        ' These two flags are only starting values. When a frame is read, SetFrameHeader
        ' overwrites them from the header, so the presets matter only for frames built in code.
        MyBase.IsTagAlterPreservation = False
        MyBase.IsFileAlterPreservation = True
    End Sub
    Public Property TimeStampFormat As TimeStampFormat = TimeStampFormat.AbsoluteTime32BitSizedUsingMPEGFramesAsUnit
    ''' <summary>
    ''' The events after the time stamp format, each a type byte and a 4-byte time stamp, as
    ''' raw bytes. Fill this list in place; the property cannot be given another list.
    ''' </summary>
    Public ReadOnly Property EventData As New List(Of Byte)

End Class
' Chapter 4.
Public Class MPEGLocationLookupTable
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("MLLT")
        MyBase.IsTagAlterPreservation = False
        MyBase.IsFileAlterPreservation = True
    End Sub
    ''' <summary>
    ''' Unlike the list properties, this has no initializer and stays Nothing until assigned. The
    ''' whole frame body is kept here as one unparsed array.
    ''' </summary>
    Public Property Field As Byte()
End Class
' Chapter 4.
Public Class SynchronisedTempoCodes
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("SYTC")
        MyBase.IsTagAlterPreservation = False
        MyBase.IsFileAlterPreservation = True
    End Sub
    Public Property TimeStampFormat As TimeStampFormat = TimeStampFormat.AbsoluteTime32BitSizedUsingMPEGFramesAsUnit
    ''' <summary>
    ''' Filled in place like EventData. The list starts empty, so a new frame has no tempo entries.
    ''' </summary>
    Public ReadOnly Property TempoData As New List(Of Byte)

End Class
' Chapter 4.
Public Class UnsychronisedLyricsOrTextTranscription
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("USLT")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property Language As String = ""
    Public Property ContentDescriptor As String = ""
    Public Property LyricsOrText As String = ""

End Class
' Chapter 4.
Public Class SynchronisedLyricsOrText
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("SYLT")
        MyBase.IsTagAlterPreservation = False
        ' Preset the same way as the other timing frames; a header read later replaces both
        ' values.
        MyBase.IsFileAlterPreservation = True
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property Language As String = ""
    Public Property TimeStampFormat As TimeStampFormat = TimeStampFormat.AbsoluteTime32BitSizedUsingMPEGFramesAsUnit
    Public Property ContentType As ContentType = ContentType.Other
    Public Property ContentDescriptor As String = ""
    ''' <summary>
    ''' The synced text after the content descriptor, each piece of text with its terminator
    ''' and 4-byte time stamp, as raw bytes. Fill this list in place.
    ''' </summary>
    Public ReadOnly Property SyncedTextData As New List(Of Byte)

End Class
' Chapter 4.
Public Class Comments
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("COMM")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property Language As String = ""
    Public Property ShortContentDescriptor As String = ""
    Public Property TheActualText As String = ""

End Class
' Chapter 4.
Public Class RelativeVolumeAdjustment
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("RVAD")
        MyBase.IsTagAlterPreservation = False
        MyBase.IsFileAlterPreservation = True
    End Sub
    Public Property Field As Byte()
End Class
' Chapter 4.
Public Class Equalisation
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("EQUA")
        MyBase.IsTagAlterPreservation = False
        MyBase.IsFileAlterPreservation = True
    End Sub
    ''' <summary>
    ''' Same raw-array storage as the other Field properties; it is Nothing until assigned.
    ''' </summary>
    Public Property Field As Byte()
End Class
' Chapter 4.
Public Class Reverb
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("RVRB")
    End Sub
    ''' <summary>
    ''' The two reverb values are Integer, while the other eight settings are Byte, so those eight
    ''' are limited to 0 through 255 by their type.
    ''' </summary>
    Public Property ReverbLeft As Integer = 0
    Public Property ReverbRight As Integer = 0
    Public Property ReverbBouncesLeft As Byte = 0
    Public Property ReverbBouncesRight As Byte = 0
    Public Property ReverbFeedbackLeftToLeft As Byte = 0
    Public Property ReverbFeedbackLeftToRight As Byte = 0
    Public Property ReverbFeedbackRightToRight As Byte = 0
    Public Property ReverbFeedbackRightToLeft As Byte = 0
    Public Property PremixLeftToRight As Byte = 0
    Public Property PremixRightToLeft As Byte = 0

End Class
' Chapter 4.
Public Class AttachedPicture
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("APIC")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property MIMEType As String = ""
    Public Property PictureType As PictureType = PictureType.Other
    Public Property Description As String = ""
    ''' <summary>
    ''' The picture is held as a System.Drawing Image rather than as raw bytes, and it is Nothing
    ''' until assigned.
    ''' </summary>
    Public Property PictureData As Image = Nothing

End Class
' Chapter 4.
Public Class GeneralEncapsulatedObject
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("GEOB")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property MIMEType As String = ""
    Public Property Filename As String = ""
    Public Property ContentDescription As String = ""
    ''' <summary>
    ''' Raw object bytes go here in place, separate from the three describing strings above.
    ''' </summary>
    Public ReadOnly Property EncapsulatedObject As New List(Of Byte)

End Class
' Chapter 4.
Public Class PlayCounter
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("PCNT")
    End Sub
    ''' <summary>
    ''' Backing field for Counter. It only ever holds text that passed the digit check in the
    ''' setter.
    ''' </summary>
    Private _Counter As String = ""
    Public Property Counter As String
        Get
            Return _Counter
        End Get
        Set
            ' The pattern accepts only ASCII digits and also allows the empty string. For example,
            ' "123" is stored, while "12a" raises ID3v2Exception and leaves the old value. Because
            ' the count is kept as text, its size is not bounded by an integer type.
            If Not Regex.IsMatch(Value, "^[0-9]*$") Then
                Throw New ID3v2Exception("「演奏回数」フレームの「カウンタ」は、数字文字列でなければなりません")
            Else
                _Counter = Value
            End If
        End Set
    End Property
End Class
' Chapter 4.
Public Class Popularimeter
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("POPM")
    End Sub
    Private _EmailToUser As String = ""
    ''' <summary>
    ''' Stored as given; the setter does no checking, unlike Counter below.
    ''' </summary>
    Public Property EmailToUser As String
        Get
            Return _EmailToUser
        End Get
        Set
            _EmailToUser = Value
        End Set
    End Property
    Private _Rating As Byte = 0
    ''' <summary>
    ''' Byte, so the rating runs from 0 to 255 by type alone.
    ''' </summary>
    Public Property Rating As Byte
        Get
            Return _Rating
        End Get
        Set
            _Rating = Value
        End Set
    End Property
    Private _Counter As String = ""
    Public Property Counter As String
        Get
            Return _Counter
        End Get
        Set
            ' Same digit-only rule as PlayCounter.Counter. An empty string passes, and a rejected
            ' value leaves the previous one in place.
            If Not Regex.IsMatch(Value, "^[0-9]*$") Then
                Throw New ID3v2Exception("「演奏回数」フレームの「カウンタ」は、数字文字列でなければなりません")
            Else
                _Counter = Value
            End If
        End Set
    End Property
End Class
' Chapter 4.
Public Class RecommendedBufferSize
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("RBUF")
    End Sub
    Public Property BufferSize As Integer = 0
    Public Property EmbeddedInfoFlag As Byte = 0
    ''' <summary>
    ''' Kept as text, unlike BufferSize, so no numeric range applies to it here.
    ''' </summary>
    Public Property OffsetToNextTag As String = ""

End Class
' Chapter 4.
Public Class AudioEncryption
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("AENC")
    End Sub
    Public Property OwnerIdentifier As String = ""
    ''' <summary>
    ''' Both preview values start at 0 and take any Integer; nothing here relates them to
    ''' EncryptionInfo.
    ''' </summary>
    Public Property PreviewStart As Integer = 0
    Public Property PreviewLength As Integer = 0
    Public ReadOnly Property EncryptionInfo As New List(Of Byte)

End Class
' Chapter 4.
Public Class LinkedInformation
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("LINK")
    End Sub
    Public Property FrameIdentifier As String = ""
    Public Property URL As String = ""
    Public Property IDAndAdditionalData As String = ""

End Class
' Chapter 4.
Public Class TermsOfUseFrame
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("USER")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property Language As String = ""
    Public Property TheActualText As String = ""

End Class
' Chapter 4.
Public Class OwnershipFrame
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("OWNE")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property PricePayed As String = ""
    Public Property DateOfPurch As String = ""
    Public Property Seller As String = ""

End Class
' Chapter 4.
Public Class CommercialFrame
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("COMR")
    End Sub
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property PriceString As String = ""
    Public Property ValidUntil As String = ""
    Public Property ContactURL As String = ""
    ''' <summary>
    ''' A single byte, so only 0 through 255 can be held.
    ''' </summary>
    Public Property ReceivedAs As Byte = 0
    Public Property NameOfSeller As String = ""
    Public Property Description As String = ""
    Public Property PictureMIMEType As String = ""
    Public ReadOnly Property SellerLogo As New List(Of Byte)

End Class
' Chapter 4.
Public Class EncryptionMethodRegistration
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("ENCR")
    End Sub
    Public Property OwnerIdentifier As String = ""
    Public Property MethodSymbol As Byte = 0
    ''' <summary>
    ''' Filled in place after OwnerIdentifier and MethodSymbol are set; it starts empty.
    ''' </summary>
    Public ReadOnly Property EncryptionData As New List(Of Byte)

End Class
' Chapter 4.
Public Class GroupIdentificationRegistration
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("GRID")
    End Sub
    Public Property OwnerIdentifier As String = ""
    Public Property GroupSymbol As Byte = 0
    Public ReadOnly Property GroupDependentData As New List(Of Byte)

End Class
' Chapter 4.
Public Class PrivateFrame
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("PRIV")
    End Sub
    Public Property OwnerIdentifier As String = ""
    ''' <summary>
    ''' Filled in place; the list object itself cannot be replaced.
    ''' </summary>
    Public ReadOnly Property ThePrivateData As New List(Of Byte)

End Class

''' <summary>
''' Unlike the classes above, this class fixes no frame ID, so one class can carry any ID.
''' </summary>
Public Class UndeclaredID3v2Frame
    Inherits ID3v2Frame

    ''' <summary>
    ''' Friend, so only code in the same assembly can create one; the caller supplies the ID.
    ''' </summary>
    Friend Sub New(ByVal _FrameID As String)
        MyBase.New(_FrameID)
    End Sub
    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned.
    ''' </summary>
    Public Property Field As Byte()

End Class
