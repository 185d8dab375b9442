''' <summary> "Commercial information" フレーム オブジェクト（"WCOM"） </summary>
Public Class CommercialInformation
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WCOM"; the URL is not checked.
		MyBase.New("WCOM")
	End Sub
End Class
