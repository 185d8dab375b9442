''' <summary> "Payment" フレーム オブジェクト（"WPAY"） </summary>
Public Class Payment
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WPAY"; the URL is not checked.
		MyBase.New("WPAY")
	End Sub
End Class
