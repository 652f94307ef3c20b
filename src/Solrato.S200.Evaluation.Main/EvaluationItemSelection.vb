''' <summary>
''' Names which evaluation items an operation covers: none, the current one, the selected ones, or
''' all of them.
''' </summary>
Friend Enum EvaluationItemSelection
    [None]
    Current
    [Selection]
    All
End Enum
