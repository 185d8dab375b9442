''' <summary> "Conductor" オブジェクト（"TPE3"） </summary>
Public Class Conductor
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TPE3"; inherits unchecked text and encoding from the base.
		MyBase.New("TPE3")
	End Sub
End Class
