' Chapter 4.
Public Class UserDefinedTextInformationFrame
    Inherits ID3v2Frame

    Public Sub New()
        MyBase.New("TXXX")
    End Sub
    ''' <summary>
    ''' A new frame starts with ISO-8859-1 encoding and an empty description and value, never
    ''' Nothing.
    ''' </summary>
    Public Property TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
    Public Property Description As String = ""
    Public Property Value As String = ""

End Class
