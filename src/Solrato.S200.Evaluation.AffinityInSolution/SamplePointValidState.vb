''' <summary>
''' Per-point outcomes; Valid is zero, so it is the default of an unset field.
''' </summary>
Friend Enum SamplePointValidState
    Valid
    ReportPointNotFound
    ReportPointNotValid
    RelativeResponseNotValid
    ConcAVariableNotValid
    ConcBFixNotValid
    ConcBCalculatedNotValid
End Enum
