' Keeps worksheets keyed by name, in the order they were added, on top of
' NameObjectCollectionBase, whose default key comparison ignores case. ExcelWorkBook fills it
' through the friend Add as each sheet is created. Lookups by key or index throw
' InvalidArgumentException rather than returning Nothing when nothing matches.
Imports Solrato.Exceptions
Imports System.Text

Namespace ExportToExcel

Public Class ExcelWorkSheetCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

#Region "Construction"

    Friend Sub New()
    End Sub
#End Region


#Region "Properties"
    ''' <summary>
    ''' Returns a new array of the stored worksheets in insertion order. Changing it does not alter
    ''' the collection.
    ''' </summary>
    Friend ReadOnly Property Values() As Object()
        Get
            Return Me.BaseGetAllValues()
        End Get
    End Property
    Friend ReadOnly Property Keys() As String()
        Get
            Return Me.BaseGetAllKeys()
        End Get
    End Property
#End Region


#Region "Functions"

    Public Function ContainsKey(ByVal key As String) As Boolean
        ' Presence is judged by a non-Nothing stored value. A Nothing key fails on ToString before
        ' the lookup.
        Return (Me.BaseGet(key.ToString()) IsNot Nothing)
    End Function

    Public Function Item(ByVal key As String) As Object
        If ContainsKey(key) = True Then
            Return BaseGet(key.ToString)
        Else
            'Key not found
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.KeyNotFound)
        End If
    End Function

    ''' <summary>
    ''' Valid indexes run from 0 to Count - 1. With two sheets, index 2 throws.
    ''' </summary>
    Public Function Item(ByVal index As Integer) As Object
        If index < Count AndAlso index >= 0 Then
            Return BaseGet(index)
        Else
            'Index out of range
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.ArrayIndexOutOfRange)
        End If
    End Function

    ''' <summary>
    ''' A repeated name throws DuplicateKey instead of replacing the existing sheet, and with the
    ''' default comparer "Data" and "data" count as the same name.
    ''' </summary>
    Friend Sub Add(ByVal key As String, ByVal item As ExcelWorkSheet)
        If ContainsKey(key) = False Then
            BaseAdd(key, item)
        Else
            'Item with key is already in the collection
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.DuplicateKey)
        End If
    End Sub

    Friend Sub Remove(ByVal key As String)
        If ContainsKey(key) = True Then
            BaseRemove(key)
        Else
            'Key not found
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.KeyNotFound)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same 0 to Count - 1 range check as Item(index).
    ''' </summary>
    Friend Sub Remove(ByVal index As Integer)
        If index < Count AndAlso index >= 0 Then
            BaseRemoveAt(index)
        Else
            'Index out of range
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.ArrayIndexOutOfRange)
        End If
    End Sub



    ''' <summary>
    ''' Each loop appends every entry but the last with a trailing comma, then writes the last entry
    ''' without one. With three keys a, b, c the loop exits with i = 2, giving "keys[a,b,c]".
    ''' </summary>
    Public Overrides Function ToString () As String
       Dim text As New StringBuilder

       text.Append("keys["  )
       If Me.Count > 0 Then
          Dim i As Integer
            For i = 0 To Me.Count - 2
                text.Append(MyBase.Keys.Item(i).ToString)
                text.Append(",")
            Next
            text.Append(MyBase.Keys.Item(i).ToString)
        End If
        text.Append("]" + vbNewLine)

        text.Append("values["  )
        If Me.Count > 0 Then
           Dim i As Integer
            For i = 0 To Me.Count - 2
                text.Append(Me.BaseGet(i).ToString)
                text.Append(",")
            Next
            text.Append(Me.BaseGet(i).ToString)
        End If
        text.Append("]"  )

            Return text.ToString()
    End Function
    ''' <summary>
    ''' Enumerates a copied array of values, so For Each yields worksheets rather than names, and
    ''' changing the collection during a loop does not disturb it.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator

        Return Me.BaseGetAllValues.GetEnumerator

    End Function
#End Region


End Class

End Namespace
