' Base for the ID3v2 readers: it holds the input stream, disposes it on Close or Dispose, and
' gives subclasses encoding conversion and synchsafe-integer decoding.
Imports System.IO
Imports System.Linq
Imports System.Text


''' <summary>
''' ID3v2に関する読み込み機能を提供します。
''' </summary>
Public MustInherit Class ID3v2Reader
    Implements IDisposable

    Private _Stream As Stream

    Protected Sub New(input As Stream)
        _Stream = input
    End Sub

    Public Overridable ReadOnly Property BaseStream() As Stream
        Get
            Return _Stream
        End Get
    End Property

    Public Overridable Sub Close()
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The reader owns the stream it was given, so that stream cannot be used after
                ' Close or Dispose.
                _Stream.Dispose()
            End If
        End If
        ' Only the first call with disposing True disposes the stream; later calls just set the
        ' flag again.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードは変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Close()
    End Sub
#End Region

    Protected Function EncodingConvert(_SourceEncoding As Encoding, _DestinationEncoding As Encoding, _Bytes As Byte()) As [String]
        Return _DestinationEncoding.GetString(Encoding.Convert(_SourceEncoding, _DestinationEncoding, _Bytes))
    End Function

    Protected Function ReadSynchsafeIntegers(_Data As Byte()) As UInteger
        If _Data Is Nothing Then
            Throw New ArgumentNullException("data")
        End If

        Dim result As UInteger = 0
        ' For example, 00 00 02 01 gives 2 shifted left by 7, plus 1, which is 257; when there are
        ' more than four bytes, only the first four count.
        Dim lastIndex As Integer = If((_Data.Count > 4), 3, _Data.Count - 1)

        For i As Integer = 0 To lastIndex
            result = result Or (CUInt(_Data(i) And &H7F) << (lastIndex - i) * 7)
        Next

        Return result
    End Function

End Class
