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

	''' <summary>The names the evaluation items raise and test for the changes above</summary>
	Data = Curves
	Cycles = CycleIncludeState
	CycleIncludedState = CycleIncludeState
	CycleIncludeStateChanged = CycleIncludeState
	CycleIsIncludedChanged = CycleIncludeState
	RePrepareReportPointsAndClearData = Curves Or ReportPoints Or CycleIncludeState

	''' <summary>Item settings, item name, results and their views</summary>
	Settings = 64
	Name = 128
	ResultChanged = 256
	SubstanceAmount = 512
	RankingView = 1024
	Thumbnail = 2048
	ChartLabelOptions = 4096
	UnitUpdateAllGrids = 8192

	''' <summary>The main window title has changed</summary>
	SystemActivityIndicator = 16384

	''' <summary>The names the X100 evaluation items raise and test for the changes above</summary>
	Layout = Curves
	CurvesChanged = Curves
	ReportPointsChanged = ReportPoints
	IncludeState = CycleIncludeState
	CycleRenamed = CycleIncludeState
	Results = FitStatistics
	RESULT_CHANGE = ReportPoints
	ANALYSIS_CHANGE = CycleIncludeState
	GuiUpdate = Curves Or ReportPoints

End Enum
