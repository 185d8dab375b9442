''' <summary> "Album/Movie/Show title frame" オブジェクト（"TALB"） </summary>
Public Class AlbumOrMovieOrShowTitle
	Inherits TextInformationFrame

	Public Sub New()
		' Fixes the frame ID to "TALB"; text and encoding are left unchecked.
		MyBase.New("TALB")
	End Sub
End Class
