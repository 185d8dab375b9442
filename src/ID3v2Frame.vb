Imports System.ComponentModel

''' <summary> フレーム オブジェクト </summary>
Public MustInherit Class ID3v2Frame
	''' <summary> フレーム ID（フレーム ヘッダの構成要素） </summary>
	Private _FrameID As String
	''' <summary> Get____: フレーム ID（フレーム ヘッダの構成要素）<br/>Get/Set: Null</summary>
	<Category("Frame header")> _
	Public ReadOnly Property FrameID() As String
		Get
			' Fixed by the derived constructor and has no setter afterwards.
			Return _FrameID
		End Get
	End Property

	''' <summary> サイズ（フレーム ヘッダの構成要素 - 抽象フレーム ヘッダの時点では、読み込まれたデータからしか取得できない） </summary>
	Private _Size As Long = 0
	''' <summary> Get____: サイズ（フレーム ヘッダの構成要素 - 抽象フレーム ヘッダの時点では、読み込まれたデータからしか取得できない）<br/>Get/Set: Null</summary>
	<Category("Frame header")> _
	Public ReadOnly Property Size() As Long
		Get
			Return _Size
		End Get
	End Property
	''' <summary>
	''' サイズを設定する
	''' </summary>
	''' <param name="_Size">サイズ</param>
	Friend Sub SetSize(ByVal _Size As Long)
		' Size starts at 0 and changes only through this Friend method.
		Me._Size = _Size
	End Sub

	''' <summary> Tag Alter Preservation（フレーム ヘッダの構成要素） </summary>
	Private _IsTagAlterPreservation As Boolean = False
	''' <summary> Get/Set: Tag Alter Preservation（フレーム ヘッダの構成要素）<br/>----------- </summary>
	<Category("Frame header")> _
	Public Property IsTagAlterPreservation() As Boolean
		Get
			' The six flags are independent Booleans, all False by default; setting one never
			' changes another or any other field.
			Return _IsTagAlterPreservation
		End Get
		Set(ByVal value As Boolean)
			_IsTagAlterPreservation = value
		End Set
	End Property

	''' <summary> File Alter Preservation（フレーム ヘッダの構成要素） </summary>
	Private _IsFileAlterPreservation As Boolean = False
	''' <summary> Get/Set: File Alter Preservation（フレーム ヘッダの構成要素）<br/>----------- </summary>
	<Category("Frame header")> _
	Public Property IsFileAlterPreservation() As Boolean
		Get
			Return _IsFileAlterPreservation
		End Get
		Set(ByVal value As Boolean)
			_IsFileAlterPreservation = value
		End Set
	End Property

	''' <summary> Read Only（フレーム ヘッダの構成要素） </summary>
	Private _IsReadOnly As Boolean = False
	''' <summary> Get/Set: Read Only（フレーム ヘッダの構成要素）<br/>----------- </summary>
	<Category("Frame header")> _
	Public Property IsReadOnly() As Boolean
		Get
			Return _IsReadOnly
		End Get
		Set(ByVal value As Boolean)
			_IsReadOnly = value
		End Set
	End Property

	''' <summary> Compression（フレーム ヘッダの構成要素） </summary>
	Private _IsCompression As Boolean = False
	''' <summary> Get/Set: Compression（フレーム ヘッダの構成要素）<br/>----------- </summary>
	<Category("Frame header")> _
	Public Property IsCompression() As Boolean
		Get
			Return _IsCompression
		End Get
		Set(ByVal value As Boolean)
			_IsCompression = value
		End Set
	End Property

	''' <summary> Encryption（フレーム ヘッダの構成要素） </summary>
	Private _IsEncryption As Boolean = False
	''' <summary> Get/Set: Encryption（フレーム ヘッダの構成要素）<br/>----------- </summary>
	<Category("Frame header")> _
	Public Property IsEncryption() As Boolean
		Get
			Return _IsEncryption
		End Get
		Set(ByVal value As Boolean)
			_IsEncryption = value
		End Set
	End Property

	''' <summary> Grouping Identity（フレーム ヘッダの構成要素） </summary>
	Private _IsGroupingIdentity As Boolean = False
	''' <summary> Get/Set: Grouping Identity（フレーム ヘッダの構成要素）<br/>----------- </summary>
	<Category("Frame header")> _
	Public Property IsGroupingIdentity() As Boolean
		Get
			Return _IsGroupingIdentity
		End Get
		Set(ByVal value As Boolean)
			_IsGroupingIdentity = value
		End Set
	End Property

	''' <summary> コレクション オブジェクト </summary>
	Private _ID3v2Frames As ID3v2Frames
	''' <summary> Get/Set: 自身が収められているコレクションオブジェクト </summary>
	Friend Property ID3v2Frames() As ID3v2Frames
		Get
			' Set by ID3v2Frames.Add and Insert, so it points to the collection the frame was
			' last added to.
			Return _ID3v2Frames
		End Get
		Set(ByVal value As ID3v2Frames)
			_ID3v2Frames = value
		End Set
	End Property

	''' <summary>
	''' 自身が挿入されているコレクションオブジェクトから自身を削除する
	''' </summary>
	Public Sub Remove()
		' The frame must have been added through ID3v2Frames.Add or Insert first; otherwise
		' the back-reference is Nothing and this call throws NullReferenceException.
		_ID3v2Frames.Remove(Me)
	End Sub

	Protected Sub New(ByVal _FrameID As String)
		' The base stores the ID without checking its length or characters.
		Me._FrameID = _FrameID
	End Sub
End Class
