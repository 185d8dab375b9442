' Handles a frame with any given frame ID by keeping its whole field as raw bytes: reading stores
' every remaining byte, and writing copies them back unchanged.
Imports System.IO

Friend Class UndeclaredID3v2FrameOperation
    Inherits ID3v2FrameOperation

    Public Sub New(_FrameID As String)
        MyBase.New(New UndeclaredID3v2Frame(_FrameID))
    End Sub 'New

    Protected Overrides Sub ReadField(_Field As System.IO.MemoryStream)
        Dim br As New BinaryReader(_Field)
        Dim o As UndeclaredID3v2Frame = CType(Me.ID3v2Frame, UndeclaredID3v2Frame)

        ' Field is replaced each time, not appended to.
        o.Field = br.ReadBytesToEnd()
    End Sub 'ReadField

    Protected Overrides Function WriteField() As MemoryStream
        Dim o As UndeclaredID3v2Frame = CType(Me.ID3v2Frame, UndeclaredID3v2Frame)

        Dim ms As New MemoryStream
        Dim bw As New BinaryWriter(ms)

        bw.Write(o.Field)

        Return ms
    End Function 'WriteField

End Class 'UndeclaredID3v2FrameOperation
