' Scans a folder for assembly files matching a name pattern, loads each one and keeps a creator
' for every exported concrete type that derives, directly or further down, from
' EvaluationItemBase. Lookup by class name is a case-insensitive linear scan of that list, and
' Remove relies on it, throwing when nothing matches. Enumeration yields creators in the order
' they were added.
Imports System.IO
Imports System.Reflection
Imports Solrato.ExceptionManagement

Public Class EvaluationItemCreatorCollection
	Implements IEnumerable

	'------------------------------------------- Constructor
	Friend Sub New(ByVal path As String)
		Dim directoryCore As New DirectoryInfo(path)
		' A missing directory leaves the collection empty instead of throwing.
		If directoryCore.Exists Then
			' Each "?" matches exactly one character and "*" matches any run of characters, so
			' only files following this naming scheme are loaded.
			Dim dllList As FileInfo() = directoryCore.GetFiles("Solrato.?200.Evaluation.*.dll")
			For Each dllFile As FileInfo In dllList
				LoadAnyEvaluationItems(dllFile.FullName)
			Next
		End If
	End Sub

	'------------------------------------------- Loading helper method
	Private Sub LoadAnyEvaluationItems(ByVal dllName As String)
		Dim _Assembly As Assembly
		Try
			_Assembly = System.Reflection.Assembly.LoadFrom(dllName)
		Catch
			' An assembly that cannot be loaded is skipped without notice, and the next file is
			' tried.
			Return
		End Try
		Try
			Dim actualType As Type
			For Each thisType As Type In _Assembly.GetExportedTypes()
				actualType = thisType
				' The base class itself is excluded, since the walk below would otherwise match it
				' on its first step.
				If actualType Is GetType(EvaluationItemBase) Then
					Continue For
				End If
				' Walks up the base-type chain until EvaluationItemBase is found or the chain ends
				' with Nothing after Object. Abstract descendants are recognised here but not
				' added.
				While Not actualType Is Nothing
					If actualType Is GetType(EvaluationItemBase) Then
						If Not thisType.IsAbstract Then
							_evaluationItemCreators.Add(New EvaluationItemCreator(thisType))
						End If
						Exit While
					End If
					actualType = actualType.BaseType
				End While
			Next
		Catch ex As Exception
			' An error on any type stops the rest of this assembly's types, but creators already
			' added from it are kept.
			ExceptionManager.Instance.ShowDialog(Nothing, ex)
		End Try
	End Sub

	'------------------------------------------- Array
	Default Public ReadOnly Property Item(ByVal className As String) As EvaluationItemCreator
		Get
			For Each creator As EvaluationItemCreator In _evaluationItemCreators
				' The first match in load order wins, so when two assemblies export the same class
				' name, the later one can never be returned.
				If String.Compare(creator.className, className, True) = 0 Then ' case insensitive compare
					Return creator
				End If
			Next
			Return Nothing
		End Get
	End Property

	'------------------------------------------- Count
	Public ReadOnly Property Count() As Integer
		Get
			Return _evaluationItemCreators.Count
		End Get
	End Property

	'------------------------------------------- Remove
	Friend Sub Remove(ByVal className As String)
		Dim creator As EvaluationItemCreator = Item(className)
		If creator Is Nothing Then
			Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
		Else
			_evaluationItemCreators.Remove(creator)
		End If
	End Sub

	'------------------------------------------- IEnumerable
#Region "IEnumerable Members"

	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return _evaluationItemCreators.GetEnumerator
	End Function

#End Region

	Private _evaluationItemCreators As New List(Of EvaluationItemCreator)

End Class
