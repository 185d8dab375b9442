''' <summary> "File type" オブジェクト（"TFLT"） </summary>
Public Class FileType
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TFLT"; the text is not checked against any list.
		MyBase.New("TFLT")
	End Sub
End Class
