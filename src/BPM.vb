' Represents a beats-per-minute text frame and narrows the base text frame setters. The encoding
' must stay ISO-8859-1 and the value may contain only digits, so an invalid value throws
' ID3v2Exception before it reaches the base storage.
Imports System.Text.RegularExpressions

''' <summary> "BPM" オブジェクト（"TBPM"） </summary>
Public Class BPM
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TBPM")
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
			' The pattern also accepts an empty string, so "128" passes and so does "", while
			' "12.5" throws.
			If Not Regex.IsMatch(value, "^[0-9]*$") Then
				Throw New ID3v2Exception("「一分間の拍数」フレームの「情報」は、数字文字列でなければなりません")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
