''' <summary>
''' Chooses whether a gradient's text shows the raw value or a percentage; Value is 0 and the
''' default.
''' </summary>
Public Enum GradientTextStyle
    Value
    Percentage
End Enum
