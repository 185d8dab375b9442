''' <summary>
''' The encoding byte that starts a text-bearing frame (ID3v2.3 section 3.3).
''' </summary>
Public Enum TextEncoding As Byte
	ISO_8859_1 = 0
	Unicode = 1
End Enum
