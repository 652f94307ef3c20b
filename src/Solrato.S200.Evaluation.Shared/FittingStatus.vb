''' <summary>
''' Fit status within the assembly, numbered 0 (undefined) to 2 (failure).
''' </summary>
Friend Enum FittingStatus
    Undefined = 0
    vaild = 1
    FittingFail = 2
End Enum
