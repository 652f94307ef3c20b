''' <summary>
''' Selects whether the window shows the settings or the results.
''' </summary>
Friend Enum WindowMode
    Settings
    Results
End Enum
