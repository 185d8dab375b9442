''' <summary> ID3v2_30 拡張ヘッダ オブジェクト </summary>
Public Class ID3v2ExtendedHeader
	''' <summary> 拡張ヘッダ サイズ（拡張ヘッダの構成要素） </summary>
	Private _ExtendedHeaderSize As Long
	''' <summary> Get: 拡張ヘッダ サイズ（拡張ヘッダの構成要素）<br/>Set: ID3v2Tag オブジェクト自身から指定する場合</summary>
	Public ReadOnly Property ExtendedHeaderSize() As Long
		Get
			Return _ExtendedHeaderSize
		End Get
	End Property
	''' <summary>
	''' 拡張ヘッダ サイズを設定する
	''' </summary>
	''' <param name="_ExtendedHeaderSize"></param>
	Friend Sub SetExtendedHeaderSize(ByVal _ExtendedHeaderSize As Long)
		' Stored as given; nothing ties it to the frames or to the padding.
		Me._ExtendedHeaderSize = _ExtendedHeaderSize
	End Sub

	''' <summary> CRC データの有無のフラグ（拡張ヘッダの構成要素） </summary>
	Private _IsCRCDataPresent As Boolean
	''' <summary> Get/Set: CRC データの有無のフラグ（拡張ヘッダの構成要素）<br/>----------- </summary>
	Public Property IsCRCDataPresent() As Boolean
		Get
			Return _IsCRCDataPresent
		End Get
		Set(ByVal value As Boolean)
			If value Then
				' Setting True again replaces the list and drops any CRC bytes already held;
				' capacity is 4, but the list starts empty.
				_TotalFrameCRC = New List(Of Byte)(4)
			Else
				' TotalFrameCRC can be read only while the flag is True, because the list is
				' Nothing otherwise.
				_TotalFrameCRC = Nothing
			End If
			_IsCRCDataPresent = value
		End Set
	End Property

	''' <summary> パディングのサイズ（拡張ヘッダの構成要素） </summary>
	Private _SizeOfPadding As Long
	''' <summary> Get: パディングのサイズ（拡張ヘッダの構成要素）<br/>Set: ID3v2Tag オブジェクト自身から指定する場合</summary>
	Public ReadOnly Property SizeOfPadding() As Long
		Get
			Return _SizeOfPadding
		End Get
	End Property
	''' <summary>
	''' パディングのサイズを設定する
	''' </summary>
	''' <param name="_SizeOfPadding"></param>
	Friend Sub SetSizeOfPadding(ByVal _SizeOfPadding As Long)
		' Friend setter; the value is stored without any check.
		Me._SizeOfPadding = _SizeOfPadding
	End Sub

	''' <summary> <u>総</u>フレーム CRC（拡張ヘッダの構成要素） </summary>
	Private _TotalFrameCRC As List(Of Byte)
	''' <summary>
	''' Get: <u>総</u>フレーム CRC（拡張ヘッダの構成要素）<br/>
	''' Get/Set: CRC データの有無のフラグをセットする事で、自動的に生成される
	''' </summary>
	Public ReadOnly Property TotalFrameCRC() As IList(Of Byte)
		Get
			' Callers get a read-only view; the mutable list is reached through
			' GetTotalFrameCRC inside this assembly.
			Return _TotalFrameCRC.AsReadOnly
		End Get
	End Property
	''' <summary>
	''' 書込の際、値を取り出す（再計算後にセットするため、読込時のような処理を行えない）
	''' </summary>
	''' <returns>読込時、設定後取得したIListオブジェクト</returns>
	Friend Function GetTotalFrameCRC() As List(Of Byte)
		Return _TotalFrameCRC
	End Function
End Class
