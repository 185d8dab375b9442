''' <summary> UFID フレーム オブジェクト </summary>
Public Class UniqueFileIdentifier
	Inherits ID3v2Frame

	''' <summary> UFID フレームの Owner Identifier </summary>
	Private _OwnerIdentifier As String
	''' <summary> Get/Set: UFID フレームの Owner Identifier<br/>----------- </summary>
	Public Property OwnerIdentifier() As String
		Get
			Return _OwnerIdentifier
		End Get
		Set(ByVal value As String)
			_OwnerIdentifier = value
		End Set
	End Property

	''' <summary> UFID フレームの Identifier（最大 64 bytes） </summary>
	Private _Identifier(63) As Byte
	''' <summary> Get/Set: UFID フレームの Identifier（最大 64 bytes）<br/>----------- </summary>
	Public Property Identifier() As Byte()
		Get
			' The default array has 64 elements, indices 0 to 63; the setter stores any array
			' reference as given, of any length.
			Return _Identifier
		End Get
		Set(ByVal value As Byte())
			_Identifier = value
		End Set
	End Property

	Public Sub New()
		MyBase.New("UFID")

		' Starts as an empty string rather than Nothing.
		OwnerIdentifier = ""
	End Sub
End Class
