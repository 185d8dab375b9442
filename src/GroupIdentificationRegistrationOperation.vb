' Reads and writes the body of a group identification registration frame: a null-terminated
' ISO-8859-1 owner identifier, one group-symbol byte, then group-dependent bytes that fill the
' rest. ReadField and WriteField handle these fields in the same order on the frame object given
' to the base constructor.
Imports System.IO

Friend Class GroupIdentificationRegistrationOperation
    Inherits ID3v2FrameOperation
    Public Sub New()
        MyBase.New(New GroupIdentificationRegistration())
    End Sub

    Protected Overrides Sub ReadField(_Field As System.IO.MemoryStream)
        Dim br As New BinaryReader(_Field)
        Dim o As GroupIdentificationRegistration = CType(Me.ID3v2Frame, GroupIdentificationRegistration)

        o.OwnerIdentifier = br.ReadTextString()
        o.GroupSymbol = br.ReadByte()
        o.GroupDependentData.AddRange(br.ReadBytesToEnd())
    End Sub

    Protected Overrides Function WriteField() As MemoryStream
        Dim o As GroupIdentificationRegistration = CType(Me.ID3v2Frame, GroupIdentificationRegistration)

        Dim ms As New MemoryStream()
        Dim bw As New BinaryWriter(ms)

        BinaryWriterExtensions.Write(bw, o.OwnerIdentifier)
        bw.Write(o.GroupSymbol)
        bw.Write(o.GroupDependentData)
        Return ms
    End Function
End Class 'GroupIdentificationRegistrationOperation
