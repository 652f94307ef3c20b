' Runs device-specific keyword mapping chosen by the environment type and tells, for each keyword
' type, whether its value is text or a number.
Imports Solrato.Data.DataManagementBase


Public Class Mapping
    Public Sub New()
    End Sub

#Region " Module Internal Functions "
    Friend Shared Sub DoMapping(ByVal dataManager As DataManagerItem)
        ' Get the environment type
        Dim type As String = ""
        ' No mapping happens when the variable is missing, Nothing or blank; the trimmed value
        ' must equal one of the four names below, and any other type is ignored.
        If Not dataManager.EnvironmentVariables.GetValue(EnvironmentVariableKeys.EnvironmentType, type) Then Exit Sub
        If type Is Nothing Then Exit Sub
        If (type.Trim.Length() = 0) Then Exit Sub

        Select Case type.Trim
            Case "SolratoT100", "SolratoX100", "SolratoT200", "SolratoS200"
                T100Mapping.DoMapping(dataManager)
        End Select
    End Sub
#End Region


#Region "Functions"
    Public Shared Function GetValueTypeForKeywordType(ByVal type As EvaluationDataManagement.KeywordType) As KeywordValueType
        Select Case type
            Case KeywordType.APROG, KeywordType.AssayStep, KeywordType.AssayStepPurpose, _
                 KeywordType.CycleType, KeywordType.FlowCell, KeywordType.SampleName, _
                 KeywordType.SampleBlank, KeywordType.Spot
                Return KeywordValueType.String

            Case KeywordType.DiodeRow, KeywordType.SampleConc, KeywordType.SampleDilution, _
                 KeywordType.SampleMW, KeywordType.SampleD
                Return KeywordValueType.Numerical
            Case KeywordType.Undefined
                Return KeywordValueType.Undefined
        End Select

        ' Any KeywordType not listed above also yields Undefined.
        Return KeywordValueType.Undefined
    End Function

#End Region
End Class
