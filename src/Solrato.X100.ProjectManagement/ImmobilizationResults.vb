Imports System.Text

''' <summary>
''' Results of an immobilization run as the wizard reports them: a root "Wizard" node whose value
''' is the wizard name, holding one "ImmobilizationResults" node whose entries are the reported
''' values (and an optional "Comment").
''' </summary>
Public Class ImmobilizationResults
    Implements IDefaultParameter

    Private _wizardResult As WizardResult
    Private Const RESULTS As String = "ImmobilizationResults"
    Private Const RESULTS_COMMENT As String = "Comment"

    Public Sub New(ByVal wizardResults As WizardResult)
        _wizardResult = wizardResults
    End Sub

    Public Shared Function TryParse(ByVal wizardResult As WizardResult) As Boolean
        Return wizardResult.ContainsResult(RESULTS) AndAlso wizardResult.GetResult(RESULTS).Value = RESULTS
    End Function

    Public Function Merge(ByVal otherParameter As IDefaultParameter) As WizardResult Implements IDefaultParameter.Merge
        Return Common.MergeDefaultParameters(_wizardResult, otherParameter.WizardResult)
    End Function

    Public ReadOnly Property WizardResult() As WizardResult Implements IDefaultParameter.WizardResult
        Get
            Return _wizardResult
        End Get
    End Property

    Public ReadOnly Property WizardId() As String Implements IDefaultParameter.WizardId
        Get
            Return _wizardResult.Value
        End Get
    End Property

    ''' <summary>
    ''' One "name: value" line per reported entry, the comment left out.
    ''' </summary>
    Public ReadOnly Property FormattedResults() As String Implements IDefaultParameter.FormattedResults
        Get
            Dim sb As New StringBuilder
            Try
                For Each entry As WizardResult In _wizardResult.GetResult(RESULTS).SubResults
                    If entry.Name <> RESULTS_COMMENT Then
                        sb.Append(entry.Name)
                        sb.Append(": ")
                        sb.AppendLine(entry.Value)
                    End If
                Next
            Catch ex As Exception
                Return "Error while generating results"
            End Try
            Return sb.ToString
        End Get
    End Property

    ''' <summary>
    ''' Results come from a run, never from the user.
    ''' </summary>
    Public ReadOnly Property HaveEditedValues() As Boolean Implements IDefaultParameter.HaveEditedValues
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Comment() As String Implements IDefaultParameter.Comment
        Get
            Dim comment_ As WizardResult = _wizardResult.GetResult(RESULTS).GetResult(RESULTS_COMMENT)
            If comment_ Is Nothing Then Return ""
            Return comment_.Value
        End Get
    End Property

    Public Function IsEmpty() As Boolean Implements IDefaultParameter.IsEmpty
        Return _wizardResult Is Nothing
    End Function

End Class
