' Two-way choice for whether an expression parameter is fitted or held constant.
Namespace Expression
	
	Public Enum ParameterFitType
		
		Fit
		Constant
	End Enum
	
End Namespace
