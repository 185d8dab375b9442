''' <summary> "File owner/licensee" オブジェクト（"TOWN"） </summary>
Public Class FileOwnerOrLicensee
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TOWN"; inherits unchecked text and encoding from the base.
		MyBase.New("TOWN")
	End Sub
End Class
