Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Text

''' <summary>
''' Write helpers. Each one must produce the byte layout that its matching
''' BinaryReaderExtensions reader expects.
''' </summary>
Friend Module BinaryWriterExtensions

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _BinaryData As IList(Of Byte))
        ' Writes the bytes with no length prefix, so the reader must know where they end.
        _BinaryWriter.Write(_BinaryData.ToArray())
    End Sub

    ''' <summary>
    ''' 指定されたビット配列をバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_BitArray">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _BitArray As BitArray)
        ' Rounds the bit count up to whole bytes: 10 bits need 2 bytes, and the unused high
        ' bits stay zero.
        Dim b((_BitArray.Count + 7) \ 8 - 1) As Byte
        ' CopyTo uses the same bit order that BitArray(Byte()) reads, so flags round-trip.
        _BitArray.CopyTo(b, 0)

        _BinaryWriter.Write(b)
    End Sub

    ''' <summary>
    ''' 指定されたバイトをバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_Byte">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _Byte As Byte)
        _BinaryWriter.Write(_Byte)
    End Sub

    ''' <summary>
    ''' 指定されたコンテント・タイプをバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_ContentType">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _ContentType As ContentType)
        _BinaryWriter.Write(CByte(_ContentType))
    End Sub

    ''' <summary>
    ''' 指定された整数を4バイト（32ビット）のビッグ・エンディアン形式でバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_Long">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _Long As Long)
        ' CUInt throws OverflowException for negative values or values above
        ' UInteger.MaxValue. The value is written as 4 big-endian bytes: 257 gives 00 00 01
        ' 01.
        Dim uint32BE As UInteger = CUInt(_Long)
        Dim b As Byte() = BitConverter.GetBytes(uint32BE)

        Array.Reverse(b)
        _BinaryWriter.Write(b)
    End Sub

    ''' <summary>
    ''' 指定された画像をバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_PictureData">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _PictureData As Image)
        Dim PictureStream As New MemoryStream()
        ' RawFormat keeps the image's original format, so the bytes match what ReadPictureData
        ' can load.
        _PictureData.Save(PictureStream, _PictureData.RawFormat)

        _BinaryWriter.Write(PictureStream.ToArray)
    End Sub

    ''' <summary>
    ''' 指定されたカウンタをバイナリ・ライターに書き込みます。
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WriteCounter(_BinaryWriter As BinaryWriter, _Counter As String)
        ' An empty counter writes no bytes. UInteger.Parse throws on non-numeric or over-range
        ' text. Otherwise exactly 4 bytes are written, the most ReadCounter accepts: "1000"
        ' gives 00 00 03 E8.
        If _Counter = "" Then
            Return
        End If
        Dim uint32BE As UInteger = UInteger.Parse(_Counter)
        Dim b As Byte() = BitConverter.GetBytes(uint32BE)
        Array.Reverse(b)
        _BinaryWriter.Write(b)
    End Sub

    ''' <summary>
    ''' 指定された言語をバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_Language">書き込み元の値</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WriteLanguage(_BinaryWriter As BinaryWriter, _Language As String)
        ' Writes one byte per character with no terminator, so callers must pass exactly three
        ' characters. Non-ASCII characters become '?'.
        _BinaryWriter.Write(EncodingEx.Convert(Encoding.Default, Encoding.ASCII, _Language))
    End Sub

    ''' <summary>
    ''' 指定されたピクチャ・タイプをバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_PictureType">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _PictureType As PictureType)
        _BinaryWriter.Write(CByte(_PictureType))
    End Sub

    ''' <summary>
    ''' 時間スタンプフォーマットを書き込みます。
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _TimeStampFormat As TimeStampFormat)
        _BinaryWriter.Write(CByte(_TimeStampFormat))
    End Sub

    ''' <summary>
    ''' オーディオ・データを書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_AudioData">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WriteAudioData(_BinaryWriter As BinaryWriter, _AudioData As Stream)
        ' The buffer size comes from Length, so the stream must support Length and be
        ' positioned at its start. An empty stream gives an empty array.
        Dim b As Byte() = New Byte(CInt(_AudioData.Length - 1)) {}

        _AudioData.Read(b, 0, CInt(_AudioData.Length))
        _BinaryWriter.Write(b)
    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _TextEncoding As TextEncoding)
        _BinaryWriter.Write(CByte(_TextEncoding))
    End Sub

    ''' <summary>
    ''' 文字列をバイナリ・ライターにISO-8859-1（デフォルト）で書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_String">書き込み元の値</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _String As String)
        _BinaryWriter.Write(_String, TextEncoding.ISO_8859_1)
    End Sub

    ''' <summary>
    ''' 指定されたテキスト・エンコーディングの文字列をバイナリ・ライターに書き込みます。
    ''' </summary>
    ''' <param name="_BinaryWriter">書き込み先</param>
    ''' <param name="_String">書き込み元の値</param>
    ''' <param name="_TextEncoding">書き込みに使用するテキスト・エンコーディング</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Write(_BinaryWriter As BinaryWriter, _String As String, _TextEncoding As TextEncoding)
        Dim DefaultEncoding As Encoding = Encoding.Default
        Dim eb As Byte()

        Select Case _TextEncoding
            Case TextEncoding.ISO_8859_1
                Dim e As Encoding = System.Text.Encoding.GetEncoding("iso-8859-1")
                Dim l As New List(Of Byte)()
                ' The text is converted from Encoding.Default to ISO-8859-1. Characters
                ' outside Latin-1 become '?'.
                l.AddRange(Encoding.Convert(DefaultEncoding, e, DefaultEncoding.GetBytes(_String)))
                ' A single zero terminator, which ReadTextString stops at.
                l.Add(0)

                eb = l.ToArray()

            Case TextEncoding.Unicode
                Dim e As Encoding = Encoding.Unicode
                Dim l As New List(Of Byte)()
                ' FF FE is the UTF-16 little-endian byte order mark, matching
                ' Encoding.Unicode. ReadTextStringAccordingToEncoding reads them as the byte order.
                l.Add(&HFF)
                l.Add(&HFE)
                l.AddRange(Encoding.Convert(DefaultEncoding, e, DefaultEncoding.GetBytes(_String)))
                ' Two zero bytes end a UTF-16 string for the reader.
                l.Add(0)
                l.Add(0)

                eb = l.ToArray()

            Case Else
                ' For any other encoding, BinaryWriter.Write receives Nothing and throws
                ' ArgumentNullException.
                eb = Nothing
        End Select

        _BinaryWriter.Write(eb)
    End Sub

    ''' <summary>
    ''' 整数を２バイトのビッグ・エンディアンでバイナリ・ライターに書き込みます。
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WriteIntegerToUInt16BE(_BinaryWriter As BinaryWriter, _Integer As Integer)
        ' The counterpart of ReadUInt16BEToInteger: 256 gives 01 00.
        Dim b As Byte() = BitConverter.GetBytes(CUShort(_Integer))
        Array.Reverse(b)
        _BinaryWriter.Write(b)
    End Sub

    ''' <summary>
    ''' 整数を３バイトのビッグ・エンディアンでバイナリ・ライターに書き込みます。
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WriteIntegerToUInt24BE(_BinaryWriter As BinaryWriter, _Integer As Integer)
        ' The counterpart of ReadUInt24BEToInteger: the low three bytes, highest first, so
        ' 65536 gives 01 00 00.
        Dim b As Byte() = BitConverter.GetBytes(_Integer)
        Array.Reverse(b)
        _BinaryWriter.Write(b, 1, 3)
    End Sub
End Module 'BinaryWriterExtensions
