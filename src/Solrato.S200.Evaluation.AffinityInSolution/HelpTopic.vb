''' <summary>
''' Four help topics, numbered from zero in declared order.
''' </summary>
Friend Enum HelpTopic
    Affinity
    Calibration
    Results
    ShowSensorgram
End Enum
