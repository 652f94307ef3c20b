''' <summary>
''' Constants used for the files storage and stream names.
''' </summary>
Friend Module FileHandlingConstants

	''' <summary>
	''' Names of the storage and its streams inside an evaluation file.
	''' </summary>
	Friend Const STORAGE_EVALUATION As String = "Evaluation"
	Friend Const STREAM_ENVIRONMENT As String = "Environment"
	Friend Const STREAM_NOTEBOOK As String = "Notebook"

End Module
