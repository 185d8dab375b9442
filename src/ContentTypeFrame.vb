''' <summary> "Content type" オブジェクト（"TCON"） </summary>
Public Class ContentTypeFrame
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TCON"; the text is not checked against any list.
		MyBase.New("TCON")
	End Sub
End Class
