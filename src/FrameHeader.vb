''' <summary> フレーム ヘッダ オブジェクト </summary>
Friend Class FrameHeader
	''' <summary> フレーム ID </summary>
	Private _FrameID As String
	''' <summary> Get/Set: フレーム ID<br/>----------- </summary>
	Public Property FrameID() As String
		Get
			' All three members start unset: FrameID and Flags are Nothing and Size is 0.
			Return _FrameID
		End Get
		Set(ByVal value As String)
			_FrameID = value
		End Set
	End Property

	''' <summary> サイズ </summary>
	Private _Size As Long
	''' <summary> Get/Set: サイズ<br/>----------- </summary>
	Public Property Size() As Long
		Get
			Return _Size
		End Get
		Set(ByVal value As Long)
			_Size = value
		End Set
	End Property

	''' <summary> フラグ </summary>
	Private _Flags As Collections.BitArray
	''' <summary> Get/Set: フラグ<br/>----------- </summary>
	Public Property Flags() As Collections.BitArray
		Get
			Return _Flags
		End Get
		Set(ByVal value As Collections.BitArray)
			' Stored by reference; the BitArray length is not checked.
			_Flags = value
		End Set
	End Property
End Class
