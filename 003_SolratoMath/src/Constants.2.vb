
Public Enum DataType As Short
	
	BDT_FLT = 1
	
	BDT_DBL = 2
	
End Enum

Public Enum ModelType As Short
	
	Expression = 1
	
	DLL = 2
	
	ODE = 3
	
	RIODE = 4
	
End Enum

''' <summary>
''' Values stay below 16, which ModelParameter uses as a flag.
''' </summary>
Public Enum ParameterFit As Short
	
	Fixed = 0
	
	FitLocal = 1
	
	FitGlobal = 2
	
End Enum
