''' <summary>
''' Outcomes of checking a sample curve; Valid is the zero value.
''' </summary>
Friend Enum SampleCurveValidState
    Valid
    TooFewValidPoints
    TooFewIncludedPoints
    TooFewIncludedValidUniqueConcA
    FittingFailed
End Enum
