''' <summary> 抽象テキスト情報フレーム オブジェクト </summary>
Public MustInherit Class TextInformationFrame
	Inherits ID3v2Frame

	''' <summary> テキスト エンコーディング </summary>
	Private _TextEncoding As TextEncoding = TextEncoding.ISO_8859_1
	''' <summary> Get/Set: テキスト エンコーディング<br/>----------- </summary>
	Public Property TextEncoding() As TextEncoding
		Get
			Return _TextEncoding
		End Get
		Set(ByVal value As TextEncoding)
			' Stored without checks; numeric frames shadow this property and Information to
			' restrict values.
			_TextEncoding = value
		End Set
	End Property

	''' <summary> テキスト情報 </summary>
	Private _Information As String = ""
	''' <summary> Get/Set: テキスト情報<br/>----------- </summary>
	Public Property Information() As String
		Get
			Return _Information
		End Get
		Set(ByVal value As String)
			' Defaults to the empty string; any value, Nothing included, is stored.
			_Information = value
		End Set
	End Property

	Protected Sub New(ByVal _FrameID As String)
		MyBase.New(_FrameID)
	End Sub
End Class
