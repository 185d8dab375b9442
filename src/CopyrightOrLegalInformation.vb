''' <summary> "Copyright/Legal information" フレーム オブジェクト（"WCOP"） </summary>
Public Class CopyrightOrLegalInformation
	Inherits URLLinkFrames

	Public Sub New()
		' Fixes the frame ID to "WCOP"; the URL is not checked.
		MyBase.New("WCOP")
	End Sub
End Class
