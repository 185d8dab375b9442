' Helper functions that each take a BinaryReader and decode one ID3v2 frame field at its current
' position, advancing the reader. A frame's fields must therefore be read in their stored order,
' for example the text encoding byte before the string whose decoding it selects. Big-endian
' integers are reversed before BitConverter reads them, which assumes a little-endian host.
' Strings end at a zero terminator or at the end of the stream. ReadBytesToEnd, and through it
' ReadCounter and ReadPictureData, takes everything up to the stream's Length, so the stream must
' be seekable and end with the field.
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Collections
Imports System.Text

Friend Module BinaryReadertensions

    ''' <summary>
    ''' The count is the bytes left between Position and Length of the base stream, so a reader
    ''' already at the end gets an empty array.
    ''' </summary>
    Public Function ReadBytesToEnd(ByVal _BinaryReader As BinaryReader) As Byte()
        Return _BinaryReader.ReadBytes(_BinaryReader.BaseStream.Length - _BinaryReader.BaseStream.Position)
    End Function

    Public Function ReadContentType(ByVal _BinaryReader As BinaryReader) As Byte
        Return _BinaryReader.ReadByte()
    End Function

    ''' <summary>
    ''' The counter is big-endian and fills the rest of the frame; no bytes give "". More than 4
    ''' bytes throws. For example, 00 00 01 02 and 01 02 both give "258".
    ''' </summary>
    Public Function ReadCounter(ByVal _BinaryReader As BinaryReader) As String
        Dim CounterBytes As Byte() = ReadBytesToEnd(_BinaryReader)
        If CounterBytes.Length = 0 Then
            Return ""
        End If
        If CounterBytes.Length > 4 Then
            Throw New ID3v2Exception("カウンタの長さが４バイトを超えるフレームには対応していません")
        End If
        ' Reversing the bytes puts them in the low-byte-first order that BitConverter reads on
        ' a little-endian machine, and Resize adds the zero high bytes of a shorter counter.
        Array.Reverse(CounterBytes)
        Array.Resize(CounterBytes, 4)
        Return BitConverter.ToUInt32(CounterBytes, 0).ToString()
    End Function

    ''' <summary>
    ''' BitArray puts the lowest bit of the first byte at index 0, so bytes 80 00 set only index 7.
    ''' </summary>
    Public Function ReadExtendedFlags(ByVal _BinaryReader As BinaryReader) As BitArray
        Dim ExtendedFlagBytes As Byte() = _BinaryReader.ReadBytes(2)
        Return New BitArray(ExtendedFlagBytes)
    End Function

    ''' <summary>
    ''' Exactly three bytes are taken and handed, with ASCII and the default encoding, to
    ''' EncodingEx.Convert.
    ''' </summary>
    Public Function ReadLanguage(ByVal _BinaryReader As BinaryReader) As String
        Return EncodingEx.Convert(Encoding.ASCII, Encoding.Default, _BinaryReader.ReadBytes(3))
    End Function

    ''' <summary>
    ''' These four bytes come back as text through the same conversion as ReadLanguage, not as a
    ''' number.
    ''' </summary>
    Public Function ReadOffsetToNextTag(ByVal _BinaryReader As BinaryReader) As String
        Return EncodingEx.Convert(Encoding.ASCII, Encoding.Default, _BinaryReader.ReadBytes(4))
    End Function

    Public Function ReadPictureData(ByVal _BinaryReader As BinaryReader) As Image
        ' Image.FromStream keeps using its stream for the image's lifetime, and it throws
        ' ArgumentException when the remaining bytes are not a recognised image.
        Return Image.FromStream(New MemoryStream(ReadBytesToEnd(_BinaryReader)))
    End Function

    Public Function ReadPictureType(ByVal _BinaryReader As BinaryReader) As PictureType
        ' A cast from Byte to an enum keeps any value, even one with no named member; the same
        ' holds for ReadTextEncoding and ReadTimeStampFormat.
        Return CType(_BinaryReader.ReadByte(), PictureType)
    End Function

    Public Function ReadTextEncoding(ByVal _BinaryReader As BinaryReader) As TextEncoding
        Return CType(_BinaryReader.ReadByte(), TextEncoding)
    End Function

    Public Function ReadTextString(ByVal _BinaryReader As BinaryReader) As String
        ' Always decodes as ISO-8859-1, whatever encoding byte the frame carries.
        Return ReadTextStringAccordingToEncoding(_BinaryReader, TextEncoding.ISO_8859_1)
    End Function

    ''' <summary>
    ''' Encodings other than ISO_8859_1 and Unicode return Nothing without reading any byte.
    ''' </summary>
    Public Function ReadTextStringAccordingToEncoding(ByVal _BinaryReader As BinaryReader, ByVal _TextEncoding As TextEncoding) As String
        Dim BytesOfTextString As New List(Of Byte)()
        Select Case _TextEncoding
            Case TextEncoding.ISO_8859_1
                Try
                    ' The terminating zero is consumed but not kept, and hitting the end of the
                    ' stream just ends the string; for 41 42 00 43 the result is "AB" with the
                    ' reader left on 43.
                    Dim ByteReaded As Byte = _BinaryReader.ReadByte()
                    Do While ByteReaded <> 0
                        BytesOfTextString.Add(ByteReaded)
                        ByteReaded = _BinaryReader.ReadByte()
                    Loop
                Catch ex As EndOfStreamException
                End Try
                Return System.Text.Encoding.GetEncoding("iso-8859-1").GetString(BytesOfTextString.ToArray())
            Case TextEncoding.Unicode
                ' The first two bytes are the byte order mark and are not decoded. FE FF means
                ' big-endian; anything else is decoded as little-endian.
                Dim BOMs As Byte() = _BinaryReader.ReadBytes(2)
                Dim ByteReaded As Byte
                Dim TerminationBytesJudging As Boolean = False

                Try

                    ' For little-endian bytes 41 00 00 00 after the BOM: 41 and 00 are added, then
                    ' the zero at an even count is held, and the final zero ends the loop, giving
                    ' "A".
                    ByteReaded = _BinaryReader.ReadByte()
                    ' A zero byte that starts a two-byte unit is held back. A following nonzero
                    ' byte adds both, while a second zero ends the string with both zeros
                    ' consumed. A zero that ends a unit is kept.
                    Do While Not (TerminationBytesJudging And (ByteReaded = 0))
                        If TerminationBytesJudging Then
                            '前回の追加条件の判定中の場合
                            If ByteReaded <> 0 Then
                                BytesOfTextString.Add(0)
                                BytesOfTextString.Add(ByteReaded)
                                TerminationBytesJudging = False
                            End If
                        Else
                            '前回の追加条件の判定中でない場合
                            If ByteReaded = 0 AndAlso BytesOfTextString.Count Mod 2 = 0 Then
                                TerminationBytesJudging = True
                            Else
                                BytesOfTextString.Add(ByteReaded)
                            End If
                        End If
                        ByteReaded = _BinaryReader.ReadByte()
                    Loop
                Catch ex As EndOfStreamException
                End Try
                ' Only the first BOM byte is tested; a BOM cut short by the end of the stream
                ' yields 0 from FirstOrDefault and so little-endian decoding.
                Return If(BOMs.FirstOrDefault() = &HFE, System.Text.Encoding.BigEndianUnicode, System.Text.Encoding.Unicode).GetString(BytesOfTextString.ToArray())
            Case Else
                Return Nothing
        End Select
    End Function

    Public Function ReadTimeStampFormat(ByVal _BinaryReader As BinaryReader) As TimeStampFormat
        Return CType(_BinaryReader.ReadByte(), TimeStampFormat)
    End Function

    Public Function ReadTotalFrameCRC(ByVal _BinaryReader As BinaryReader) As Byte()
        ' The four CRC bytes are returned raw, in stored order, without conversion.
        Return _BinaryReader.ReadBytes(4)
    End Function

    Public Function ReadUInt16BEToInteger(ByVal _BinaryReader As BinaryReader) As Integer
        ' For 01 02, reversing gives 02 01, which BitConverter reads as 258; fewer than two bytes
        ' left makes BitConverter throw.
        Dim IntegerBytes As Byte() = _BinaryReader.ReadBytes(2)
        Array.Reverse(IntegerBytes)
        Return BitConverter.ToUInt16(IntegerBytes, 0)
    End Function

    Public Function ReadUInt24BEToInteger(ByVal _BinaryReader As BinaryReader) As Integer
        ' Index 0 stays zero and becomes the high byte after reversing, so 01 02 03 becomes 03 02
        ' 01 00 and reads as 66051.
        Dim IntegerBytes As Byte() = New Byte(3) {}
        _BinaryReader.ReadBytes(3).CopyTo(IntegerBytes, 1)
        Array.Reverse(IntegerBytes)
        Return BitConverter.ToUInt32(IntegerBytes, 0)
    End Function
    ''' <summary>
    ''' A Long holds the full unsigned range, so FF FF FF FF gives 4294967295 instead of a negative
    ''' number.
    ''' </summary>
    Public Function ReadUInt32BEToLong(ByVal _BinaryReader As BinaryReader) As Long
        Dim LongBytes As Byte() = _BinaryReader.ReadBytes(4)
        Array.Reverse(LongBytes)
        Return BitConverter.ToUInt32(LongBytes, 0)
    End Function

End Module
