''' <summary>
''' The picture type of an APIC frame (ID3v2.3 section 4.15).
''' </summary>
Public Enum PictureType As Byte
	''' <summary>
	''' Each member's value is the picture type byte itself, so any byte from $00 to $14 converts
	''' directly to a member.
	''' </summary>
	Other = &H0
	FileIcon32x32 = &H1
	OtherFileIcon = &H2
	CoverFront = &H3
	CoverBack = &H4
	LeafletPage = &H5
	Media = &H6
	LeadArtistOrLeadPerformerOrSoloist = &H7
	ArtistOrPerformer = &H8
	Conductor = &H9
	BandOrOrchestra = &HA
	Composer = &HB
	LyricistOrTextWriter = &HC
	RecordingLocation = &HD
	DuringRecording = &HE
	DuringPerformance = &HF
	MovieOrVideoScreenCapture = &H10
	ABrightColouredFish = &H11
	Illustration = &H12
	BandOrArtistLogotype = &H13
	PublisherOrStudioLogotype = &H14
End Enum
