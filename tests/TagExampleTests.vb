Imports System.IO
Imports System.Text
Imports Xunit

Public Class TagExampleTests

    <Fact>
    Public Sub ExampleChangesTheTitleOfACopyAndRejectsUntaggedFiles()
        ' A randomly named temp folder keeps this run's files apart from other runs.
        Dim Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        Dim Input = Path.Combine(Folder, "in.mp3"), Output = Path.Combine(Folder, "out.mp3"), Plain = Path.Combine(Folder, "plain.mp3")
        ' The leading zero byte is the ID3v2 text-encoding byte (ISO-8859-1), and the trailing
        ' zero ends the string.
        Dim Body = ID3v2TagReaderTests.Frame("TPE1", Encoding.ASCII.GetBytes(ChrW(0) & "Artist" & ChrW(0)))
        File.WriteAllBytes(Input, ID3v2TagReaderTests.Tag(0, Body).Concat({&HFF, &HFB, 1}).ToArray())
        ' The plain file holds only the audio bytes, with no tag in front of them.
        File.WriteAllBytes(Plain, {&HFF, &HFB, 1})

        Assert.Equal(0, TagExample.Main({Input, Output, "New"}))
        Using Reader As New ID3v2TagReader(Output)
            Dim Result = Reader.Read()
            ' The original artist frame must survive, followed by the new text frame.
            Assert.Equal({"Artist", "New"}, Result.ID3v2Frames.Cast(Of TextInformationFrame)().Select(Function(Frame) Frame.Information))
            ' The audio bytes after the tag must come through unchanged.
            Assert.Equal({CByte(&HFF), CByte(&HFB), CByte(1)}, CType(Result.AudioData, MemoryStream).ToArray())
        End Using
        Assert.Equal(1, TagExample.Main({Plain}))

        Directory.Delete(Folder, True)
    End Sub

End Class
