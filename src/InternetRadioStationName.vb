''' <summary> "Internet radio station name" オブジェクト（"TRSN"） </summary>
Public Class InternetRadioStationName
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TRSN"; inherits unchecked text and encoding from the base.
		MyBase.New("TRSN")
	End Sub
End Class
