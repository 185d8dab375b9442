' Reads the fields of the ID3v2 tag header one at a time: the three-byte identifier, major
' version, revision number, one flags byte and a four-byte synchsafe size. Each method advances
' the shared reader, so callers must call them in that order.
Imports System.IO
Imports System.Text

Friend Class ID3v2HeaderReader
    Inherits ID3v2Reader
    Private _BinaryReader As BinaryReader

    Public Sub New(input As Stream)
        MyBase.New(input)
        _BinaryReader = New BinaryReader(input)
    End Sub

    Function ReadID3v2OrFileIdentifier() As String
        Dim ID3v2OrFileIdentifier As Byte() = _BinaryReader.ReadBytes(3)

        Return EncodingConvert(Encoding.ASCII, Encoding.Default, ID3v2OrFileIdentifier)
    End Function

    Function ReadMajorVersion() As Byte
        Return _BinaryReader.ReadByte
    End Function

    Function ReadRevisionNumber() As Byte
        Return _BinaryReader.ReadByte
    End Function

    Function ReadID3v2Flags() As BitArray
        Dim ID3v2Flags As Byte() = _BinaryReader.ReadBytes(1)

        Return New BitArray(ID3v2Flags)
    End Function

    Function ReadID3v2Size() As Integer
        Dim ID3v2Size As Byte() = _BinaryReader.ReadBytes(4)

        Return CInt(ReadSynchsafeIntegers(ID3v2Size))
    End Function
End Class
