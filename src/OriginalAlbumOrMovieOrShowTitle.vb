''' <summary> "Original album/movie/show title" オブジェクト（"TOAL"） </summary>
Public Class OriginalAlbumOrMovieOrShowTitle
	Inherits TextInformationFrame

	Public Sub New()
		' Frame ID "TOAL"; inherits unchecked text and encoding from the base.
		MyBase.New("TOAL")
	End Sub
End Class
