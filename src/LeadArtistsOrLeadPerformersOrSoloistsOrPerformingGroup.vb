''' <summary> "Lead artists/Lead performer(s)/Soloist(s)/Performing group" オブジェクト（"TPE1"） </summary>
Public Class LeadArtistsOrLeadPerformersOrSoloistsOrPerformingGroup
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TPE1"; inherits unchecked text and encoding from the base.
		MyBase.New("TPE1")
	End Sub
End Class
