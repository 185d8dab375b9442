' Carries a part-of-a-set value that accepts only ISO-8859-1 and text of the form position or
' position/total. Any other value throws ID3v2Exception.
Imports System.Text.RegularExpressions

''' <summary> "Part of a set" オブジェクト（"TPOS"） </summary>
Public Class PartOfASet
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TPOS")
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
			' Accepts digits alone (including empty) or two non-empty digit runs around one slash:
			' "2" and "1/2" pass, while "1/" and "/2" throw.
			If Not Regex.IsMatch(value, "^([0-9]*|[0-9]+/[0-9]+)$") Then
				Throw New ID3v2Exception("「セット中の位置」フレームの「情報」は、以下の形式でなければなりません。< セット中の位置（数字文字列） > または < セット中の位置（数字文字列） >/< セットの総数（数字文字列） >")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
