Option Strict On
Option Explicit On 

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.EvaluationDataManagement.UI
Imports Solrato.X100.Evaluation.Shared

'******************************************************************************
' Description:  Handles displaying and editing the keyword table
'
' Model:        Not Applicable
' 
' Operations:   Friend          EditKeywordTable(parentIcon As Icon, warningMessage As String, dataReader As DataReader, dataModifier As KeywordTableDataModifier)
'                               ShowKeywordTable(parent As Form) As DialogResult

' Used internally:
'               Private         _keywordTable_ShowKeywordTableHelpTopic(owner As Form, helpTopic As KeywordTableHelpTopic, fromButton As Boolean) Handles _keywordTable.ShowKeywordTableHelpTopic
'
' Interface:    Not Applicable
'
' Resources:    Not Applicable
'
' Media:        Not Applicable
'******************************************************************************
Public Class KeywordTableHandler

    '************************************************************************
    ' Description:  Manages the KeywordTable object used in Evaluation
    '               Note: this code is used for the Edit/Keyword Table menu
    '                     selection
    '
    ' Return:       Nothing
    '************************************************************************
    Private WithEvents _keywordTable As KeywordTable
    ''' <summary>
    ''' Each call replaces the current table. Assigning the WithEvents field moves the
    ''' help-topic handler to the new instance, and the old table no longer raises it.
    ''' </summary>
    Friend Sub EditKeywordTable(ByVal parentIcon As System.Drawing.Icon, ByVal warningMessage As String, ByVal dataReader As DataReader, ByVal dataModifier As KeywordTableDataModifier)
        _keywordTable = New KeywordTable(parentIcon, warningMessage, dataReader, dataModifier, False)
    End Sub

    '************************************************************************
    ' Description:  Shows the keyword table form
    '               
    ' Parameters:   parent		Parent Form
    '
    ' Return:       Dialog result of the keyword table form
    '************************************************************************
    Friend Function ShowKeywordTable(ByVal parent As System.Windows.Forms.Form) As DialogResult
        ' EditKeywordTable must have been called first, otherwise _keywordTable is Nothing and
        ' this call throws.
        Return _keywordTable.ShowKeywordTableForm(parent)
    End Function

    '************************************************************************
    ' Description:  Handles the show help topic event from the KeywordTable
    '
    ' Parameters:	owner		Owner Form 
    '               helpTopic	Help Topic
    '               fromButton	True if help button, False if from menu
    '
    ' Return:       Nothing
    '
    ' Exceptions:   None
    '
    ' Remarks:      None
    '************************************************************************
    Private Sub _keywordTable_ShowKeywordTableHelpTopic(ByVal owner As Form, ByVal helpTopic As KeywordTableHelpTopic, ByVal fromButton As Boolean) Handles _keywordTable.ShowKeywordTableHelpTopic
        ' Each topic passes the same key for both help arguments. Delete maps to the
        ' RemoveKeyword key. Topics not listed here are ignored and no help is shown.
        Select Case helpTopic
            Case KeywordTableHelpTopic.KeywordTable
                EvaluationItemBase.ShowHelpNavigator(owner, "DataManagement_KeywordTable", "DataManagement_KeywordTable", fromButton)
            Case KeywordTableHelpTopic.AddKeyword
                EvaluationItemBase.ShowHelpNavigator(owner, "DataManagement_AddKeyword", "DataManagement_AddKeyword", fromButton)
            Case KeywordTableHelpTopic.RemoveKeyword
                EvaluationItemBase.ShowHelpNavigator(owner, "DataManagement_RemoveKeyword", "DataManagement_RemoveKeyword", fromButton)
            Case KeywordTableHelpTopic.RenameKeyword
                EvaluationItemBase.ShowHelpNavigator(owner, "DataManagement_RenameKeyword", "DataManagement_RenameKeyword", fromButton)
        End Select
    End Sub

End Class
