''' <summary>
''' Three evaluation modes, with Create as the zero value.
''' </summary>
Friend Enum EvaluationMode
    Create
    Edit
    Result
End Enum
