' A ListView that sorts and groups its rows by an enum key, reading each value from the
' IGroupableListViewItem held in the row's Tag. Clicking a column whose Tag is an enum sorts by
' that key and groups by it, with the column text as the group header prefix; clicking any other
' column only clears the groups. Sorting runs through a GroupableListViewItemComparer set as
' ListViewItemSorter, and grouping rebuilds every group from the rows each time. While the control
' is hidden, both steps are skipped and then replayed on VisibleChanged, and errors are shown in a
' dialog instead of being thrown.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Solrato.ExceptionManagement
Partial Public Class DeluxListView
    Inherits ListView
    Private _sortListAccordingToKey As [Enum] = Nothing
    ''' <summary>
    ''' When Nothing, GroupList clears all groups and does no grouping.
    ''' </summary>
    Private _groupListAccordingToKey As [Enum] = Nothing
    ''' <summary>
    ''' Placed before ": " in every group header; a column titled Date gives headers such as "Date:
    ''' Yesterday".
    ''' </summary>
    Private _groupListWithHeaderPrefix As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property SortedByKey() As [Enum]
        Get
            Return _sortListAccordingToKey
        End Get
    End Property

    Public ReadOnly Property GroupedByKey() As [Enum]
        Get
            Return _groupListAccordingToKey
        End Get
    End Property

    ''' <summary>
    ''' An explicit sortOrder wins. Otherwise, with changeSortOrder set and the current comparer
    ''' already on the same key, the direction flips. The very first sort is ascending, and a new
    ''' key keeps the previous direction. Clicking the same column twice therefore goes Ascending,
    ''' then Descending.
    ''' </summary>
    Public Sub SortListAccordingTo(ByVal accordingToKey As [Enum], ByVal changeSortOrder As Boolean, Optional ByVal sortOrder As SortOrder = SortOrder.None)
        _sortListAccordingToKey = accordingToKey

        If sortOrder <> sortOrder.None Then
            ListViewItemSorter = New GroupableListViewItemComparer(_sortListAccordingToKey, sortOrder)
        ElseIf changeSortOrder AndAlso ListViewItemSorter IsNot Nothing AndAlso CType(ListViewItemSorter, GroupableListViewItemComparer).Key.CompareTo(_sortListAccordingToKey) = 0 Then
            Dim oldSortOder As SortOrder = CType(ListViewItemSorter, GroupableListViewItemComparer).SortOrder
            If oldSortOder = SortOrder.Ascending Then
                ListViewItemSorter = New GroupableListViewItemComparer(_sortListAccordingToKey, SortOrder.Descending)
            Else
                ListViewItemSorter = New GroupableListViewItemComparer(_sortListAccordingToKey, SortOrder.Ascending)
            End If
        ElseIf ListViewItemSorter Is Nothing Then
            ListViewItemSorter = New GroupableListViewItemComparer(_sortListAccordingToKey, SortOrder.Ascending)
        Else
            ListViewItemSorter = New GroupableListViewItemComparer(_sortListAccordingToKey, CType(ListViewItemSorter, GroupableListViewItemComparer).SortOrder)
        End If

        SortList()
    End Sub

    Public Sub SortList()
        If ListViewItemSorter Is Nothing Then
            Return
        End If
        ' A hidden list is left unsorted; DeluxListView_VisibleChanged calls this again once the
        ' control is shown.
        If Not Me.Visible Then
            Return
        End If
        Try
            ' Finally makes EndUpdate run even when the comparer throws, for example when a row's
            ' Tag is not an IGroupableListViewItem, so painting is never left suspended.
            BeginUpdate()
            Sort()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        Finally
            EndUpdate()
        End Try
    End Sub

    Public Sub GroupListAccordingTo(ByVal accordingToKey As [Enum], ByVal groupHeader As String)
        _groupListAccordingToKey = accordingToKey
        _groupListWithHeaderPrefix = groupHeader
        GroupList()
    End Sub

    Public Sub GroupList()
        ' Keys match case-insensitively under the current culture, so "abc" and "ABC" share one
        ' group, whose header uses the spelling seen first.
        Dim groupDictionary As New Dictionary(Of String, ListViewGroup)(StringComparer.CurrentCultureIgnoreCase)
        Dim groupableItem As IGroupableListViewItem
        Dim currentValue As String = ""

        If _groupListAccordingToKey Is Nothing Then
            Groups.Clear()
            Return
        End If
        If Not Me.Visible Then
            Return
        End If
        Try
            BeginUpdate()
            Groups.Clear()
            For Each item As ListViewItem In Items
                ' Every row's Tag must implement IGroupableListViewItem; a failed cast stops the
                ' loop and shows the dialog, leaving earlier rows already assigned.
                groupableItem = CType(item.Tag, IGroupableListViewItem)
                Select Case groupableItem.GetTypeOfValue(_groupListAccordingToKey)
                    Case GroupableListViewItemDataType.TypeString
                        currentValue = groupableItem.GetStringValue(_groupListAccordingToKey)
                    Case GroupableListViewItemDataType.TypeDate
                        currentValue = GetDateGroupKey(groupableItem.GetDateValue(_groupListAccordingToKey))
                End Select
                ' A row that is not groupable gets no group and appears in the ListView's default
                ' group.
                If groupableItem.IsGroupable(_groupListAccordingToKey) Then
                    If groupDictionary.ContainsKey(currentValue) = False Then
                        ' Groups are added in the order their first row appears in Items, so the
                        ' current sort decides the group order.
                        Dim group As New ListViewGroup(_groupListWithHeaderPrefix & ": " & currentValue)
                        groupDictionary.Add(currentValue, group)
                        Groups.Add(group)
                    End If
                    item.Group = groupDictionary(currentValue)
                Else
                    item.Group = Nothing
                End If
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        Finally
            EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Buckets a date relative to today, with weeks starting on Monday; dowTodayOffset is the
    ''' number of days since this week's Monday.
    ''' </summary>
    Private Function GetDateGroupKey(ByVal theDate As Date) As String
        Dim dowTodayOffset As Integer
        Select Case Today.DayOfWeek
            Case DayOfWeek.Monday
                dowTodayOffset = 0
            Case DayOfWeek.Tuesday
                dowTodayOffset = 1
            Case DayOfWeek.Wednesday
                dowTodayOffset = 2
            Case DayOfWeek.Thursday
                dowTodayOffset = 3
            Case DayOfWeek.Friday
                dowTodayOffset = 4
            Case DayOfWeek.Saturday
                dowTodayOffset = 5
            Case DayOfWeek.Sunday
                dowTodayOffset = 6
        End Select

        ' Example: on a Friday the offset is 4. Days 3–4 back are Earlier This Week, 5–11 (last
        ' Monday to Sunday) are Last Week, 12–18 are Two Weeks Ago and 19–25 are Three Weeks Ago.
        Dim dowInterval As Integer = dowTodayOffset + 7
        Dim dowInterval2 As Integer = dowTodayOffset + 14
        Dim dowInterval3 As Integer = dowTodayOffset + 21

        ' Future dates give a negative difference and fall under "Today".
        Dim dayDiff As Integer = (Today.Date - theDate.Date).Days
        If dayDiff <= 0 Then
            Return "Today"
        ElseIf dayDiff = 1 Then
            Return "Yesterday"
        ElseIf dayDiff = 2 Then
            Return "Two Days Ago"
        ElseIf dayDiff <= dowTodayOffset Then
            Return "Earlier This Week"
        ElseIf dayDiff <= dowInterval Then
            Return "Last Week"
        ElseIf dayDiff <= dowInterval2 Then
            Return "Two Weeks Ago"
        ElseIf dayDiff <= dowInterval3 Then
            Return "Three Weeks Ago"
        ElseIf theDate.Month = Now.Month AndAlso theDate.Year = Now.Year Then
            Return "Earlier This Month"
        Else
            ' Older dates are grouped by month name and year, formatted in the current culture.
            Return theDate.ToString("MMMM yyyy")
        End If
    End Function

    Private Sub DeluxListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles Me.ColumnClick
        Try
            ' A column whose Tag is not an enum leaves the sort and the stored group key
            ' unchanged, so a later VisibleChanged will group again by the old key.
            If (Me.Columns(e.Column).Tag Is Nothing) OrElse (TypeOf (Me.Columns(e.Column).Tag) Is [Enum]) = False Then
                Groups.Clear()
            Else
                SortListAccordingTo(CType(Me.Columns(e.Column).Tag, [Enum]), True)
                GroupListAccordingTo(CType(Me.Columns(e.Column).Tag, [Enum]), Me.Columns(e.Column).Text)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies any sorting and grouping that was skipped while the control was hidden.
    ''' </summary>
    Private Sub DeluxListView_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            If (Me.Visible) Then
                SortList()
                GroupList()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
