''' <summary>
''' Kinds of evaluation plot, numbered implicitly from QCPlot as zero.
''' </summary>
Friend Enum EvaluationPlotType
    QCPlot
    ResultPlot
    CleanScreen
    BindingLevelScreen
    ManualPlot
    ResultGrid
    CurveOverlay
    Sensogram
End Enum
