''' <summary> ID3v2_30 ヘッダ オブジェクト </summary>
Friend Class ID3v2Header
	''' <summary> <u>ID3v2</u>（ヘッダの構成要素） </summary>
	Private _ID3v2FileIdentifier As String = "ID3"
	''' <summary> Get: <u>ID3v2</u>（ヘッダの構成要素）<br/>----------- </summary>
	Public ReadOnly Property ID3v2FileIdentifier() As String
		Get
			' The identifier, major version and revision are fixed at "ID3", 3 and 0; none of
			' them has a setter.
			Return _ID3v2FileIdentifier
		End Get
	End Property

	''' <summary> <u>ID3v2</u> のバージョンのメジャーバージョン（ヘッダの構成要素） </summary>
	Private _MajorVersion As Byte = 3
	''' <summary> Get: <u>ID3v2</u> のバージョンのメジャーバージョン（ヘッダの構成要素）<br/>----------- </summary>
	Public ReadOnly Property MajorVersion() As Byte
		Get
			Return _MajorVersion
		End Get
	End Property

	''' <summary> <u>ID3v2</u> のバージョンのリビジョンナンバー（ヘッダの構成要素） </summary>
	Private _RevisionNumber As Byte = 0
	''' <summary> Get: <u>ID3v2</u> のバージョンのリビジョンナンバー（ヘッダの構成要素）<br/>----------- </summary>
	Public ReadOnly Property RevisionNumber() As Byte
		Get
			Return _RevisionNumber
		End Get
	End Property

	''' <summary> フラグ（ヘッダの構成要素） </summary>
	Private _ID3v2Flags As Collections.BitArray
	''' <summary> Get/Set: フラグ（ヘッダの構成要素）<br/>----------- </summary>
	Public Property ID3v2Flags() As Collections.BitArray
		Get
			' Nothing until assigned; no bit count is enforced on the array.
			Return _ID3v2Flags
		End Get
		Set(ByVal value As Collections.BitArray)
			_ID3v2Flags = value
		End Set
	End Property

	''' <summary> タグ全サイズ（ヘッダの構成要素） </summary>
	Private _ID3v2Size As Integer
	''' <summary> Get/Set: タグ全サイズ（ヘッダの構成要素）<br/>----------- </summary>
	Public Property ID3v2Size() As Integer
		Get
			Return _ID3v2Size
		End Get
		Set(ByVal value As Integer)
			' Stored without checks, negative values included.
			_ID3v2Size = value
		End Set
	End Property
End Class
