''' <summary> "Subtitle/Description refinement" オブジェクト（"TIT3"） </summary>
Public Class SubtitleOrDescriptionRefinement
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TIT3"; inherits unchecked text and encoding from the base.
		MyBase.New("TIT3")
	End Sub
End Class
