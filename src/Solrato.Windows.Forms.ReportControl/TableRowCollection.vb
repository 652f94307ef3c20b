' Collects a report section's table rows, each a TableRowItem with its own valueless copy of the
' column variables. The column definitions are copied once at construction. AddTableRow builds
' each new row from that copy and appends it, and enumeration returns rows in the order they were
' added.
Imports System

Public Class TableRowCollection
  Implements System.Collections.IEnumerable

#Region " Private Fields "

  Private _variables As New System.Collections.ArrayList()
  Private _columnVariableDefinition As VariableCollection

#End Region

#Region " Constructors and destructor "

  Friend Sub New(ByVal columnVariables As VariableCollection)
    _columnVariableDefinition = CType(columnVariables.Clone(), VariableCollection)
  End Sub

#End Region

#Region " Public properties "

  Public ReadOnly Property Count() As Integer
    Get
      Return _variables.Count
    End Get
  End Property

#End Region


#Region " Public AddTableRow method "

  Public Function AddTableRow() As TableRowItem
    ' The row clones the definition again, so values set on one row never reach another row or the
    ' definition.
    Dim newTableRowItem As New TableRowItem(_columnVariableDefinition)
    _variables.Add(newTableRowItem)
    Return newTableRowItem
  End Function

#End Region

#Region " Public GetEnumerator() method "

  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    Return _variables.GetEnumerator()
  End Function

#End Region

End Class
