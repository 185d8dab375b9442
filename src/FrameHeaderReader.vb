Imports System.IO
Imports System.Text

''' <summary>
''' Reads one ID3v2.3 frame header in file order: the 4-character frame ID, the 4-byte
''' big-endian size (not synchsafe) and the two flag bytes.
''' </summary>
Friend Class FrameHeaderReader
    Inherits ID3v2Reader
    Private _BinaryReader As BinaryReader

    Public Sub New(input As Stream)
        MyBase.New(input)
        _BinaryReader = New BinaryReader(input)
    End Sub

    Public Overridable Function Read() As FrameHeader
        Dim FrameHeader As New FrameHeader

        FrameHeader.FrameID = EncodingConvert(Encoding.ASCII, Encoding.Default, _BinaryReader.ReadBytes(4))
        FrameHeader.Size = _BinaryReader.ReadUInt32BEToLong()

        ' The first flag byte goes last, so that &HF is its top bit (tag alter preservation) and
        ' &H7 the top bit of the second byte (compression), as SetFrameHeader reads them.
        Dim Flags As Byte() = _BinaryReader.ReadBytes(2)
        Array.Reverse(Flags)
        FrameHeader.Flags = New BitArray(Flags)

        Return FrameHeader
    End Function
End Class
