Imports System.IO
Imports Xunit

Public Class FrameOperationTests

    ''' <summary>
    ''' Writes the frame through the factory's operation for its ID and reads the bytes back
    ''' through a new operation, as a tag reader would.
    ''' </summary>
    Friend Shared Function RoundTrip(Of T As ID3v2Frame)(_ID3v2Frame As T) As T
        Dim Bytes As Byte() = ID3v2FrameOperationFactory.Create(_ID3v2Frame.FrameID).Create(_ID3v2Frame).ToArray()
        Dim Header As New FrameHeader With {.FrameID = _ID3v2Frame.FrameID, .Size = Bytes.Length - 10, .Flags = New BitArray(16)}
        Return CType(ID3v2FrameOperationFactory.Create(Header.FrameID).Create(Header, New MemoryStream(Bytes, 10, Bytes.Length - 10)), T)
    End Function

    <Fact>
    Public Sub UserDefinedTextFrameKeepsDescriptionAndValue()
        Dim Read = RoundTrip(New UserDefinedTextInformationFrame With {.Description = "Mood", .Value = "calm"})

        Assert.Equal("Mood", Read.Description)
        Assert.Equal("calm", Read.Value)
    End Sub

    <Fact>
    Public Sub FrameFlagsGoInTheFirstFlagByteFirst()
        Dim Bytes = ID3v2FrameOperationFactory.Create("TENC").Create(New EncodedBy()).ToArray()

        Assert.Equal({CByte(&H40), CByte(0)}, Bytes.Skip(8).Take(2).ToArray())
    End Sub

End Class
