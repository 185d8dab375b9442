''' <summary> "Official audio file webpage" フレーム オブジェクト（"WOAF"） </summary>
Public Class OfficialAudioFileWebpage
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WOAF"; the URL is not checked.
		MyBase.New("WOAF")
	End Sub
End Class