End Class

' /// class GroupableListViewItemComparer /////////////////////////////////////////////////////////////////////////
Friend Class GroupableListViewItemComparer
    Implements System.Collections.IComparer

    Public Sub New(ByVal keyToCompare As [Enum], ByVal sorting As SortOrder)
        _compareKey = keyToCompare
        _sorting = sorting
    End Sub

    Private _compareKey As [Enum]
    Private _sorting As SortOrder

    Public ReadOnly Property Key() As [Enum]
        Get
            Return _compareKey
        End Get
    End Property

    Public ReadOnly Property SortOrder() As SortOrder
        Get
            Return _sorting
        End Get
    End Property

    ''' <summary>
    ''' The value type is taken from x only, so both rows must report the same type for the key. Any
    ''' other type leaves the result at 0, meaning the rows are treated as equal.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim itemX As IGroupableListViewItem = CType(CType(x, ListViewItem).Tag, IGroupableListViewItem)
        Dim itemY As IGroupableListViewItem = CType(CType(y, ListViewItem).Tag, IGroupableListViewItem)

        Dim result As Integer
        Select Case itemX.GetTypeOfValue(_compareKey)
            Case GroupableListViewItemDataType.TypeString
                ' String.CompareTo is culture-sensitive, and a Nothing value from x throws.
                result = itemX.GetStringValue(_compareKey).CompareTo(itemY.GetStringValue(_compareKey))
            Case GroupableListViewItemDataType.TypeDate
                result = itemX.GetDateValue(_compareKey).CompareTo(itemY.GetDateValue(_compareKey))
        End Select

        If _sorting = SortOrder.Descending Then
            ' Negating reverses the order: 1 becomes -1, and 0 stays 0.
            result = -result
        End If

        Return result
    End Function

End Class
