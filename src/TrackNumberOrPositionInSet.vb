' Restricts a track-number frame to ISO-8859-1 and text of the form number or number/total, with
' validation in the shadowing setters ahead of the base storage.
Imports System.Text.RegularExpressions

''' <summary> "Track number/Position in set" オブジェクト（"TRCK"） </summary>
Public Class TrackNumberOrPositionInSet
	Inherits TextInformationFrame

	Public Sub New()
		MyBase.New("TRCK")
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
			' "7", "7/12" and an empty string pass; "7/" and "7 / 12" throw, since the pattern
			' allows no spaces.
			If Not Regex.IsMatch(value, "^([0-9]*|[0-9]+/[0-9]+)$") Then
				Throw New ID3v2Exception("「トラックの番号／セット中の位置」フレームの「情報」は、以下の形式でなければなりません。< トラックの番号（数字文字列） > または < トラックの番号（数字文字列） >/< 総トラック数（数字文字列） >")
			Else
				MyBase.Information = value
			End If
		End Set
	End Property
End Class
