''' <summary> "Publisher" オブジェクト（"TPUB"） </summary>
Public Class Publisher
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TPUB"; inherits unchecked text and encoding from the base.
		MyBase.New("TPUB")
	End Sub
End Class
