' Keeps a playlist delay as digit-only ISO-8859-1 text. A failed check throws before the base
' value is touched.
Imports System.Text.RegularExpressions

''' <summary> "Playlist delay" オブジェクト（"TDLY"） </summary>
Public Class PlaylistDelay
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TDLY")
	End Sub

	''' <summary> Get/Set: テキスト エンコーディング<br/>----------- </summary>
	Public Shadows Property TextEncoding() As TextEncoding
		Get
			Return MyBase.TextEncoding
		End Get
		Set(ByVal value As TextEncoding)
			If value <> TextEncoding.ISO_8859_1 Then
				Throw New ID3v2Exception("数字文字列はすべて、必ず ISO-8859-1 でエンコードされなければいけません")
			Else
				MyBase.TextEncoding = value
			End If
		End Set
	End Property

	''' <summary> Get/Set: テキスト情報<br/>----------- </summary>
	Public Shadows Property Information() As String
		Get
			Return MyBase.Information
		End Get
		Set(ByVal value As String)
			' These checks run only through this type's own members; because they shadow rather
			' than override, a reference typed as TextInformationFrame reaches the base setter
			' directly.
			If Not Regex.IsMatch(value, "^[0-9]*$") Then
				Throw New ID3v2Exception("「プレイリスト遅延時間」フレームの「情報」は、数字文字列でなければなりません")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
