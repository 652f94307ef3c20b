''' <summary>
''' Curve model choice: linear, polynomial, or none, numbered 0 to 2.
''' </summary>
Public Enum Model
	Linear
	Polynomial
	None
End Enum
