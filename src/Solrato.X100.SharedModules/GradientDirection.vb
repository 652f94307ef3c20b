''' <summary>
''' Gives the four directions a gradient can run; Left comes first, so it is value 0 and the
''' default.
''' </summary>
Public Enum GradientDirection
    Left
    Right
    Up
    Down
End Enum
