''' <summary>
''' 识别所用的语言
''' </summary>
Public Enum Language
	''' <summary>
	''' Each value is passed unchanged to the OCR call in Initialize.
	''' </summary>
	[Default] = &H800
	English = 9
	ChineseSimplified = 2052
	ChineseTraditional = 1028
	Japanese = 17
End Enum
