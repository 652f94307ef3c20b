''' <summary>
''' Options for blank subtraction: its target, which neighbouring blanks to use, and the blank
''' source.
''' </summary>
Public Enum BlankType
	SubtractOnSample
	SubtractOnConc
End Enum

Public Enum BlankSubtractionMode
	NearestBlank
	AverageNearestBlanks
	PrecedingBlank
	FollowingBlank
End Enum

Public Enum BlankSubtractionType
	UseSubtractionCurve
	BlankSampleName
End Enum
