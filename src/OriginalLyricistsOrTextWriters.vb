''' <summary> "Original Lyricist(s)/text writer(s)" オブジェクト（"TOLY"） </summary>
Public Class OriginalLyricistsOrTextWriters
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TOLY"; inherits unchecked text and encoding from the base.
		MyBase.New("TOLY")
	End Sub
End Class
