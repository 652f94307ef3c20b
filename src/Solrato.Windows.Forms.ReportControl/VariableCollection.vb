' Holds report variables by name in a Hashtable whose hashing and comparison ignore case, so
' "Total" and "TOTAL" are the same variable. The Friend Add methods build the definitions. Public
' SetVariable fills in values after checking that the name exists and that the stored field type
' suits a string or a metafile. Clone copies only names and types, giving sections and table rows
' fresh VariableItem objects whose values stay apart from the shared definitions.
Imports combit.ListLabel14
Imports System
Imports System.Collections

Public Class VariableCollection
  Implements System.Collections.IEnumerable, System.ICloneable

#Region " Private members "

  Private _variables As Hashtable

#End Region

#Region " Public Constructor "
  Public Sub New()
    _variables = New Hashtable(CaseInsensitiveHashCodeProvider.Default, CaseInsensitiveComparer.Default)
  End Sub ' New
#End Region

#Region " Public SetVariable() methods "

  Public Sub SetVariable(ByVal variableName As String, ByVal value As String)
    Dim variable As VariableItem
    ' The Hashtable indexer returns Nothing for a missing key instead of throwing, which the next
    ' check relies on.
    variable = CType(_variables(variableName), VariableItem)

    If variable Is Nothing Then
      Throw New PrepareReportException(PrepareReportExceptionType.VariableNameNotFound, variableName)
    End If

    ' Only these three field type values accept text; any other type, including the metafile type,
    ' raises InvalidVariableContentType with the type's name.
    If variable.ContentType <> CType(&H10000000, LlFieldType) And
      variable.ContentType <> CType(&H1000000, LlFieldType) And
      variable.ContentType <> CType(&H800000, LlFieldType) Then
      Throw New PrepareReportException(PrepareReportExceptionType.InvalidVariableContentType, variableName, variable.ContentType.ToString())
    End If

    variable.SetValue(value)
  End Sub

  Public Sub SetVariable(ByVal variableName As String, ByVal metaFile As System.Drawing.Imaging.Metafile)
    Dim variable As VariableItem
    variable = CType(_variables(variableName), VariableItem)

    If variable Is Nothing Then
      Throw New PrepareReportException(PrepareReportExceptionType.VariableNameNotFound, variableName)
    End If

    ' A metafile is accepted only by this single field type, the same value VariableItem's
    ' metafile constructor assigns.
    If variable.ContentType <> CType(&H20000001, LlFieldType) Then
      Throw New PrepareReportException(PrepareReportExceptionType.InvalidVariableContentType, variableName, variable.ContentType.ToString())
    End If

    variable.SetMetaFile(metaFile)
  End Sub

#End Region

#Region " Friend Add() method "
  Friend Function Add(ByVal name As String, ByVal type As LlFieldType) As VariableItem
    Dim variable As VariableItem
    variable = New VariableItem(name, type)
    ' Hashtable.Add throws ArgumentException when the name is already present, compared without
    ' case.
    _variables.Add(name, variable)
    Return variable
  End Function

  Friend Sub Add(ByVal variable As VariableItem)
    _variables.Add(variable.Name, variable)
  End Sub


#End Region

#Region " Public Contains() method "

  Public Function Contains(ByVal variableName As String) As Boolean
    Return _variables.Contains(variableName)
  End Function

#End Region

#Region " Get Item by name and Get count property (Indexers) "

  Default Public ReadOnly Property Item(ByVal variableName As String) As VariableItem
    Get
      ' Unlike SetVariable, a missing name here raises a plain ArgumentException, not a
      ' PrepareReportException.
      If _variables.Contains(variableName) = False Then
        Throw New ArgumentException()
      End If

      Return CType(_variables(variableName), VariableItem)
    End Get
  End Property

  Public ReadOnly Property Count() As Integer
    Get
      Return _variables.Count()
    End Get
  End Property

#End Region


#Region " Friend Remove() methods "

  Friend Sub Remove(ByVal variableName As String)
    ' Removing an absent name does nothing, because Hashtable.Remove ignores missing keys.
    _variables.Remove(variableName)
  End Sub

#End Region


#Region " Public GetEnumerator() method "

  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    ' Yields VariableItem values in Hashtable order, not insertion order.
    Return _variables.Values.GetEnumerator()
  End Function

#End Region


#Region " Friend Clone method "
  Friend Function Clone() As Object
    Dim clonedCollection As VariableCollection
    clonedCollection = New VariableCollection()
    Dim variable As VariableItem
    Dim i As Object
    For Each i In _variables.Values
      variable = CType(i, VariableItem)
      ' New items carry only the name and type, so a clone starts with empty text and no metafile,
      ' whatever values the source held.
      clonedCollection._variables.Add(variable.Name, New VariableItem(variable.Name, variable.ContentType))
    Next
    Return clonedCollection
  End Function
#End Region

#Region " ICloneable interface implementation"
  ''' <summary>
  ''' ICloneable.Clone is routed to the Friend Clone, so outside callers get the same name-and-type
  ''' copy.
  ''' </summary>
  Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
    Return Me.Clone()
  End Function
#End Region

End Class ' End Class VariableCollection
