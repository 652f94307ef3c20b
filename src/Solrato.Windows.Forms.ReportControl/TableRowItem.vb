' Holds one table row as a private copy of the column variables. Values are filled through
' SetColumnVariable and read back by enumerating or through Variables.
Imports System
Imports System.Drawing.Imaging

Public Class TableRowItem
  Implements System.Collections.IEnumerable

#Region " Private Fields "

  Private _variables As VariableCollection

#End Region

#Region " Constructors and destructor "

  Friend Sub New(ByVal variables As VariableCollection)
    _variables = CType(variables.Clone(), VariableCollection)
  End Sub

#End Region

#Region " Public SetVariable method "

  ''' <summary>
  ''' Delegates to VariableCollection.SetVariable, which throws PrepareReportException for an
  ''' unknown column name or a field type it does not accept for text.
  ''' </summary>
  Public Sub SetColumnVariable(ByVal variableName As String, ByVal value As String)
    _variables.SetVariable(variableName, value)
  End Sub

  ''' <summary>
  ''' Accepts only columns of the metafile field type; Nothing raises VariableValueCannotBeNothing.
  ''' </summary>
  Public Sub SetColumnVariable(ByVal variableName As String, ByVal metaFile As Metafile)
    _variables.SetVariable(variableName, metaFile)
  End Sub

#End Region


#Region " Public GetEnumerator() method "

  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    Return _variables.GetEnumerator()
  End Function

#End Region

#Region " Public Variables property "

  Public ReadOnly Property Variables() As VariableCollection
    Get
      Return _variables
    End Get
  End Property

#End Region

End Class
