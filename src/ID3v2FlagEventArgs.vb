''' <summary> フラグの変化を通知するイベント データ </summary>
Public Class ID3v2FlagEventArgs
	Inherits EventArgs

	''' <summary> フラグの値 </summary>
	Private _Value As Boolean

	''' <summary>
	''' Carries the flag's new value; the tag raises this only after it has stored that value.
	''' </summary>
	Public Sub New(ByVal _ID3v2Flag As Boolean)
		_Value = _ID3v2Flag
	End Sub

	''' <summary> Get: フラグの値<br/>----------- </summary>
	Public ReadOnly Property Value() As Boolean
		Get
			Return _Value
		End Get
	End Property
End Class
