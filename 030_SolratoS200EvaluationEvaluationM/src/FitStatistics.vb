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
End Enum
