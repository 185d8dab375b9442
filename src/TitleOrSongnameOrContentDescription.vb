''' <summary> "Title/Songname/Content description" オブジェクト（"TIT2"） </summary>
Public Class TitleOrSongnameOrContentDescription
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TIT2"; inherits unchecked text and encoding from the base.
		MyBase.New("TIT2")
	End Sub
End Class
