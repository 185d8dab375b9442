' Stores a date text frame whose setters reject any encoding other than ISO-8859-1 and any text
' that is not exactly four digits. A rejected value throws ID3v2Exception and leaves the stored
' value unchanged.
Imports System.Text.RegularExpressions

''' <summary> "Date" オブジェクト（"TDAT"） </summary>
Public Class DateFrame
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TDAT")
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
			' "0512" passes, while "512", "05/12" and an empty string all throw.
			If Not Regex.IsMatch(value, "^[0-9]{4}$") Then
				Throw New ID3v2Exception("「日付」フレームの「情報」は、数字文字列かつ４文字でなければなりません")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
