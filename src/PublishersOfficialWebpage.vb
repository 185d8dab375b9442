''' <summary> "Publishers official webpage" フレーム オブジェクト（"WPUB"） </summary> 
Public Class PublishersOfficialWebpage
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WPUB"; the URL is not checked.
		MyBase.New("WPUB")
	End Sub
End Class
