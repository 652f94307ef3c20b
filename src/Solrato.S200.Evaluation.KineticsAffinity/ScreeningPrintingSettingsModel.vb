''' <summary>
''' Plain holder for screening print options: the curve selection flags, starting as AllFlagsSet,
''' one on/off switch per report section, and the selected printer name, with no logic of its own.
''' </summary>
Public Class ScreeningPrintingSettingsModel

#Region " 1. Properties "

    Public Property CurvesToPrint As CurveSelection = CurveSelection.AllFlagsSet
    Public Property IncludeFileInformation As Boolean
    Public Property IncludeKeywordTable As Boolean
    Public Property IncludeThumbnails As Boolean
    Public Property IncludeDataTable As Boolean
    Public Property IncludeTableWithIncludedCurves As Boolean
    Public Property IncludeResultAndParameters As Boolean
    Public Property IncludeSensorgram As Boolean
    Public Property IncludeResponceContentationPlot As Boolean
    Public Property SelectedPrinter As String

#End Region

End Class
