''' <summary>
''' Help topics for plot views, their settings and adjustments. Several topics have a separate
''' ReadOnly member next to the editable one, so each state can map to its own help entry.
''' </summary>
Friend Enum HelpTopic
    QCPlot
    QCPlotSettings
    QCPlotSettingsReadOnly
    ResultPlotSettings
    ReportPointAdjustment
    ReportPointAdjustmentReadOnly
    RankingCutOff
    RankingCutOffReadOnly
    CurveFitting
    CurveFittingReadOnly
    CutOffSettings
    RankingSettings
    TableColumns
    ChartCaption
    CleanScreenSettings
    CleanScreen
    CleanScreenReadOnly
    BindingLevelScreenSettings
    BindingLevelScreenSensitivity
    BindingLevelScreenSensitivityReadOnly
    BindingLevelScreen
    BindingLevelScreenReadOnly
End Enum
