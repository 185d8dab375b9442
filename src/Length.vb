' Models a length text frame restricted to ISO-8859-1 and digit-only text. The shadowing setters
' validate first and then delegate to the base, so the base fields remain the single storage.
Imports System.Text.RegularExpressions

''' <summary> "Length" オブジェクト（"TLEN"） </summary>
Public Class Length
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TLEN")

		' Both flags start False in the base frame, so only the file-alter flag actually changes
		' here.
		IsTagAlterPreservation = False
		IsFileAlterPreservation = True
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
			If Not Regex.IsMatch(value, "^[0-9]*$") Then
				Throw New ID3v2Exception("「長さ」フレームの「情報」は、数字文字列でなければなりません")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
