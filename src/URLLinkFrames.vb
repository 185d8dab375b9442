''' <summary> 抽象 URL リンク フレーム オブジェクト </summary>
Public Class URLLinkFrames
	Inherits ID3v2Frame

	''' <summary> URL（0 byte で終わる数字文字列） </summary>
	Private _URL As String = ""
	''' <summary> Get/Set: URL（0 byte で終わる数字文字列）<br/>----------- </summary>
	Public Property URL() As String
		Get
			Return _URL
		End Get
		Set(ByVal value As String)
			' Stored without any format check.
			_URL = value
		End Set
	End Property

	Public Sub New(ByVal _FrameID As String)
		' Public, so any frame ID can be passed here without a check.
		MyBase.New(_FrameID)
	End Sub
End Class
