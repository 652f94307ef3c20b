Option Strict On
Option Explicit On 

Imports System.Collections.Generic
Imports System.Linq

Public Class MedianFilteringCurveAdjustment
    Inherits CurveAdjustmentBase

    Private _window As Window
    Private _lowerRange As RangeLimit
    Private _upperRange As RangeLimit
    Private _pointItemIndex As Integer
    Private _medianPointItems As New List(Of PointItem)
    Private _firstValidPointXvalue As Integer
    Private _lastValidPointXvalue As Integer

    'Base Class has no default constructor. 
    Friend Sub New(ByVal adjustmenBase As AdjustmentBase, ByVal curveName As String)
        MyBase.New(adjustmenBase, curveName)
    End Sub

    Friend ReadOnly Property MedianPointItems() As IList(Of PointItem)
        Get
            Return _medianPointItems
        End Get
    End Property


    ' Actual median filtering algorithm starts here. This creates a new list of 
    ' pointItems, taking those from the given pointsList until the window width is filled up.
    ' Then determines the median. This is subtracted from the given pointItem.
    ' The median filtering window moves on point and keeps track of its median.
    ' The result is the pointItemsList with all the y-values reduced by the median of the window.
    Public Function PerformMedianFiltering(ByVal window As Window, ByVal lowerRange As RangeLimit, ByVal upperRange As RangeLimit) As MedianFilteringDebugOutput
        Dim currentWindow As New List(Of PointItem)
        Dim currentPoint As PointItem
        Dim debugOutput As New MedianFilteringDebugOutput(Me)

        ' IsValid stays False until every point has been processed, so an early return or an
        ' exception leaves the result marked invalid.
        IsValid = False
        _window = window
        _lowerRange = lowerRange
        _upperRange = upperRange
        ' This cursor is shared by the start window and UpdateWindow, so each input point enters
        ' the window at most once per run.
        _pointItemIndex = 0
        PointItemsAdjusted.Clear()
        _medianPointItems.Clear()

        Try

            'Determine First and Last ValidPoint Xvalue
            For index As Integer = 0 To PointItems.Count - 1
                If PointItems(index).IsValid Then
                    _firstValidPointXvalue = PointItems(index).XValue
                    Exit For
                End If
            Next
            For index As Integer = PointItems.Count - 1 To 0 Step -1
                If PointItems(index).IsValid Then
                    _lastValidPointXvalue = PointItems(index).XValue
                    Exit For
                End If
            Next

            ' Create start window
            Do While currentWindow.Count < _window.Width
                currentPoint = GetNextValidWindowPoint()
                If currentPoint Is Nothing Then
                    ' No more values, and we haven't filled the window up yet.
                    Exit Do
                End If
                currentWindow.Add(currentPoint)
            Loop

            ' When the window cannot be filled, PointItemsAdjusted, MedianPointItems and the debug
            ' points all stay empty.
            If currentWindow.Count < _window.Width Then
                ErrorMessage = "The x-axis window has too few data points."
                Return debugOutput
            End If

            ' Sort the list by X value
            currentWindow.Sort()

            ' Do the median filtering
            For Each currentPoint In Me.PointItems
                ' The window is moved before the median is taken, so each point is adjusted with
                ' the window as it stands at that point.
                UpdateWindow(currentWindow, currentPoint)
                Dim pointContext As MedianFilteringPointDebugOutput = CreateMedianSubtraction(currentWindow, currentPoint)
                debugOutput.Points.Add(pointContext)
            Next currentPoint

            IsValid = True

        Catch ex As Exception
            ' Points processed before the exception remain in the debug output and the adjusted
            ' list.
            ErrorMessage = ex.Message
            IsValid = False
        End Try

        Return debugOutput

    End Function

    Private Function CreateMedianSubtraction(ByVal currentWindow As List(Of PointItem), ByVal currentPoint As PointItem) As MedianFilteringPointDebugOutput
        Dim median As Double = _window.GetMedian(currentWindow)

        'Create MedianSubtracted Point
        Dim medianSubtractedPoint As PointItem = DirectCast(currentPoint.Clone, PointItem)
        ' Every input point gets an adjusted entry, including invalid or excluded ones.
        medianSubtractedPoint.YValue -= median
        Me.PointItemsAdjusted.Add(medianSubtractedPoint)  'Add to point array

        'Create MedianPoint
        If currentPoint.XValue >= _firstValidPointXvalue AndAlso currentPoint.XValue <= _lastValidPointXvalue Then
            Dim aMedianPoint As PointItem = DirectCast(currentPoint.Clone(), PointItem)
            aMedianPoint.YValue = median
            _medianPointItems.Add(aMedianPoint)
        End If

        'Debug Output
        Dim pointContext As New MedianFilteringPointDebugOutput
        With pointContext
            ' A new list is built for each point, so later moves of the window do not change
            ' earlier debug entries.
            .CurrentWindow = (From p In currentWindow Select DirectCast(p.Clone, PointItem)).ToList
        End With
        pointContext.Median = median
        pointContext.MedianSubtractedPoint = DirectCast(medianSubtractedPoint.Clone, PointItem)

        Return pointContext
    End Function

    '  Move the filtering window one point and update.
    Private Sub UpdateWindow(ByVal pointsWindow As List(Of PointItem), ByVal currentPoint As PointItem)
        ' Check if we've already got enough valid points smaller than current point.
        If (From p1 In pointsWindow
                Where p1.XValue < currentPoint.XValue
                Select p1).Count > _window.MedianIndex Then

            ' Find the first point in the window list that after this point will be invalid
            ' because it is the next to be removed from the window.
            Dim pointItemToSwap As PointItem = Me.GetNextValidWindowPoint()
            ' Once no valid points remain, the window stops moving, and later points reuse its
            ' last contents.
            If pointItemToSwap IsNot Nothing Then
                ' We have found it, now find the actual reference to the one in the window.
                Dim pointItemGettingSwappedOut As PointItem = (From p1 As PointItem
                                     In pointsWindow
                                     Where p1.XValue = (From p2 In pointsWindow Select p2.XValue).Min Select p1).FirstOrDefault()
                ' and remove it from the list.
                pointsWindow.Remove(pointItemGettingSwappedOut)

                AddSorted(pointsWindow, pointItemToSwap)
            End If
        End If
    End Sub

    Private Function GetNextValidWindowPoint() As PointItem
        Dim foundPoint As PointItem = Nothing
        Dim foundValidPoint As Boolean = False

        Do While Not foundValidPoint
            If _pointItemIndex > PointItems.Count - 1 Then
                Exit Do
            End If
            foundPoint = PointItems(_pointItemIndex)
            ' Only included, valid points within both level limits and the valid X range can enter
            ' the window.
            If foundPoint.IsIncluded AndAlso foundPoint.IsValid AndAlso foundPoint.YValue <= _upperRange.Level AndAlso foundPoint.YValue >= _lowerRange.Level AndAlso foundPoint.XValue >= _firstValidPointXvalue AndAlso foundPoint.XValue <= _lastValidPointXvalue Then
                foundValidPoint = True
            End If
            _pointItemIndex += 1
        Loop

        If foundValidPoint Then
            Return foundPoint
        End If

        Return Nothing
    End Function

    'Insert point on its place by X value
    Private Shared Sub AddSorted(ByVal list As List(Of PointItem), ByVal item As IComparable)
        Dim point As PointItem = DirectCast(item, PointItem)
        ' BinarySearch uses the same default comparer as Sort, so the list keeps the order Sort
        ' produced.
        Dim index As Integer = list.BinarySearch(point)
        If index < 0 Then
            ' A negative result is the bitwise complement of the insertion index. Example: -3 Xor
            ' -1 = 2.
            index = index Xor -1
        End If
        list.Insert(index, point)
    End Sub
End Class
