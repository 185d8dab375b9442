' Converts text between encodings in both directions: bytes in a source encoding become a string,
' and a string becomes bytes in a destination encoding.
Imports System.Text


Friend Class EncodingEx
    Public Shared Function Convert(_SourceEncoding As Encoding, _DestEncoding As Encoding, _Byte As Byte()) As [String]
        Return _DestEncoding.GetString(Encoding.Convert(_SourceEncoding, _DestEncoding, _Byte))
    End Function

    Public Shared Function Convert(_SourceEncoding As Encoding, _DestEncoding As Encoding, _String As [String]) As Byte()
        Return Encoding.Convert(_SourceEncoding, _DestEncoding, _SourceEncoding.GetBytes(_String))
    End Function
End Class 'EncodingEx
