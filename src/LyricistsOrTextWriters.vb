''' <summary> "Lyricist(s)/Text writer(s)" オブジェクト（"TEXT"） </summary>
Public Class LyricistsOrTextWriters
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TEXT"; inherits unchecked text and encoding from the base.
		MyBase.New("TEXT")
	End Sub
End Class
