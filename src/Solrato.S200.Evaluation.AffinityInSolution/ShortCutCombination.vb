''' <summary>
''' Three shortcut actions, with Exclude as the zero value.
''' </summary>
Friend Enum ShortCutCombination
    Exclude
    Include
    Sensorgram
End Enum
