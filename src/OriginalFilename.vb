''' <summary> "Original filename" オブジェクト（"TOFN"） </summary>
Public Class OriginalFilename
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TOFN"; inherits unchecked text and encoding from the base.
		MyBase.New("TOFN")
	End Sub
End Class
