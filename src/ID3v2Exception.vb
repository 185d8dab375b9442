''' <summary>
''' ID3v2Libの仕様で行われる例外処理を扱います。
''' </summary>
Public Class ID3v2Exception
    Inherits Exception
    ''' <param name="_Message">エラーメッセージ</param>
    Public Sub New(_Message As String)
        MyBase.New(_Message)
    End Sub
End Class

''' <summary>
''' ID3v2のバージョン3.0の仕様における例外処理を扱います。
''' </summary>
Public Class ID3v2NotSupportedException
    Inherits ID3v2Exception
    ''' <summary>
    ''' Builds a two-line message: first that only major version 3 revision 0 is handled, then the
    ''' major version and revision number that were found.
    ''' </summary>
    Public Sub New(_MajorVersion As Byte, _RevisionNumber As Byte)
        MyBase.New("Major version 3 Revision number 0 以外には、未対応です" + Environment.NewLine + "Major version " + CStr(_MajorVersion) + " Revision number " + CStr(_RevisionNumber))
    End Sub
End Class
