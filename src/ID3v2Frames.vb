''' <summary> フレーム コレクション オブジェクト </summary>
Public Class ID3v2Frames
	Inherits ObjectModel.Collection(Of ID3v2Frame)

	''' <summary>
	''' 末尾にフレーム オブジェクトを追加する
	''' </summary>
	Public Sub Add(ByVal _ID3v2Frame As ID3v2Frame)
		' The back-reference is set before adding, so Remove works at once on the new frame.
		_ID3v2Frame.ID3v2Frames = Me
		MyBase.Add(_ID3v2Frame)
	End Sub
	''' <summary>
	''' 指定したインデックスにフレーム オブジェクトを追加する
	''' </summary>
	''' <param name="_Index">インデックス</param>
	Public Sub Insert(ByVal _Index As Integer, ByVal _ID3v2Frame As ID3v2Frame)
		' If the index is out of range, the base Insert throws, but the back-reference has
		' already been set.
		_ID3v2Frame.ID3v2Frames = Me
		MyBase.Insert(_Index, _ID3v2Frame)
	End Sub
End Class
