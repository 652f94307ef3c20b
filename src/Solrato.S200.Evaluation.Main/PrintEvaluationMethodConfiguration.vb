Imports Solrato.S200.Evaluation.EvaluationManagement

'
' Used to pass configuration information to the print dialog.
' Contains both input and output data.
'
Friend Class PrinterDialogConfiguration
    ''' <summary>
    ''' The caller sets these before showing the dialog and reads them back afterwards. All flags
    ''' start False.
    ''' </summary>
    Public containsFileProperties As Boolean = False
    Public containsAuditTrail As Boolean = False
    Public containsKeywordTable As Boolean = False
    Public evaluationItems As EvaluationItemsConfiguration = New EvaluationItemsConfiguration
End Class

''' <summary>
''' Describes the item scope for printing. allowCurrentWindow defaults to True.
''' </summary>
Friend Class EvaluationItemsConfiguration
    Friend selection As EvaluationItemSelection
    Friend allowCurrentWindow As Boolean = True
    Friend currentWindowName As String = ""  ' If no name is set "" is used for the current window

    Friend evalItems As EvaluationItemCollection
    Friend selectedEvalItemNames As System.Collections.Specialized.StringCollection
End Class
