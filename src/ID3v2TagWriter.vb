Imports System.IO

''' <summary>
''' Writes an ID3v2Tag as an ID3v2.3 tag: header, extended header, frames, padding, then the
''' audio. The caller keeps and closes the output stream.
''' </summary>
Public Class ID3v2TagWriter
    Private _BinaryWriter As BinaryWriter

    Public Sub New(output As Stream)
        _BinaryWriter = New BinaryWriter(output)
    End Sub

    Public Sub Write(_ID3v2Tag As ID3v2Tag)
        Dim Frames As New MemoryStream()
        For Each Frame As ID3v2Frame In _ID3v2Tag.ID3v2Frames
            ID3v2FrameOperationFactory.Create(Frame.FrameID).Create(Frame).WriteTo(Frames)
        Next

        Dim Body As New MemoryStream()
        Dim BodyWriter As New BinaryWriter(Body)

        If _ID3v2Tag.IsExtendedHeader Then
            With _ID3v2Tag.ID3v2ExtendedHeader
                .SetExtendedHeaderSize(If(.IsCRCDataPresent, 10, 6))
                .SetSizeOfPadding(_ID3v2Tag.Padding)

                Dim ExtendedFlags As New BitArray(16)
                ExtendedFlags(7) = .IsCRCDataPresent
                ' The module is named, since BinaryWriter's own Write(Long) writes 8 bytes.
                BinaryWriterExtensions.Write(BodyWriter, .ExtendedHeaderSize)
                BodyWriter.Write(ExtendedFlags)
                BinaryWriterExtensions.Write(BodyWriter, .SizeOfPadding)

                If .IsCRCDataPresent Then
                    .GetTotalFrameCRC.Clear()
                    .GetTotalFrameCRC.AddRange(BitConverter.GetBytes(CRC32(Frames.ToArray())).Reverse())
                    BodyWriter.Write(.GetTotalFrameCRC)
                End If
            End With
        End If

        Frames.WriteTo(Body)
        BodyWriter.Write(New Byte(_ID3v2Tag.Padding - 1) {})

        Dim TagBody As Byte() = Body.ToArray()
        If _ID3v2Tag.IsUnsynchronisation Then
            TagBody = Unsynchronise(TagBody)
        End If
        _ID3v2Tag.SetID3v2Size(TagBody.Length)

        Dim Flags As New BitArray(8)
        Flags(7) = _ID3v2Tag.IsUnsynchronisation
        Flags(6) = _ID3v2Tag.IsExtendedHeader
        Flags(5) = _ID3v2Tag.IsExperimentalIndicator

        _BinaryWriter.Write(System.Text.Encoding.ASCII.GetBytes(_ID3v2Tag.ID3v2OrFileIdentifier))
        _BinaryWriter.Write(_ID3v2Tag.MajorVersion)
        _BinaryWriter.Write(_ID3v2Tag.RevisionNumber)
        _BinaryWriter.Write(Flags)
        ' Synchsafe: 7 bits in each of the four bytes.
        For Shift As Integer = 21 To 0 Step -7
            _BinaryWriter.Write(CByte((TagBody.Length >> Shift) And &H7F))
        Next
        _BinaryWriter.Write(TagBody)

        _ID3v2Tag.AudioData.Position = 0
        _BinaryWriter.WriteAudioData(_ID3v2Tag.AudioData)
        _BinaryWriter.Flush()
    End Sub

    ''' <summary>
    ''' Unsynchronisation (ID3v2.3 section 5): a $00 after each $FF that is followed by $E0 or
    ''' more or by $00, and after a $FF that ends the tag.
    ''' </summary>
    Private Shared Function Unsynchronise(_Data As Byte()) As Byte()
        Dim Result As New List(Of Byte)(_Data.Length)

        For i As Integer = 0 To _Data.Length - 1
            Result.Add(_Data(i))
            If _Data(i) = &HFF AndAlso (i = _Data.Length - 1 OrElse _Data(i + 1) >= &HE0 OrElse _Data(i + 1) = 0) Then
                Result.Add(0)
            End If
        Next

        Return Result.ToArray()
    End Function

    ''' <summary>
    ''' The CRC-32 of ISO 3309, as zlib computes it: "123456789" gives CBF43926.
    ''' </summary>
    Private Shared Function CRC32(_Data As Byte()) As UInteger
        Dim CRC As UInteger = &HFFFFFFFFUI

        For Each b As Byte In _Data
            CRC = CRC Xor b
            For Bit As Integer = 1 To 8
                CRC = If((CRC And 1UI) = 1UI, (CRC >> 1) Xor &HEDB88320UI, CRC >> 1)
            Next
        Next

        Return Not CRC
    End Function
End Class
