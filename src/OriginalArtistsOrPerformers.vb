''' <summary> "Original artist(s)/performer(s)" オブジェクト（"TOPE"） </summary>
Public Class OriginalArtistsOrPerformers
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TOPE"; inherits unchecked text and encoding from the base.
		MyBase.New("TOPE")
	End Sub
End Class
