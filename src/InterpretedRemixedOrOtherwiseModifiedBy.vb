''' <summary> "Interpreted, remixed, or otherwise modified by frame" オブジェクト（"TPE4"） </summary>
Public Class InterpretedRemixedOrOtherwiseModifiedBy
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TPE4"; inherits unchecked text and encoding from the base.
		MyBase.New("TPE4")
	End Sub
End Class
