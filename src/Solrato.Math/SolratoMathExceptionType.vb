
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
    ' X100 names of the same failures (021 KineticsAffinity).
    NoPointsInCurve = NoPointsLeftInCurve
    CurveCount = TooManyCurves
    NoOfCurvesExceeded = TooManyCurves
    ParameterCount = TooManyParameters
    NoOfParametersExceeded = TooManyParameters
    Math = FloatingPointException
    FatalMathError = FloatingPointException
    OperationYieldsImaginaryResults = FloatingPointException
End Enum
