' Wraps a KeywordTable dialog. EditKeywordTable must run before ShowKeywordTable, because it
' creates the control that the show call uses. The control's help requests arrive through the
' WithEvents field and are turned into help topic names for the help system.
Option Strict On

Imports System.Windows.Forms

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Help
Imports Solrato.Data.EvaluationDataManagement.UI

''' <summary>
''' Handles the KeywordTable user control
''' </summary>
Public Class KeywordTableHandler

    Private WithEvents _keywordTable As KeywordTable

    Friend Sub EditKeywordTable(ByVal warningMessage As String, ByVal dataReader As DataReader, ByVal dataModifier As KeywordTableDataModifier, ByVal immobilizedLigandList As List(Of ImmobilizedLigand))
        _keywordTable = New KeywordTable(warningMessage, dataReader, dataModifier, False, immobilizedLigandList)
    End Sub

    Friend Function ShowKeywordTable(ByVal parent As Form) As DialogResult
        Return _keywordTable.ShowKeywordTableForm(parent)
    End Function

    ''' <summary>
    ''' Help errors are shown in a dialog owned by the requesting form, so they never propagate back
    ''' into the control.
    ''' </summary>
    Friend Shadows Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As KeywordTableHelpTopic, ByVal fromButton As Boolean) Handles _keywordTable.ShowKeywordTableHelpTopic
        Try
            HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, HelpTopicToString(topic))
        Catch e As Exception
            ExceptionManager.Instance.ShowDialog(owner, e)
        End Try
    End Sub

    Friend Shared Function HelpTopicToString(ByVal topic As KeywordTableHelpTopic) As String
        ' An enum member named Abc maps to the topic "DataManagement_Abc".
        Return "DataManagement_" + topic.ToString
    End Function

End Class
