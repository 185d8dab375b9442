' Accepts a time only as ISO-8859-1 text of exactly four digits. Each setter checks first and
' delegates to the base only on success, so a rejected value leaves the old one in place.
Imports System.Text.RegularExpressions

''' <summary> "Time" オブジェクト（"TIME"） </summary>
Public Class Time
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TIME")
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
			' "1430" passes, while "14:30" and "930" throw.
			If Not Regex.IsMatch(value, "^[0-9]{4}$") Then
				Throw New ID3v2Exception("「時間」フレームの「情報」は、数字文字列かつ４文字でなければなりません")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
