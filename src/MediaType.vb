''' <summary> "Media type" オブジェクト（"TMED"） </summary>
Public Class MediaType
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TMED"; the text is not checked against any list.
		MyBase.New("TMED")
	End Sub
End Class
