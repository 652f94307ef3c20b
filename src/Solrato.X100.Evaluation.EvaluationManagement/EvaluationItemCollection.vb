''' <summary>
''' Keeps the evaluation items in one list that callers can enumerate, look up or remove by Name,
''' and reorder for display or for updating. Both sort methods reorder that same list in place, so
''' enumeration follows the last sort, or insertion order if there was none. Lookups scan the list
''' in order and act on the first item whose Name matches, so an item that shares its name with an
''' earlier one cannot be reached by name.
''' </summary>
Public Class EvaluationItemCollection
    Implements IEnumerable

#Region "nested classes"

#Region "class DisplayOrderComparer"

    ''' <summary>
    ''' Sorts by DisplayGroupIndex, then by DisplayIndex, then by Name. For example, an item in
    ''' group 1 with index 5 comes before an item in group 2 with index 0, and items that tie on
    ''' both indexes are ordered by comparing their names.
    ''' </summary>
    Private Class DisplayOrderComparer
        Implements IComparer(Of EvaluationItemBase)

        Public Function [Compare](ByVal x As EvaluationItemBase, ByVal y As EvaluationItemBase) As Int32 Implements IComparer(Of EvaluationItemBase).Compare
            If x.DisplayGroupIndex <> y.DisplayGroupIndex Then
                Return x.DisplayGroupIndex.CompareTo(y.DisplayGroupIndex)
            ElseIf x.DisplayIndex <> y.DisplayIndex Then
                Return x.DisplayIndex.CompareTo(y.DisplayIndex)
            Else
                Return x.Name.CompareTo(y.Name)
            End If
        End Function
    End Class


#End Region 'DisplayOrderComparer class

#Region "class UpdateOrderComparer"

    Private Class UpdateOrderComparer
        Implements IComparer(Of EvaluationItemBase)

        Public Function [Compare](ByVal x As EvaluationItemBase, ByVal y As EvaluationItemBase) As Int32 Implements IComparer(Of EvaluationItemBase).Compare
            ' Only UpdateOrder is compared, and List.Sort is not stable, so items with equal
            ' UpdateOrder can end up in any relative order.
            Return x.UpdateOrder.CompareTo(y.UpdateOrder)
        End Function
    End Class


#End Region 'UpdateOrderComparer class

#End Region 'nested classes

#Region "private members"

    Private _evaluationItems As New List(Of EvaluationItemBase)

#End Region 'private members

#Region "constructors"
    ''' <summary>
    ''' Protects against accidental initialization
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
    End Sub

#End Region 'constructors

#Region "friend methods"

    Friend Sub Clear()
        _evaluationItems.Clear()
    End Sub

    Friend Sub Add(ByVal evaluationItem As EvaluationItemBase)
        _evaluationItems.Add(evaluationItem)
    End Sub

    ''' <summary>
    ''' Sort the list based on display settings
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SortByDisplayOrder()
        _evaluationItems.Sort(New DisplayOrderComparer())
    End Sub

    ''' <summary>
    ''' Sort the list based on the priority to update order
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SortByUpdateOrder()
        _evaluationItems.Sort(New UpdateOrderComparer())
    End Sub

#End Region 'friend methods

#Region "public properties"

    Default Public ReadOnly Property Item(ByVal evaluationItemName As String) As EvaluationItemBase
        Get
            For Each evalItem As EvaluationItemBase In _evaluationItems
                If evalItem.Name = evaluationItemName Then
                    Return evalItem
                End If
            Next

            Return Nothing
        End Get
    End Property

    Public Sub Remove(ByVal key As String)

        For Each value As EvaluationItemBase In _evaluationItems
            If value.Name = key Then
                ' The Exit For right after the removal is needed because continuing to enumerate a
                ' List after changing it throws InvalidOperationException. Only the first item
                ' with that name is removed, and a name that isn't found changes nothing.
                _evaluationItems.Remove(value)
                Exit For
            End If
        Next

    End Sub
    Public ReadOnly Property Count() As Int32
        Get
            Return _evaluationItems.Count
        End Get
    End Property

#End Region 'public properties

#Region "public/private methods"

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _evaluationItems.GetEnumerator()
    End Function

    Friend Function FirstItem() As EvaluationItemBase
        ' Throws ArgumentOutOfRangeException when the collection is empty; which item comes first
        ' depends on the last sort.
        Return _evaluationItems(0)
    End Function

#End Region 'public/private methods

End Class
