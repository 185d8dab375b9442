''' <summary> "Internet radio station owner" オブジェクト（"TRSO"） </summary>
Public Class InternetRadioStationOwner
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TRSO"; inherits unchecked text and encoding from the base.
		MyBase.New("TRSO")
	End Sub
End Class
