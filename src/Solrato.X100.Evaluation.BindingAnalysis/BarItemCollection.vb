''' <summary>
''' The bars grouped by the chosen GroupBy: each bar goes into the list of its group, whose key
''' holds only the field(s) grouped by. Groups keep their bars in the order they were added;
''' GetSortedKeyList gives the groups in display order (file and cycle by number, names
''' alphabetically, ignoring case as GroupByKeyItemComparer does).
''' </summary>
Public Class BarItemCollection
    Private _groupBy As GroupBy
    Private _barItems As New Dictionary(Of GroupByKeyItem, List(Of BarItem))(New GroupByKeyItemComparer())

    Friend Sub New(ByVal groupBy As GroupBy)
        _groupBy = groupBy
    End Sub

    ''' <summary>
    ''' An unknown key returns Nothing.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal key As GroupByKeyItem) As List(Of BarItem)
        Get
            If _barItems.ContainsKey(key) Then
                Return _barItems(key)
            End If
            Return Nothing
        End Get
    End Property

    Friend Function ContainsKey(ByVal key As GroupByKeyItem) As Boolean
        Return _barItems.ContainsKey(key)
    End Function

    Friend Sub Add(ByVal barItem As BarItem)
        Dim key As New GroupByKeyItem()
        Select Case _groupBy
            Case GroupBy.Cycle
                key.Cycle = barItem.Cycle
            Case GroupBy.File
                key.File = barItem.File
            Case GroupBy.FileAndCycle
                key.File = barItem.File
                key.Cycle = barItem.Cycle
            Case GroupBy.ReportPoint
                key.ReportPoint = barItem.ReportPoint
            Case GroupBy.SampleName
                key.SampleName = barItem.SampleName
            Case GroupBy.Curve
                key.Curve = barItem.Curve
        End Select
        If Not _barItems.ContainsKey(key) Then
            _barItems.Add(key, New List(Of BarItem))
        End If
        _barItems(key).Add(barItem)
    End Sub

    Friend Function GetSortedKeyList() As List(Of GroupByKeyItem)
        Dim keys As New List(Of GroupByKeyItem)(_barItems.Keys)
        keys.Sort(AddressOf CompareKeys)
        Return keys
    End Function

    Private Shared Function CompareKeys(ByVal x As GroupByKeyItem, ByVal y As GroupByKeyItem) As Integer
        Dim result As Integer = x.File.CompareTo(y.File)
        If result = 0 Then result = x.Cycle.CompareTo(y.Cycle)
        If result = 0 Then result = String.Compare(x.Curve, y.Curve, StringComparison.OrdinalIgnoreCase)
        If result = 0 Then result = String.Compare(x.ReportPoint, y.ReportPoint, StringComparison.OrdinalIgnoreCase)
        If result = 0 Then result = String.Compare(x.SampleName, y.SampleName, StringComparison.OrdinalIgnoreCase)
        Return result
    End Function
End Class
