''' <summary> "ISRC" オブジェクト（"TSRC"） </summary>
Public Class ISRC
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TSRC"; the code format is not checked here.
		MyBase.New("TSRC")
	End Sub
End Class
