' Extension methods on BinaryReader that decode the fields of ID3v2 frames: single-byte
' enumerations, fixed-width big-endian integers, null-terminated text in ISO-8859-1 or UTF-16, and
' tails that run to the end of the stream. Each call advances the reader's position, so frame
' operations must call them in the order the fields appear. ReadBytesToEnd is the base for the
' methods that consume the rest of a field, such as the counter and picture data, so those fields
' must be read last.
Imports System.IO
Imports System.Drawing
Imports System.Linq
Imports System.Text


Friend Module BinaryReaderExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadBytesToEnd(_BinaryReader As BinaryReader) As Byte()
        ' The count is Length minus Position, so the reader must sit on a seekable stream; a
        ' remainder above Integer.MaxValue makes CInt throw OverflowException.
        Return _BinaryReader.ReadBytes(CInt(_BinaryReader.BaseStream.Length - _BinaryReader.BaseStream.Position))
    End Function

    ''' <summary>
    ''' コンテント・タイプを抽出します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadContentType(_BinaryReader As BinaryReader) As Byte
        ' 中身は、ReadPictureTypeに良く似ている。
        Return _BinaryReader.ReadByte
    End Function

    ''' <summary>
    ''' Reads a counter that fills the rest of the frame and returns it as decimal text; no
    ''' bytes give "". Bodies longer than 4 bytes raise ID3v2Exception.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadCounter(_BinaryReader As BinaryReader) As String
        Dim readBytes As Byte() = _BinaryReader.ReadBytesToEnd()

        If readBytes.Length = 0 Then
            Return ""
        End If

        If readBytes.Length > 4 Then
            Throw New ID3v2Exception("カウンタの長さが４バイトを超えるフレームには対応していません")
        End If

        ' Reversing puts the big-endian bytes in the order BitConverter reads on a
        ' little-endian machine: 00 00 01 00 becomes 256. Resize appends zero high bytes to a
        ' counter shorter than 4 bytes, so 01 02 gives 258.
        Array.Reverse(readBytes)
        Array.Resize(readBytes, 4)
        Return BitConverter.ToUInt32(readBytes, 0).ToString()
    End Function

    ''' <summary>
    ''' 3文字の言語名を読み込みます。
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadLanguage(_BinaryReader As BinaryReader) As String
        ' The three bytes are converted from ASCII to the system default encoding and then
        ' decoded; near the end of the stream fewer bytes give a shorter string.
        Return EncodingEx.Convert(Encoding.ASCII, Encoding.Default, _BinaryReader.ReadBytes(3))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOffsetToNextTag(_BinaryReader As BinaryReader) As String
        ' Like ReadLanguage, this returns four bytes as ASCII text rather than as a number.
        Return EncodingEx.Convert(Encoding.ASCII, Encoding.Default, _BinaryReader.ReadBytes(4))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadPictureData(_BinaryReader As BinaryReader) As Image
        ' Consumes all remaining bytes, so picture data must be the last field read;
        ' Image.FromStream throws ArgumentException when the bytes are not a recognised image
        ' format.
        Return Image.FromStream(New MemoryStream(_BinaryReader.ReadBytesToEnd))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadPictureType(_BinaryReader As BinaryReader) As PictureType
        ' The byte is cast with no range check, so a value with no named member becomes an unnamed
        ' PictureType value rather than an error.
        Return CType(_BinaryReader.ReadByte, ID3v2Lib.ID3v2_30.PictureType)
    End Function

    ''' <summary>
    ''' 次の１バイトを読み込み、それに対応するテキスト・エンコーディングを返します。
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadTextEncoding(_BinaryReader As BinaryReader) As TextEncoding
        ' As with the picture type, an unknown byte is cast unchecked instead of being rejected.
        Return CType(_BinaryReader.ReadByte, TextEncoding)
    End Function

    ''' <summary>
    ''' ISO-8859-1の文字列を、最初のヌル文字まで読み込んで返します。
    ''' </summary>
    ''' <param name="_BinaryReader"></param>
    ''' <returns></returns>
    ''' <remarks>ID3v2_30のテキスト・エンコーディングはISO-8859-1又はUnicodeです。ファーストバイトが0x00ならば、ISO-8859-1ですが、0x01ならば（0x00で無い限り）、Unicodeです。</remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadTextString(_BinaryReader As BinaryReader) As String
        ' Always decodes as ISO-8859-1, whatever encoding byte the frame may carry; the frame
        ' operations use it for owner identifiers.
        Return _BinaryReader.ReadTextStringAccordingToEncoding(TextEncoding.ISO_8859_1)
    End Function

    Private Function EncodingConvert(_SourceEncoding As Encoding, _DestinationEncoding As Encoding, _Bytes As Byte()) As [String]
        Return _DestinationEncoding.GetString(Encoding.Convert(_SourceEncoding, _DestinationEncoding, _Bytes))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadTextStringAccordingToEncoding(_BinaryReader As BinaryReader, _TextEncoding As TextEncoding) As String
        Dim TextString As New List(Of Byte)()

        Select Case _TextEncoding
            Case TextEncoding.ISO_8859_1
                Try
                    ' ReadByte throws EndOfStreamException at the end of the stream, and the empty
                    ' catch turns a missing terminator into the end of the string, so the bytes
                    ' read so far are still returned.
                    Dim b As Byte = _BinaryReader.ReadByte()

                    While Not b = 0
                        TextString.Add(b)

                        b = _BinaryReader.ReadByte()
                    End While

                Catch ex As EndOfStreamException
                End Try

                ' ISO-8859-1 maps each byte to the code point of the same value, so this decode
                ' never fails.
                Return Encoding.GetEncoding("iso-8859-1").GetString(TextString.ToArray())

            Case TextEncoding.Unicode
                ' The two-byte byte order mark decides the byte order: FE FF is UTF-16
                ' big-endian, anything else is decoded as UTF-16 little-endian (Encoding.Unicode).
                Dim bom As Byte() = _BinaryReader.ReadBytes(2)

                ' The string ends at the first two-byte unit of $00 $00, or at the end of the
                ' stream.
                Dim u As Byte() = _BinaryReader.ReadBytes(2)
                ' ReadBytes returns fewer than 2 bytes at the end of the stream, which ends the
                ' loop; a trailing odd byte is dropped.
                While u.Length = 2 AndAlso Not (u(0) = 0 AndAlso u(1) = 0)
                    TextString.AddRange(u)
                    u = _BinaryReader.ReadBytes(2)
                End While

                ' FE FF 00 41 decodes as big-endian to "A", and FF FE 41 00 as little-endian to
                ' "A"; with no BOM bytes, FirstOrDefault gives 0 and little-endian is used.
                Return If(bom.FirstOrDefault() = &HFE, Encoding.BigEndianUnicode, Encoding.Unicode).GetString(TextString.ToArray())

            Case Else
                ' Any other encoding value returns Nothing without consuming bytes.
                Return Nothing
        End Select
    End Function

    Private Function ReadSynchsafeIntegers(_Data As Byte()) As UInteger
        If _Data Is Nothing Then
            Throw New ArgumentNullException("data")
        End If

        Dim result As UInteger = 0
        ' Each byte contributes its low 7 bits, with the first byte most significant; when there
        ' are more than four bytes, only the first four count.
        Dim lastIndex As Integer = If((_Data.Count > 4), 3, _Data.Count - 1)

        For i As Integer = 0 To lastIndex
            result = result Or (CUInt(_Data(i) And &H7F) << (lastIndex - i) * 7)
        Next

        Return result
    End Function

    ''' <summary>
    ''' 時間スタンプフォーマットを返します。
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadTimeStampFormat(_BinaryReader As BinaryReader) As TimeStampFormat
        ' Cast unchecked like the other single-byte enumerations.
        Return CType(_BinaryReader.ReadByte, TimeStampFormat)
    End Function

    ''' <summary>
    ''' 4バイトのフレームCRCを読み込みます。
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadTotalFrameCRC(_BinaryReader As BinaryReader) As Byte()
        ' The bytes are returned raw; if the stream ends early there are fewer than four.
        Return _BinaryReader.ReadBytes(4)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadUInt16BEToInteger(_BinaryReader As BinaryReader) As Integer
        Dim ui16BE As Byte() = _BinaryReader.ReadBytes(2)

        ' Reversing puts the big-endian pair in BitConverter's order on a little-endian machine:
        ' 01 00 gives 256.
        Array.Reverse(ui16BE)

        ' If the stream ends early, ReadBytes gives fewer than 2 bytes and ToUInt16 throws
        ' ArgumentException.
        Return BitConverter.ToUInt16(ui16BE, 0)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadUInt24BEToInteger(_BinaryReader As BinaryReader) As Integer
        Dim ui24BE As Byte() = _BinaryReader.ReadBytes(3)

        Array.Reverse(ui24BE)
        ' Resize appends a zero high byte after the reversal, so 01 00 00 gives 65536, and the
        ' result always fits in an Integer.
        Array.Resize(ui24BE, 4)

        Return CInt(BitConverter.ToUInt32(ui24BE, 0))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadUInt32BEToLong(_BinaryReader As BinaryReader) As Long
        ' 4バイト分を読み込む。
        Dim UInt32BE As Byte() = _BinaryReader.ReadBytes(4)

        Array.Reverse(UInt32BE)

        ' Returning Long keeps the full unsigned range up to 4294967295 without turning large
        ' values negative.
        Return BitConverter.ToUInt32(UInt32BE, 0)
    End Function

End Module 'BinaryReaderExtensions
