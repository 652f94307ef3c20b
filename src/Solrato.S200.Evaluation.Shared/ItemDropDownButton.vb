''' <summary>
''' Line and marker styles; the three-point markers take power-of-two values 32768 and 16384.
''' </summary>
Enum LineStyle
	Solid
	Dash
	Dot
	DashDot
	DashDotDot
	Null
	InsideFrame
End Enum

Enum MarkerStyle
	None
	Cross
	X
	Square
	SolidSquare
	Diamond
	SolidDiamond
	TriUp
	SolidTriUp
	TriDown
	SolidTriDown
	ThreePointRPoint = 32768
	ThreePointAPoint = 16384
End Enum
