''' <summary>
''' Specifies the custom report points help topics.
''' </summary>
Public Enum CustomReportPointsHelpTopic
    ''' <summary>
    ''' Custom report point.
    ''' </summary>
    CustomReportPoints = 0
    ''' <summary>
    ''' Settings.
    ''' </summary>
    Settings
End Enum
