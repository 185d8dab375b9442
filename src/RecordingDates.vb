''' <summary> "Recording dates" オブジェクト（"TRDA"） </summary>
Public Class RecordingDates
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TRDA"; unlike DateFrame, its text is not checked.
		MyBase.New("TRDA")
	End Sub
End Class
