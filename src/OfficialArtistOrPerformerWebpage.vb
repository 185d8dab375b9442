''' <summary> "Official artist/performer webpage" フレーム オブジェクト（"WOAR"） </summary>
Public Class OfficialArtistOrPerformerWebpage
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WOAR"; the URL is not checked.
		MyBase.New("WOAR")
	End Sub
End Class
