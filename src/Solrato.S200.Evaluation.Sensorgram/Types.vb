''' <summary>
''' Help topics of the sensorgram; the member name follows "Sensorgram_" in the topic id.
''' </summary>
Friend Enum HelpTopic
    Sensorgram
End Enum

''' <summary>
''' The chart labels (BChart label positions) of the sensorgram: caption, response unit, response
''' axis text, time unit and time axis text.
''' </summary>
Friend Enum labelType As Short
    Top = 1
    XAxisScale = 0
    YAxisScale = 3
    XAxisValue = 7
    YAxisValue = 6
End Enum
