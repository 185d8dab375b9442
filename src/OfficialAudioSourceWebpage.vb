''' <summary> "Official audio source webpage" フレーム オブジェクト（"WOAS"） </summary>
Public Class OfficialAudioSourceWebpage
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WOAS"; the URL is not checked.
		MyBase.New("WOAS")
	End Sub
End Class
