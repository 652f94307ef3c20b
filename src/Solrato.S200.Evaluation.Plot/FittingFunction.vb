''' <summary>
''' Curve-fitting choices: linear, parameter and Langmuir; Linear is the zero default.
''' </summary>
Friend Enum FittingFunction
    Linear
    Parameter
    Langmuir
End Enum
