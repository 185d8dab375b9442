' Reads and writes a private frame body: a null-terminated ISO-8859-1 owner identifier, then
' private bytes that fill the rest of the field. Both directions handle these fields in the same
' order.
Imports System.IO

Friend Class PrivateFrameOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New PrivateFrame())
    End Sub

    Protected Overrides Sub ReadField(_Field As System.IO.MemoryStream)
        Dim br As New BinaryReader(_Field)
        Dim o As PrivateFrame = CType(Me.ID3v2Frame, PrivateFrame)

        o.OwnerIdentifier = br.ReadTextString
        ' AddRange appends to any data the frame already holds.
        o.ThePrivateData.AddRange(br.ReadBytesToEnd)
    End Sub

    Protected Overrides Function WriteField() As System.IO.MemoryStream
        Dim o As PrivateFrame = CType(Me.ID3v2Frame, PrivateFrame)

        Dim ms As New MemoryStream
        Dim bw As New BinaryWriter(ms)

        BinaryWriterExtensions.Write(bw, o.OwnerIdentifier)
        bw.Write(o.ThePrivateData)

        Return ms
    End Function
End Class
