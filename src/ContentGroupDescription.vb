''' <summary> "Content group description" オブジェクト（"TIT1"） </summary>
Public Class ContentGroupDescription
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TIT1"; inherits unchecked text and encoding from the base.
		MyBase.New("TIT1")
	End Sub
End Class
