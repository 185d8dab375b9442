Imports System.IO

''' <summary>
''' Reads a whole ID3v2.3 tag: header, extended header, frames in file order, padding, and the
''' audio that follows the tag.
''' </summary>
Public Class ID3v2TagReader
    Inherits ID3v2Reader
    Private _BinaryReader As BinaryReader

    Public Sub New(input As Stream)
        MyBase.New(input)
        _BinaryReader = New BinaryReader(input)
    End Sub

    Public Sub New(path As String)
        Me.New(File.OpenRead(path))
    End Sub

    Public Function Read() As ID3v2Tag
        Dim Flags As BitArray
        Dim Size As Integer

        ' The 10-byte header is parsed from its own copy. Disposing the header reader therefore
        ' leaves the main stream open and positioned at the tag body.
        Using HeaderReader As New ID3v2HeaderReader(New MemoryStream(_BinaryReader.ReadBytes(10)))
            If HeaderReader.ReadID3v2OrFileIdentifier() <> "ID3" Then
                Throw New ID3v2Exception("ID3v2 タグが見つかりません")
            End If
            Dim MajorVersion As Byte = HeaderReader.ReadMajorVersion()
            Dim RevisionNumber As Byte = HeaderReader.ReadRevisionNumber()
            ' Only version 3.0 passes. For example, a major version 4 tag throws
            ' ID3v2NotSupportedException before any body bytes are read.
            If MajorVersion <> 3 OrElse RevisionNumber <> 0 Then
                Throw New ID3v2NotSupportedException(MajorVersion, RevisionNumber)
            End If
            Flags = HeaderReader.ReadID3v2Flags()
            Size = HeaderReader.ReadID3v2Size()
        End Using

        ' Size is the stored length of everything after the header: extended header, frames and
        ' padding. For an unsynchronised tag it includes the inserted $00 bytes, which
        ' Resynchronise then removes.
        Dim Body As Byte() = _BinaryReader.ReadBytes(Size)
        If Flags(7) Then
            Body = Resynchronise(Body)
        End If

        ' Copied, so that the audio stays readable after this reader has disposed its stream.
        Dim AudioData As New MemoryStream()
        ' Everything from the end of the tag to the end of the input is kept as the audio.
        BaseStream.CopyTo(AudioData)
        AudioData.Position = 0

        Dim Tag As New ID3v2Tag(AudioData)
        Tag.IsUnsynchronisation = Flags(7)
        Tag.SetIsExtendedHeader(Flags(6))
        Tag.IsExperimentalIndicator = Flags(5)
        Tag.SetID3v2Size(Size)

        Dim BodyStream As New MemoryStream(Body)
        Dim BodyReader As New BinaryReader(BodyStream)

        If Tag.IsExtendedHeader Then
            ' The extended header's size field does not count its own 4 bytes. The sub-reader
            ' therefore gets exactly the flags, the padding size and the optional CRC, for example
            ' 10 bytes when a CRC is present.
            Dim ExtendedHeaderSize As Long = BodyReader.ReadUInt32BEToLong()
            Using ExtendedHeaderReader As New ID3v2ExtendedHeaderReader(New MemoryStream(BodyReader.ReadBytes(CInt(ExtendedHeaderSize))))
                Dim ExtendedHeader As ID3v2ExtendedHeader = ExtendedHeaderReader.Read()
                With Tag.ID3v2ExtendedHeader
                    .SetExtendedHeaderSize(ExtendedHeader.ExtendedHeaderSize)
                    .SetSizeOfPadding(ExtendedHeader.SizeOfPadding)
                    .IsCRCDataPresent = ExtendedHeader.IsCRCDataPresent
                    If .IsCRCDataPresent Then
                        .GetTotalFrameCRC.AddRange(ExtendedHeader.GetTotalFrameCRC)
                    End If
                End With
            End Using
        End If

        ' Frames run until the body ends or padding ($00) starts where a frame ID would be.
        Dim FrameHeaderReader As New FrameHeaderReader(BodyStream)
        ' FrameHeaderReader and BodyReader take turns reading the same BodyStream, so each field
        ' starts right after its header. Requiring 10 bytes stops the loop on a truncated header.
        ' A Size that runs past the body yields only the remaining bytes, because ReadBytes
        ' returns fewer bytes at the end.
        Do While BodyStream.Position + 10 <= BodyStream.Length AndAlso Body(CInt(BodyStream.Position)) <> 0
            Dim FrameHeader As FrameHeader = FrameHeaderReader.Read()
            Dim Field As New MemoryStream(BodyReader.ReadBytes(CInt(FrameHeader.Size)))
            Tag.ID3v2Frames.Add(ID3v2FrameOperationFactory.Create(FrameHeader.FrameID).Create(FrameHeader, Field))
        Loop

        ' Padding is whatever the loop left unread, counted after resynchronisation. For example,
        ' 5 trailing zero bytes give Padding = 5.
        Tag.Padding = CInt(BodyStream.Length - BodyStream.Position)

        Return Tag
    End Function

    ''' <summary>
    ''' Undoes unsynchronisation (ID3v2.3 section 5): each $00 that directly follows a $FF is
    ''' dropped.
    ''' </summary>
    Private Shared Function Resynchronise(_Data As Byte()) As Byte()
        Dim Restored As New List(Of Byte)(_Data.Length)

        For i As Integer = 0 To _Data.Length - 1
            ' A $00 is kept at index 0 and after any byte other than $FF, so FF 00 E0 becomes FF
            ' E0. In FF 00 00 only the first $00 is dropped, because the second follows a $00.
            If Not (_Data(i) = 0 AndAlso i > 0 AndAlso _Data(i - 1) = &HFF) Then
                Restored.Add(_Data(i))
            End If
        Next

        Return Restored.ToArray()
    End Function
End Class
