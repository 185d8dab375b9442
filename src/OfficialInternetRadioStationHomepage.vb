''' <summary> "Official Internet radio station homepage" フレーム オブジェクト（"WORS"） </summary>
Public Class OfficialInternetRadioStationHomepage
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WORS"; the URL is not checked.
		MyBase.New("WORS")
	End Sub
End Class
