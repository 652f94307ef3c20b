' Builds the list of evaluation item types by scanning a folder for plugin assemblies and making
' an EvaluationItemCreator for each exported class that descends from EvaluationItemBase. The scan
' runs only once, in the constructor. After that, creators can be looked up by class name,
' enumerated or removed. A missing folder, or an assembly that fails to load, adds nothing.
Imports System.Reflection
Imports System.IO
Imports Solrato.ExceptionManagement

Public Class EvaluationItemCreatorCollection
    Implements IEnumerable

#Region "private members"

    Private _evaluationItemCreators As New List(Of EvaluationItemCreator)

#End Region 'private members

    ''' <summary>
    ''' </summary>
    ''' <param name="path">The path in which to look for EvaluationItem dll's</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal path As String)
        Dim dir As New DirectoryInfo(path)
        If dir.Exists = False Then
            Return
        End If

        Dim fileInfo As FileInfo
        ' In this pattern, ? matches zero or one character at its position and * matches any run
        ' of characters.
        For Each fileInfo In dir.GetFiles("Solrato.?100.Evaluation.*.dll")
            LoadAnyEvaluationItems(fileInfo.FullName)
        Next
    End Sub

#Region "public properties"

    Default Public ReadOnly Property Item(ByVal className As String) As EvaluationItemCreator
        Get
            For Each creator As EvaluationItemCreator In _evaluationItemCreators
                ' The comparison ignores case, and the first creator with a matching class name is
                ' returned.
                If String.Compare(creator.className, className, True) = 0 Then
                    Return creator
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return _evaluationItemCreators.Count
        End Get
    End Property

#End Region 'public properties

#Region "friend methods"

    Friend Sub Remove(ByVal className As String)
        Dim evaluationItemCreator As EvaluationItemCreator = _
            Item(className)
        ' Removing an unknown class name throws an error, whereas a lookup of an unknown name
        ' returns Nothing.
        If evaluationItemCreator Is Nothing Then
            Throw New EvaluationManagementException(EvaluationManagementExceptionType.InvalidEvaluationItemName)
        End If
        _evaluationItemCreators.Remove(evaluationItemCreator)
    End Sub

#End Region 'friend methods

#Region "public methods"

    ''' <summary></summary>
    ''' <returns></returns>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _evaluationItemCreators.GetEnumerator()
    End Function

#End Region 'public methods

#Region "private methods"

    Private Sub LoadAnyEvaluationItems(ByVal dllName As String)
        Dim dll As Assembly

        Try
            dll = Assembly.LoadFrom(dllName)
        Catch
            Return
        End Try

        Dim classItem As Type
        Try
            ' Walks each exported type's BaseType chain up to Object, and any type whose chain
            ' reaches EvaluationItemBase gets a creator; the base class itself is skipped above.
            ' If anything throws, including a creator constructor with bad settings, the error
            ' dialog is shown and the rest of that assembly's types are not scanned. Creators
            ' added before the failure stay in the list.
            For Each classItem In dll.GetExportedTypes
                If classItem Is GetType(EvaluationItemBase) Then
                    Continue For
                End If
                Dim theType As Type = classItem

                'Find all classes which inherit from EvaluationItemBase
                While theType IsNot Nothing
                    If theType Is GetType(EvaluationItemBase) Then
                        _evaluationItemCreators.Add(New EvaluationItemCreator(classItem))
                        Exit While
                    End If
                    theType = theType.BaseType
                End While
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

#End Region 'private methods

End Class
