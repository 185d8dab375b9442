Imports System.IO

''' <summary> ID3v2_30 タグ オブジェクト </summary>
Public Class ID3v2Tag
	''' <summary> <u>ID3v2</u>（ヘッダの構成要素） </summary>
	Private _ID3v2OrFileIdentifier As String = "ID3"
	''' <summary> Get: <u>ID3v2</u>（ヘッダの構成要素）<br/>----------- </summary>
	Public ReadOnly Property ID3v2OrFileIdentifier() As String
		Get
			' The identifier, 3 and 0 are fixed and have no setter, so a tag always reports
			' version 2.3.0.
			Return _ID3v2OrFileIdentifier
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

	''' <summary> Unsynchronisation（ヘッダの構成要素） </summary>
	Private _IsUnsynchronisation As Boolean = False
	''' <summary> Get____: Unsynchronisation（ヘッダの構成要素）<br/>Get/Set: Unsynchronisation<br/>----------- </summary>
	Public Property IsUnsynchronisation() As Boolean
		Get
			Return _IsUnsynchronisation
		End Get
		Set(ByVal value As Boolean)
			_IsUnsynchronisation = value
		End Set
	End Property

	''' <summary> 拡張ヘッダの有無が変化した際に発生する </summary>
	Public Event IsExtendedHeaderChanged(ByVal sender As Object, ByVal e As ID3v2FlagEventArgs)

	''' <summary> 拡張ヘッダの有無（ヘッダの構成要素） </summary>
	Private _IsExtendedHeader As Boolean = False
	''' <summary> Get: 拡張ヘッダの有無（ヘッダの構成要素）<br/>Set: ID3v2Tag オブジェクト自身から指定する場合</summary>
	Public ReadOnly Property IsExtendedHeader() As Boolean
		Get
			Return _IsExtendedHeader
		End Get
	End Property
	''' <summary>
	''' 拡張ヘッダの有無を設定する
	''' </summary>
	''' <param name="_IsExtendedHeader">有無</param>
	Public Sub SetIsExtendedHeader(ByVal _IsExtendedHeader As Boolean)
		' The field is set before the event is raised, so handlers that read IsExtendedHeader
		' see the new value.
		Me._IsExtendedHeader = _IsExtendedHeader
		' Raised even when the value is unchanged; the tag's own handler then creates or
		' discards the extended header.
		RaiseEvent IsExtendedHeaderChanged(Me, New ID3v2FlagEventArgs(_IsExtendedHeader))
	End Sub

	''' <summary> 実験的インジケーターのフラグ（ヘッダの構成要素） </summary>
	Private _IsExperimentalIndicator As Boolean = False
	''' <summary> Get/Set: 実験的インジケーターのフラグ（ヘッダの構成要素）<br/>----------- </summary>
	Public Property IsExperimentalIndicator() As Boolean
		Get
			Return _IsExperimentalIndicator
		End Get
		Set(ByVal value As Boolean)
			_IsExperimentalIndicator = value
		End Set
	End Property

	''' <summary> タグ全サイズ（ヘッダの構成要素） </summary>
	Private _ID3v2Size As Integer = 0
	''' <summary> Get: タグ全サイズ（ヘッダの構成要素）<br/>Set: ID3v2Tag オブジェクト自身から指定する場合</summary>
	Public ReadOnly Property ID3v2Size() As Integer
		Get
			Return _ID3v2Size
		End Get
	End Property
	''' <summary>
	''' タグ全サイズを設定する
	''' </summary>
	''' <param name="_ID3v2Size">サイズ</param>
	Friend Sub SetID3v2Size(ByVal _ID3v2Size As Integer)
		' Friend, so only this assembly sets the size; it is stored without any check.
		Me._ID3v2Size = _ID3v2Size
	End Sub

	''' <summary>
	''' 拡張ヘッダの有無情報が変化した時に、それに対応して処理を行う<br/>
	''' つまり、拡張ヘッダの有／無に対応して、拡張ヘッダのインスタンス生成／破棄を行う
	''' </summary>
	Private Sub ID3v2Tag_IsExtendedHeaderChanged(ByVal sender As Object, ByVal e As ID3v2FlagEventArgs) Handles Me.IsExtendedHeaderChanged
		If e.Value = True Then
			' An existing header is kept, so setting True twice preserves its settings.
			If _ID3v2ExtendedHeader Is Nothing Then
				_ID3v2ExtendedHeader = New ID3v2ExtendedHeader()
			End If
		Else
			' Setting False drops the header and everything in it; a later True starts a fresh
			' one.
			_ID3v2ExtendedHeader = Nothing
		End If
	End Sub

	''' <summary> 拡張ヘッダ（拡張ヘッダは自動的に生成される） </summary>
	Private _ID3v2ExtendedHeader As ID3v2ExtendedHeader
	''' <summary> Get: 拡張ヘッダ（拡張ヘッダは自動的に生成される）<br/>Set: ID3v2Tag オブジェクト自身から指定する場合</summary>
	Public ReadOnly Property ID3v2ExtendedHeader() As ID3v2ExtendedHeader
		Get
			' Nothing until SetIsExtendedHeader(True) has been called.
			Return _ID3v2ExtendedHeader
		End Get
	End Property

	''' <summary> フレーム コレクション </summary>
	Private _ID3v2Frames As New ID3v2Frames()
	''' <summary> Get: フレーム コレクション<br/>----------- </summary>
	Public ReadOnly Property ID3v2Frames() As ID3v2Frames
		Get
			Return _ID3v2Frames
		End Get
	End Property

	''' <summary> パディング（パディングのサイズは自動的に設定される） </summary>
	Private _Padding As Integer
	''' <summary> Get/Set: パディング（パディングのサイズは自動的に設定される）<br/>----------- </summary>
	Public Property Padding() As Integer
		Get
			Return _Padding
		End Get
		Set(ByVal value As Integer)
			' Stored as given; no range check is made here.
			_Padding = value
		End Set
	End Property

	''' <summary> オーディオ ストリーム </summary>
	Private _AudioData As Stream
	''' <summary> Get: オーディオ ストリーム<br/>----------- </summary>
	Public ReadOnly Property AudioData() As Stream
		Get
			Return _AudioData
		End Get
	End Property

	Public Sub New(ByVal _AudioData As IO.Stream)
		' Only the stream reference is kept; nothing here reads, seeks or closes it.
		Me._AudioData = _AudioData
	End Sub
End Class
