''' <summary> "Band/Orchestra/Accompaniment frame" オブジェクト（"TPE2"） </summary>
Public Class BandOrOrchestraOrAccompaniment
	Inherits TextInformationFrame

	Public Sub New()
		' Fixes the frame ID to "TPE2"; the base accepts any text and encoding.
		MyBase.New("TPE2")
	End Sub
End Class
