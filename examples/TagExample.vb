Imports System.IO

''' <summary>
''' TagExample.exe INPUT prints INPUT's ID3v2.3 tag; TagExample.exe INPUT OUTPUT TITLE also
''' writes a copy of INPUT to OUTPUT whose title (TIT2) is TITLE.
''' </summary>
Module TagExample

    ''' <summary>
    ''' Only one or three arguments are accepted. Exit code 2 marks a usage error, 1 a tag that
    ''' could not be read, and 0 success.
    ''' </summary>
    Function Main(args As String()) As Integer
        If args.Length <> 1 AndAlso args.Length <> 3 Then
            Console.Error.WriteLine("Usage: TagExample.exe INPUT [OUTPUT TITLE]")
            Return 2
        End If

        Dim Tag As ID3v2Tag
        Try
            ' The reader copies the audio after the tag into memory inside Read, so the tag can
            ' still be written out after End Using disposes the input.
            Using Reader As New ID3v2TagReader(args(0))
                Tag = Reader.Read()
            End Using
        Catch ex As ID3v2Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try

        Console.WriteLine("ID3v2.{0}.{1}, size {2}", Tag.MajorVersion, Tag.RevisionNumber, Tag.ID3v2Size)
        Console.WriteLine("Unsynchronisation: {0}, extended header: {1}, experimental: {2}", Tag.IsUnsynchronisation, Tag.IsExtendedHeader, Tag.IsExperimentalIndicator)
        Console.WriteLine("Padding: {0}", Tag.Padding)
        For Each Frame As ID3v2Frame In Tag.ID3v2Frames
            Console.WriteLine("{0}: {1}", Frame.FrameID, Describe(Frame))
        Next

        If args.Length = 3 Then
            ' The first TIT2 frame is edited in place. If there is none, a new one is appended
            ' after all other frames, so the order of the frames that were read stays the same.
            Dim Title = Tag.ID3v2Frames.OfType(Of TitleOrSongnameOrContentDescription)().FirstOrDefault()
            If Title Is Nothing Then
                Title = New TitleOrSongnameOrContentDescription()
                Tag.ID3v2Frames.Add(Title)
            End If
            Title.Information = args(2)

            ' File.Create truncates an existing OUTPUT. The writer leaves the stream open, so this
            ' Using block closes it.
            Using Output As FileStream = File.Create(args(1))
                Call New ID3v2TagWriter(Output).Write(Tag)
            End Using
            Console.WriteLine("Wrote {0} with the title ""{1}""", args(1), args(2))
        End If

        Return 0
    End Function

    Function Describe(Frame As ID3v2Frame) As String
        ' Types are tested in order and the first match wins. A frame of any other type, unknown
        ' IDs included, is shown by its Size in bytes.
        If TypeOf Frame Is TextInformationFrame Then Return CType(Frame, TextInformationFrame).Information
        If TypeOf Frame Is URLLinkFrames Then Return CType(Frame, URLLinkFrames).URL
        If TypeOf Frame Is Comments Then Return CType(Frame, Comments).TheActualText
        If TypeOf Frame Is UnsychronisedLyricsOrTextTranscription Then Return CType(Frame, UnsychronisedLyricsOrTextTranscription).LyricsOrText
        If TypeOf Frame Is AttachedPicture Then
            With CType(Frame, AttachedPicture)
                Return String.Format("{0}, {1}x{2}", .MIMEType, .PictureData.Width, .PictureData.Height)
            End With
        End If
        Return String.Format("{0} bytes", Frame.Size)
    End Function

End Module
