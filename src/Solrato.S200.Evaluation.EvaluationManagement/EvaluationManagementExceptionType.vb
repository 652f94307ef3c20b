''' <summary>
''' Define possible causes of exceptions in the EvaluationManagement module
''' </summary>
''' <remarks>
''' The interface, for file handling (Import and Open Evaluate or Create Methods) will handle this errors gracefully.
''' The interface methods, do not throw exceptions, just inform the user about the problem.
''' The CodeBehind Model, will throw the EvaluationManagementException, with the specific type.
''' </remarks>
Public Enum EvaluationManagementExceptionType
	''' <summary>A resource is missing</summary>
	ResourceNotFound

	''' <summary>Failed to create an evaluaton item</summary>
	FailedToCreateEvaluationItem

	''' <summary>The name of the evaluation item given by the user is illegal</summary>
	InvalidEvaluationItemName

	''' <summary>The name of the evaluation item already exists</summary>
	EvaluationItemNameAllreadyExists

	''' <summary>Failed to edit an evaluaton item</summary>
	FailedToEditEvaluationItem

	''' <summary>Failed to delete an evaluaton item</summary>
	FailedToDeleteEvaluationItem

	''' <summary>The User has aborted open or import ef file</summary>
	FileOpenAbortedByUser

	''' <summary>The file type is incompatible or invalid</summary>
	FileIsIncompatibleFormat

	''' <summary>The file version is incompatible or invalid</summary>
	FileIsIncompatibleVersion

	''' <summary>The BIAuser Has no right to access the File</summary>
	BiaUserHasInsufficientRights

	''' <summary>The Additional Package (such as costomized EMLib, EM, WA) is not exist </summary>
	MissingAdditionalPackage

	''' <summary>The names the X100 explorer tests after a refused rename (duplicate or empty name)</summary>
	DuplicateItemName = InvalidEvaluationItemName
	EmptyItemName = InvalidEvaluationItemName
End Enum
