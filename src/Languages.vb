''' <summary> "Languages" オブジェクト（"TLAN"） </summary>
Public Class Languages
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TLAN"; language codes are not checked here.
		MyBase.New("TLAN")
	End Sub
End Class
