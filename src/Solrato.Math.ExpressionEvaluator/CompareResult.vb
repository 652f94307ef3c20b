''' <summary>
''' Results of ExpressionEvaluator.CompareDoubles: -1, 0 and +1.
''' </summary>
Friend Enum CompareResult
    LessThen = -1
    Equal = 0
    GreaterThan = 1
End Enum
