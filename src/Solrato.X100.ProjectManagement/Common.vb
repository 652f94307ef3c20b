' Shared helpers for the project-management code: message dialogs looked up by enum name in one
' message section, conversion of wizard results into typed default-parameter objects, and a
' two-way mapping between view data types and display names. The parameter factories try each
' known parameter class in a fixed order and fall back to EmptyParameters, so callers get an
' object back in every case. The two name-mapping functions mirror each other and must be changed
' together.
Imports Solrato.X100.SharedModules

Friend Module Common

#Region " Constants "
    ''' <summary>
    ''' Section in which both MyShowMessage overloads look up their keys; the enum member name is
    ''' the key inside this section.
    ''' </summary>
    Friend MESSAGE_SECTION_gb As String = "ProjectManagementMessages"
#End Region

#Region " Private methods "
    ''' <summary>
    ''' The dialog text is found by the enum member's name, so renaming a ProjectManagementMessages
    ''' member needs a matching key in the message section.
    ''' </summary>
    Friend Function MyShowMessage(ByVal parent As Form, ByVal message As ProjectManagementMessages) As DialogResult
        Return Solrato.MessageManagement.MessageManager.Instance.ShowDialog(parent, MESSAGE_SECTION_gb, message.ToString())
    End Function

    ''' <summary>
    ''' Same lookup as above, with the arguments passed on to the message manager along with the
    ''' key.
    ''' </summary>
    Friend Function MyShowMessage(ByVal parent As Form, ByVal message As ProjectManagementMessages, ByVal ParamArray arguments() As String) As DialogResult
        Return Solrato.MessageManagement.MessageManager.Instance.ShowDialog(parent, MESSAGE_SECTION_gb, message.ToString(), arguments)
    End Function

    ''' <summary>
    ''' Both inputs must describe the same parameter (equal Name and Value), or ArgumentException is
    ''' thrown. The result is a new WizardResult with parameter1's name, value and type, holding
    ''' parameter1's sub-results followed by parameter2's. No check for repeated sub-results is made
    ''' here, and parameter1's Type is kept if the two differ.
    ''' </summary>
    Friend Function MergeDefaultParameters(ByVal parameter1 As WizardResult, ByVal parameter2 As WizardResult) As WizardResult
        If parameter2.Name <> parameter1.Name OrElse parameter2.Value <> parameter1.Value Then
            Throw New ArgumentException("The parameter supplied does not have a matching name-value pair.")
        End If

        Dim returnResult As New WizardResult(parameter1.Name, parameter1.Value, parameter1.Type)
        For Each Result As WizardResult In parameter1.SubResults
            returnResult.AddSubResult(Result)
        Next
        For Each Result As WizardResult In parameter2.SubResults
            returnResult.AddSubResult(Result)
        Next

        Return returnResult

    End Function

    ''' <summary>
    ''' Order matters: the first class whose TryParse accepts the parameter builds the result, so a
    ''' parameter that several classes could parse goes to the earliest one. Anything not recognised
    ''' becomes EmptyParameters, so the result is never Nothing.
    ''' </summary>
    Friend Function GetDefaultParameterFromWizardResults(ByVal parameter As WizardResult) As IDefaultParameter
        Dim resultParameter As IDefaultParameter

        If CaptureParameters.TryParse(parameter) Then
            resultParameter = New CaptureParameters(parameter)
        ElseIf ImmobilizationPhParameters.TryParse(parameter) Then
            resultParameter = New ImmobilizationPhParameters(parameter)
        ElseIf RegenerationParameters.TryParse(parameter) Then
            resultParameter = New RegenerationParameters(parameter)
        ElseIf SampleParameters.TryParse(parameter) Then
            resultParameter = New SampleParameters(parameter)
        ElseIf ImmobilizationResults.TryParse(parameter) Then
            resultParameter = New ImmobilizationResults(parameter)
        ElseIf OnlyRunParameters.TryParse(parameter) Then
            resultParameter = New OnlyRunParameters(parameter)
        Else
            resultParameter = New EmptyParameters(parameter)
        End If

        Return resultParameter

    End Function

    ''' <summary>
    ''' Builds a blank instance (empty strings, zeros, False) of the type whose ResultsParameterId
    ''' matches id, compared ignoring case under the current culture. A Nothing or unmatched id
    ''' gives EmptyParameters.
    ''' </summary>
    Friend Function GetDefaultParameterFromId(ByVal id As String) As IDefaultParameter
        Dim resultParameter As IDefaultParameter

        If CaptureParameters.ResultsParameterId.Equals(id, StringComparison.CurrentCultureIgnoreCase) Then
            resultParameter = New CaptureParameters(String.Empty, 0, 0, 0.0, String.Empty, 0, String.Empty)

        ElseIf ImmobilizationPhParameters.ResultsParameterId.Equals(id, StringComparison.CurrentCultureIgnoreCase) Then
            resultParameter = New ImmobilizationPhParameters(String.Empty, String.Empty, 0.0F, 0, String.Empty)

        ElseIf RegenerationParameters.ResultsParameterId.Equals(id, StringComparison.CurrentCultureIgnoreCase) Then
            resultParameter = New RegenerationParameters(String.Empty, 0, String.Empty, 0, 0, String.Empty, 0, 0, 0, False, String.Empty)

        ElseIf SampleParameters.ResultsParameterId.Equals(id, StringComparison.CurrentCultureIgnoreCase) Then
            resultParameter = New SampleParameters(String.Empty, String.Empty, 0, 0, 0.0, String.Empty, False, 0, String.Empty)

        ElseIf OnlyRunParameters.ResultsParameterId.Equals(id, StringComparison.CurrentCultureIgnoreCase) Then
            resultParameter = New OnlyRunParameters(String.Empty)

        Else
            resultParameter = New EmptyParameters(String.Empty)

        End If

        Return resultParameter

    End Function

    ''' <summary>
    ''' Maps a view data type to the text shown for it; a value without a case returns Nothing.
    ''' </summary>
    Friend Function TranslateObjectTypeToName(ByVal dataType As ViewDataTypes) As String
        Select Case dataType
            Case ViewDataTypes.EvaluationResults
                Return "Evaluation"
            Case ViewDataTypes.Results
                Return "Results"
            Case ViewDataTypes.Templates
                Return "Wizard Template"
            Case ViewDataTypes.Workflows
                Return "Assay Workflow"
            Case ViewDataTypes.All
                Return "All Results"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Inverse of TranslateObjectTypeToName, so "Wizard Template" gives ViewDataTypes.Templates. A
    ''' name without a case falls out of the Select, and the function returns the default
    ''' ViewDataTypes value.
    ''' </summary>
    Friend Function TranslateObjectNameToType(ByVal objectName As String) As ViewDataTypes
        Select Case objectName
            Case "Evaluation"
                Return ViewDataTypes.EvaluationResults
            Case "Results"
                Return ViewDataTypes.Results
            Case "Wizard Template"
                Return ViewDataTypes.Templates
            Case "Assay Workflow"
                Return ViewDataTypes.Workflows
            Case "All Results"
                Return ViewDataTypes.All
        End Select
    End Function

#End Region

End Module
