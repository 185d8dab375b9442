Imports System.IO

''' <summary>
''' Reads the ID3v2.3 extended header in file order: two flag bytes, a four-byte big-endian
''' padding size, then a four-byte CRC only when the CRC flag is set.
''' </summary>
Friend Class ID3v2ExtendedHeaderReader
    Inherits ID3v2Reader
    Private _BinaryReader As BinaryReader
    Public Sub New(input As Stream)
        MyBase.New(input)
        _BinaryReader = New BinaryReader(input)
    End Sub

    Public Overridable Function Read() As ID3v2ExtendedHeader
        Dim ID3v2ExtendedHeader As New ID3v2ExtendedHeader
        ID3v2ExtendedHeader.SetExtendedHeaderSize(_BinaryReader.BaseStream.Length)

        Dim ExtendedFlags As System.Collections.BitArray = ReadExtendedFlags()

        ' BitArray numbers bits from the lowest bit of the first byte, so index 7 is the top
        ' bit (0x80) of the first flag byte, the CRC flag.
        ID3v2ExtendedHeader.IsCRCDataPresent = ExtendedFlags.Item(7)

        ' The padding size sits between the flags and the CRC, so these reads must keep this
        ' order.
        ID3v2ExtendedHeader.SetSizeOfPadding(_BinaryReader.ReadUInt32BEToLong())

        If ID3v2ExtendedHeader.IsCRCDataPresent = True Then
            ID3v2ExtendedHeader.GetTotalFrameCRC.AddRange(_BinaryReader.ReadTotalFrameCRC)
        End If

        Return ID3v2ExtendedHeader
    End Function

    Function ReadExtendedFlags() As BitArray
        Dim ExtendedFlags As Byte() = _BinaryReader.ReadBytes(2)

        Return New BitArray(ExtendedFlags)
    End Function

End Class
