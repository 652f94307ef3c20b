Imports System.Collections.Specialized
Imports Solrato.X100.Evaluation.EvaluationManagement

''' <summary>
''' Contains all printer dialog configuration
''' </summary>
Friend Class PrinterDialogConfiguration
	'flags for all items except evaluation items and template properties
	Public containsFileProperties As Boolean = False
	''' <summary>
	''' Both flags start False, so file properties and the keyword table stay out until a caller
	''' sets them.
	''' </summary>
	Public containsKeywordTable As Boolean = False

	''' <summary>
	''' Created here, so evaluationItems is never Nothing on a new instance; its item
	''' collections start as Nothing and its selection as None.
	''' </summary>
	Public evaluationItems As EvaluationItemsConfiguration = New EvaluationItemsConfiguration
End Class

''' <summary>
''' Contains the configuration for selecting or deselecting of evaluation items
''' </summary>
Friend Class EvaluationItemsConfiguration
	''' <summary>
	''' Selection of evaluation items (Selection -> Selected evaluation items)
	''' </summary>
	Friend selection As EvaluationItemSelection
	''' <summary>
	''' Allow to select the current active window
	''' </summary>
	Friend allowCurrentWindow As Boolean = True
	''' <summary>
	''' Contains the name of the current evaluation curves
	''' </summary>
	Friend currentWindowName As String = ""
	''' <summary>
	''' Contains the selection of evaluation items
	''' </summary>
	Friend evalItems As EvaluationItemCollection
	''' <summary>
	''' Contains the custom summary sequence
	''' </summary>
	Friend selectedEvalItemNames As StringCollection
End Class
