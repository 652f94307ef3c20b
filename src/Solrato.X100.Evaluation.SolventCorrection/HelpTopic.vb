''' <summary>
''' Lists the help topics for the settings, extrapolation range and results views.
''' </summary>
Friend Enum HelpTopic
    Settings
    ExtrapolationRange
    ShowSensorgrams
    ResultsCurves
    ResultsOutsideRange
End Enum
