''' <summary> "Software/Hardware and settings used for encoding" オブジェクト（"TSSE"） </summary>
Public Class SoftwareOrHardwareAndSettingsUsedForEncoding
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TSSE"; inherits unchecked text and encoding from the base.
		MyBase.New("TSSE")
	End Sub
End Class
