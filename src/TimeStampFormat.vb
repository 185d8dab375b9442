''' <summary>
''' The time stamp format of ETCO, SYTC and SYLT frames (ID3v2.3 section 4.6).
''' </summary>
Public Enum TimeStampFormat As Byte
	AbsoluteTime32BitSizedUsingMPEGFramesAsUnit = 1
	AbsoluteTime32BitSizedUsingMillisecondsAsUnit = 2
End Enum
