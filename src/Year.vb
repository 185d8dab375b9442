' Limits a year frame to ISO-8859-1 and exactly four digits, throwing ID3v2Exception on any other
' value.
Imports System.Text.RegularExpressions

''' <summary> "Year" オブジェクト（"TYER"） </summary>
Public Class Year
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TYER")
	End Sub

	''' <summary> Get/Set: テキスト エンコーディング<br/>----------- </summary>
	Public Shadows Property TextEncoding() As TextEncoding
		Get
			Return MyBase.TextEncoding
		End Get
		Set(ByVal value As TextEncoding)
			' The base frame defaults to ISO-8859-1, so this constraint holds from construction,
			' and assigning any other TextEncoding member throws.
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
			' "1999" passes, while "99" throws.
			If Not Regex.IsMatch(value, "^[0-9]{4}$") Then
				Throw New ID3v2Exception("「年」フレームの「情報」は、数字文字列かつ４文字でなければなりません")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
