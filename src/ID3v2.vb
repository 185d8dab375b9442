' Holds one ID3v2 tag in memory: the header's identifier, version and flags, the tag size, an
' optional extended header, the frame collection, padding and the audio stream that follows.
' Identifier and version are fixed defaults with no setters. The extended header object is created
' or dropped together with its flag through SetIsExtendedHeader. The size is set only through a
' Friend method and is not computed from frames or padding here.
Imports System.IO

Public Class ID3v2
    Private _ID3v2FileIdentifier As String = "ID3"
    ''' <summary>
    ''' Nothing changes these three fields, so every instance reports "ID3" version 3.0.
    ''' </summary>
    Private _MajorVersion As Byte = 3
    Private _RevisionNumber As Byte = 0
    Private _IsUnsynchronisation As Boolean = False
    Private _IsExtendedHeader As Boolean = False
    Private _IsExperimentalIndicator As Boolean = False
    Public ReadOnly Property ID3v2FileIdentifier As String
        Get
            Return _ID3v2FileIdentifier
        End Get
    End Property
    Public ReadOnly Property MajorVersion As Byte
        Get
            Return _MajorVersion
        End Get
    End Property
    Public ReadOnly Property RevisionNumber As Byte
        Get
            Return _RevisionNumber
        End Get
    End Property
    Public Property IsUnsynchronisation As Boolean
        Get
            Return _IsUnsynchronisation
        End Get
        Set(ByVal value As Boolean)
            _IsUnsynchronisation = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only so the flag can only change through SetIsExtendedHeader, which keeps it matched
    ''' with ID3v2ExtendedHeader.
    ''' </summary>
    Public ReadOnly Property IsExtendedHeader As Boolean
        Get
            Return _IsExtendedHeader
        End Get
    End Property
    Public Sub SetIsExtendedHeader(ByVal _IsExtendedHeader As Boolean)
        Me._IsExtendedHeader = _IsExtendedHeader
        ' True always builds a fresh, empty extended header, replacing any existing one, even when
        ' the flag was already set.
        If _IsExtendedHeader Then
            _ID3v2ExtendedHeader = New ID3v2ExtendedHeader()
        Else
            _ID3v2ExtendedHeader = Nothing
        End If
    End Sub
    Public Property IsExperimentalIndicator As Boolean
        Get
            Return _IsExperimentalIndicator
        End Get
        Set(ByVal value As Boolean)
            _IsExperimentalIndicator = value
        End Set
    End Property

    Private _ID3v2Size As Integer = 0
    Public ReadOnly Property ID3v2Size As Integer
        Get
            Return _ID3v2Size
        End Get
    End Property
    Friend Sub SetID3v2Size(ByVal _ID3v2Size As Integer)
        Me._ID3v2Size = _ID3v2Size
    End Sub

    ''' <summary>
    ''' Stays Nothing until SetIsExtendedHeader(True) is called.
    ''' </summary>
    Private _ID3v2ExtendedHeader As ID3v2ExtendedHeader
    Public ReadOnly Property ID3v2ExtendedHeader As ID3v2ExtendedHeader
        Get
            Return _ID3v2ExtendedHeader
        End Get
    End Property

    ''' <summary>
    ''' Created with the tag; the property hands out this same instance, so frames are added and
    ''' removed on it directly.
    ''' </summary>
    Private _ID3v2Frames As New ID3v2Frames()
    Public ReadOnly Property ID3v2Frames As ID3v2Frames
        Get
            Return _ID3v2Frames
        End Get
    End Property

    Private _Padding As Integer
    Public Property Padding As Integer
        Get
            Return _Padding
        End Get
        Set(ByVal value As Integer)
            _Padding = value
        End Set
    End Property

    Private _AudioData As Stream
    Public ReadOnly Property AudioData As Stream
        Get
            Return _AudioData
        End Get
    End Property
    ''' <summary>
    ''' The stream is kept as given; this class never reads, seeks or closes it.
    ''' </summary>
    Public Sub New(ByVal _AudioData As Stream)
        Me._AudioData = _AudioData
    End Sub
End Class
