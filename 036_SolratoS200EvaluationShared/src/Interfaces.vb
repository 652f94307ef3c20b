Imports Solrato.Data.EvaluationDataManagement

Public Interface IAdjustmentSettings

    ''' <summary>
    ''' Returns the file and cycle of the given cycle as one string.
    ''' </summary>
    Function GetFileAndCycleNumber(ByVal cycle As CycleItem) As String
End Interface

Public Interface ICycleIsIncluded

    Function IsCycleIncluded(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As Boolean

End Interface

Public Interface IVerifyItemName
    ''' <summary>
    ''' silent defaults to False when the argument is omitted.
    ''' </summary>
    Function VerifyItemName(ByVal name As String, Optional ByVal silent As Boolean = False) As Boolean
End Interface
