''' <summary>
''' Coloring choices valued 0 to 4 in declared order, with Undefined last at 4.
''' </summary>
Public Enum ColorByType
	Text
	Numeric
	FileAndCycle
	FileNumber
	Undefined
End Enum
