''' <summary>
''' Chooses between plotting report points against a variable or against other report points.
''' </summary>
Friend Enum PlotType
   ReportPointVsVariable
   ReportPointVsReportPoint
End Enum
