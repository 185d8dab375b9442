''' <summary> "Copyright message" オブジェクト（"TCOP"） </summary>
Public Class CopyrightMessage
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TCOP"; inherits unchecked text and encoding from the base.
		MyBase.New("TCOP")
	End Sub
End Class
