''' <summary> "Composers" オブジェクト（"TCOM"） </summary>
Public Class Composers
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TCOM"; inherits unchecked text and encoding from the base.
		MyBase.New("TCOM")
	End Sub
End Class
