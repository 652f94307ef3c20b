Imports Solrato.ExceptionManagement
Imports Solrato.Data.DataManagementBase

''' <summary>
''' Chart helpers of the X100 evaluation. Both rescale routines leave the X axis selected on return.
''' </summary>
Public Module BChart5Util

    '--------------------------------------------------------------
    ' Purpose: Set autoscale "All" and adjustment "Average"
    '--------------------------------------------------------------
    Public Sub BChartRescaleInitialize(ByVal chart As AxBchartLib.AxBchart)
        chart.AutoZoom = True                                  ' Automatically rescale when axis scale is changed
        chart.DlgScale = 1
        chart.AxisId = 0                                       ' X- axis selected
        chart.AxisAutoScale = 3                                ' Scale to contain all defined traces
        chart.AxisId = 2                                       ' Y- axis selected
        chart.AxisAutoScale = 3                                ' Scale to contain all defined traces
        chart.AxisId = 0                                       ' Restore X- axis selected
    End Sub

    '--------------------------------------------------------------
    ' Purpose: Performs a BChart rescale operation; axes in autoscale mode 3 are scaled again,
    ' with the user's zoom stack kept when keepZoomStack is set.
    '--------------------------------------------------------------
    Public Sub BChartRescale(ByVal chart As AxBchartLib.AxBchart, ByVal keepZoomStack As Boolean, Optional ByVal xAxisOptions As Integer = 16, Optional ByVal yAxisOptions As Integer = 16)
        Dim i As Integer, iRedraw As Boolean
        Dim zoomStack As New Collection

        chart.AxisId = 2
        chart.AxisId = 0
        Dim doAutoScaleX As Boolean = (chart.AxisAutoScale = 3)
        chart.AxisId = 2
        Dim doAutoScaleY As Boolean = (chart.AxisAutoScale = 3)

        iRedraw = chart.AutoRedraw
        chart.AutoRedraw = False

        If keepZoomStack Then
            ' Push the current scale on an empty stack so that it is kept as well.
            i = BChart5.cZoomGetStackSize(chart.lChart)
            If (i = 0 Or i = -13) Then
                i = BChart5.cZoomPushScale(chart.lChart)
            End If
            ' Read the stored scales, keeping the order of the stack.
            While True
                Dim dwReserved As Integer = 0
                Dim strScale As String = BChart5.cAttrStreamGetStr(chart.lChart, 1, dwReserved)
                i = BChart5.cZoomPopScale(chart.lChart)
                If (i <> 0) Then Exit While
                If (zoomStack.Count > 0) Then
                    zoomStack.Add(strScale, , 1)
                Else
                    zoomStack.Add(strScale)
                End If
            End While
        End If

        chart.ClearZoomStack()
        chart.AxisAutoScaleValid = True

        chart.AxisId = 0
        If (doAutoScaleX) Then
            chart.AxisAutoScale = 3
            i = BChart5.cAxisAdjustScale(chart.lChart, 0, xAxisOptions)
        Else
            chart.AxisAutoScale = 0
        End If

        chart.AxisId = 2
        If (doAutoScaleY) Then
            chart.AxisAutoScale = 3
            i = BChart5.cAxisAdjustScale(chart.lChart, 2, yAxisOptions)
        Else
            chart.AxisAutoScale = 0
        End If
        chart.AxisId = 0

        If keepZoomStack Then
            For Each strScale As String In zoomStack
                i = BChart5.cZoomPushScale(chart.lChart)
                i = BChart5.cAttrStreamSet(chart.lChart, 1, strScale)
            Next
        End If

        chart.AutoRedraw = iRedraw
    End Sub

    ''' <summary>
    ''' Deletes curves, points, cursors and selections in that order; the first nonzero code throws.
    ''' </summary>
    Public Sub BChartClear(ByVal chart As AxBchartLib.AxBchart)
        Dim bcError As Integer = BChart5.cCrvDeleteAll(chart.lChart)
        If bcError <> 0 Then Throw New BChartException("cCrvDeleteAll", bcError)
        bcError = BChart5.cPointRemoveAll(chart.lChart)
        If bcError <> 0 Then Throw New BChartException("cPointRemoveAll", bcError)
        bcError = BChart5.cCursorDeleteAll(chart.lChart)
        If bcError <> 0 Then Throw New BChartException("cCursorDeleteAll", bcError)
        bcError = BChart5.cSelDeleteAll(chart.lChart)
        If bcError <> 0 Then Throw New BChartException("cSelDeleteAll", bcError)
    End Sub

End Module

''' <summary>
''' A failed chart call, e.g. "cCrvDeleteAll returned BCE=5".
''' </summary>
Public Class BChartException
    Inherits SolratoException
    Private Const _BCHART_EXCEPTION As String = "BChart exception"
    Public Sub New(ByVal chartMethod As String, ByVal chartErrorCode As Integer)
        MyBase.New(_BCHART_EXCEPTION, chartMethod & " returned BCE=" & chartErrorCode)
    End Sub
End Class
