''' <summary>
''' X-axis label styles; DoubleLabel is the zero default.
''' </summary>
Friend Enum XAxisScaleEnum
    DoubleLabel
    IntegerLabel
    Hidden
    IsNothing
End Enum
