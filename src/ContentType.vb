''' <summary>
''' The content type of a SYLT frame (ID3v2.3 section 4.10).
''' </summary>
Public Enum ContentType As Byte
	Other = 0
	Lyrics = 1
	TextTranscription = 2
	MovementOrPartName = 3
	Events = 4
	Chord = 5
	TriviaOrPopUpInformation = 6
End Enum
