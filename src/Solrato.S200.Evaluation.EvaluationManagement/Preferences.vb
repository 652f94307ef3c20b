''' <summary>
''' This class are used to hold the current Preferences settings. 
''' </summary>
Public Class Preferences

	''' <summary>
	''' Give the default intial directory evaluationFilesDirectory when opening Open Evaluate or Open Creation file dialog
	''' </summary>
	''' <param name="evaluationFilesDirectory"></param>
	Public Sub New(ByVal evaluationFilesDirectory As String)
		_eEvaluationFilesDirectory = evaluationFilesDirectory
	End Sub

	''' <summary>
	''' The single-argument constructor leaves the force flag False.
	''' </summary>
	Public Sub New(ByVal resultFileDir As String, ByVal forceEvaluationToDirectory As Boolean)
		_eEvaluationFilesDirectory = resultFileDir
		_forceEvaluationToDirectory = forceEvaluationToDirectory
	End Sub

	''' <summary>
	''' The constructor assignment replaces this initializer.
	''' </summary>
	Private ReadOnly _eEvaluationFilesDirectory As String = Nothing
	Private ReadOnly _forceEvaluationToDirectory As Boolean

	Public ReadOnly Property EvaluationFilesDirectory() As String
		Get
			Return _eEvaluationFilesDirectory
		End Get
	End Property
	Public ReadOnly Property IsForceEvaluationFilesDirectory() As Boolean
		Get
			Return _forceEvaluationToDirectory
		End Get
	End Property

	''' <summary>Make A deep copy of the current object </summary>
	''' <returns> a new copy of current object </returns>
	''' <remarks></remarks>
	Public Function Clone() As Preferences
		' Both fields are read-only and strings are immutable, so the copy behaves
		' independently of the original.
		Return New Preferences(_eEvaluationFilesDirectory, _forceEvaluationToDirectory)
	End Function
End Class
