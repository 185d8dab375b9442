''' <summary> "Initial key" オブジェクト（"TKEY"） </summary>
Public Class InitialKey
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TKEY"; the text is not checked for any key format.
		MyBase.New("TKEY")
	End Sub
End Class
