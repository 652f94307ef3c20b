''' <summary>
''' Plot kinds: report point against a variable, or against another report point.
''' </summary>
Friend Enum PlotType
    ReportPointVsVariable
    ReportPointVsReportPoint
End Enum
