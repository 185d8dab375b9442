''' <summary> "Original release year" オブジェクト（"TORY"） </summary>
Public Class OriginalReleaseYear
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TORY"; unlike Year, its text is not checked for digits.
		MyBase.New("TORY")
	End Sub
End Class
