''' <summary> "Encoded by" オブジェクト（"TENC"） </summary>
Public Class EncodedBy
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TENC", with preservation flags set below.
		MyBase.New("TENC")

		IsTagAlterPreservation = False
		' Both preservation flags default to False in the base, so this True is the only
		' change.
		IsFileAlterPreservation = True
	End Sub
End Class
