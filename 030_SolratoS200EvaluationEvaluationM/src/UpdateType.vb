''' <summary>
''' Gives different information about an update of the Evaluation data
''' </summary>
Public Enum UpdateType

	''' <summary>Sensorgrams data has been updated</summary>
	Curves = 1

	''' <summary>Report Points data has been updated</summary>
	ReportPoints = 2

	''' <summary>Cycle Include states are changed</summary>
	CycleIncludeState = 4

	''' <summary>Fit Statistics are recalculated</summary>
	FitStatistics = 8

	''' <summary>Quality Control states are changed</summary>
	QualityControl = 16

	''' <summary>The Open file is renamed</summary>
	OpenFileName = 32

End Enum
