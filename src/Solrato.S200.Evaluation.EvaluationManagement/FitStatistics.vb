''' <summary>
'''	Select fit statistics.
''' </summary>
''' <remarks></remarks>
Public Enum FitStatistics
	''' <summary>
	'''	Standard error.
	''' </summary>
	''' <remarks></remarks>
	StandardError

	''' <summary>
	'''		The t value.
	''' </summary>			
	''' <remarks></remarks>
	TValue

	''' <summary>
	'''	The names other parts use for the same two choices (S200 settings, kinetics models,
	'''	Kinetics Summary), so that a value stored under one name reads back under the other.
	''' </summary>
	StdError = StandardError
	T = TValue
	Sevcik = StandardError
	Shukla = TValue
	noFitStatistics = StandardError
	ChiSqrFitStat = TValue
	''' <summary>
	'''	The names the X100 preferences store and the X100 items test.
	''' </summary>
	NoWeighting = StandardError
	InverseMeasurementVariance = TValue
	AbsoluteError = TValue
End Enum
