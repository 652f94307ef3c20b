
Public Enum DataType As Short
	
	BDT_FLT = 1
	
	BDT_DBL = 2
	
End Enum

Public Enum ModelType As Short
	
	Expression = 1
	
	DLL = 2
	
	ODE = 3
	
	RIODE = 4

	' X100 names of the same kinds (021 KineticsAffinity: model files store "1" to "4" or a name).
	OneDimensional = Expression
	System_Event1 = Expression
	System_Event2 = DLL
	System_Event3 = ODE
	Custom_Event4 = RIODE
	OdeExplicitDef = RIODE
	
End Enum

''' <summary>
''' Values stay below 16, which ModelParameter uses as a flag.
''' </summary>
Public Enum ParameterFit As Short
	
	Fixed = 0
	
	FitLocal = 1
	
	FitGlobal = 2

	' S200 names of the same three modes (031 KineticsAffinity: model files, parameter dialogs).
	Constant = Fixed
	NoFit = Fixed
	NotFit = Fixed
	Fix = Fixed
	Unknown = Fixed
	Local = FitLocal
	Fit = FitLocal
	Lin = FitLocal
	[Global] = FitGlobal
	Global_ = FitGlobal
	Fit_Infinite = FitGlobal
	Log = FitGlobal
	' X100 names (021: a report value computed once for all curves, or one per curve).
	FitTogether = FitGlobal
	SeparateFits = FitLocal

End Enum

''' <summary>
''' Model kinds as the S200 models name them (ExpressionType in their files): Expression, ODESimplex
''' and RIODE2 are fitted through Expression, ODE and RIODE (Kinetics and KineticsRmaxMultipleRmax name the RIODE2
''' kinetic models, whose components the screens draw); the others only mark a model's kind.
''' </summary>
Public Enum MathModelType
	Bivariate = 1
	Analytic = 2
	Linear = 3
	Implicit = 4
	Expression
	ODESimplex
	RIODE2
	CONC
	Kinetics = RIODE2
	KineticsRmaxMultipleRmax = RIODE2
	Kinetics_single_cycle_model = CONC + 1
	KineticFunction
	AffinityFunction
	CustomExpression
	ExpressionEvaluatorModel
	BuildYourOwn
	Interaction
	Conformational
	' What the model editor writes: a standalone (rate equation) model, a calibration curve.
	matStandalone = RIODE2
	matCalibrationCurve = Expression
	Statistics
End Enum
