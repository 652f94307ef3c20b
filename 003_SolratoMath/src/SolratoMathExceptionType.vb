
''' <summary>
''' Kinds of failure reported through SolratoMathException by the statistics and fitting code.
''' </summary>
Public Enum SolratoMathExceptionType
    BadInData
    FittingFailed
    CalculationFailed
    NotImplemented
    FloatingPointException
    InvalidExpression
    NoPointsLeftInCurve
    ParameterAlreadyExists
    TooManyCurves
    TooManyParameters
    FitInProgress
    NoFitInProgress
    XArray
    YArray
End Enum
