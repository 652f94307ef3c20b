Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.ExceptionManagement
Imports Solrato.S200.SharedModules
Imports Solrato.S200.SharedModules.BChart5


''' <summary>
''' Chart helpers. Both rescale routines leave the X axis selected on return, since axis
''' properties act on whichever axis AxisId names.
''' </summary>
Public Module BChart5Util

#Region "Rescale initialization"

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
    ' Purpose: Performs a BChart rescale operation.      
    '--------------------------------------------------------------      
    Public Sub BChartRescale(ByVal chart As AxBchartLib.AxBchart, ByVal keepZoomStack As Boolean, Optional ByVal xAxisOptions As Integer = 16, Optional ByVal yAxisOptions As Integer = 16)
        ' Only axes whose mode is 3 are autoscaled again; any other mode is reset to 0. With
        ' keepZoomStack the user's zoom entries are saved, the stack is cleared, and the
        ' entries are replayed afterwards. Return codes of the chart calls are not checked
        ' here.
        Dim i As Integer, iRedraw As Boolean
        Dim zoomStack As New Collection

        ' Make sure that the current axis id is always X axis.
        ' Workaround for .NET framework thread safety problems.
        chart.AxisId = 2
        chart.AxisId = 0

        ' Check if we should rescale the axises.
        Dim doAutoScaleX As Boolean = (chart.AxisAutoScale = 3)
        chart.AxisId = 2
        Dim doAutoScaleY As Boolean = (chart.AxisAutoScale = 3)

        ' do all scale operations without redrawing (x and y axises)
        iRedraw = chart.AutoRedraw
        ' Restored at the end so the chart redraws once, with the final scales.
        chart.AutoRedraw = False

        If keepZoomStack Then
            ' Check if the bchart zoom stack is empty, in that case push the current scale once on
            ' the stack so that the performed operations below do not overwrite the current zoom
            ' scale.
            i = BChart5.cZoomGetStackSize(chart.lChart)
            ' A result of -13 is treated the same as an empty stack. Without this push the
            ' first pop fails and the string read just before it is discarded, losing the
            ' current scale.
            If (i = 0 Or i = -13) Then
                i = BChart5.cZoomPushScale(chart.lChart)
            End If

            ' Retrieve all user stored scale values from the bchart zoom stack
            While True
                Dim strScale As String
                Dim dwReserved As Integer = 0
                strScale = BChart5.cAttrStreamGetStr(chart.lChart, 1, dwReserved)
                i = BChart5.cZoomPopScale(chart.lChart)
                If (i = 0) Then
                    ' Insert the first popped value as a string in the collection and the
                    ' next popped values with 1 in the argument Before to preserve the 
                    ' ordering of the original stack.
                    If (zoomStack.Count > 0) Then
                        zoomStack.Add(strScale, , 1)
                    Else
                        zoomStack.Add(strScale)
                    End If
                Else
                    Exit While
                End If
            End While
        End If

        ' From here until the replay below, the saved scales exist only in zoomStack. Without
        ' keepZoomStack they are gone.
        chart.ClearZoomStack()

        chart.AxisAutoScaleValid = True

        ' Adjust the X axis          
        chart.AxisId = 0
        If (doAutoScaleX) Then
            chart.AxisAutoScale = 3
            i = BChart5.cAxisAdjustScale(chart.lChart, 0, xAxisOptions)
        Else
            chart.AxisAutoScale = 0
        End If


        ' Adjust the Y axis     
        chart.AxisId = 2
        If (doAutoScaleY) Then
            chart.AxisAutoScale = 3
            i = BChart5.cAxisAdjustScale(chart.lChart, 2, yAxisOptions)
        Else
            chart.AxisAutoScale = 0
        End If

        ' Make sure that the current axis id is always X axis.
        chart.AxisId = 0

        ' Store the scale information in the bchart zoom stack if needed.
        If keepZoomStack Then
            Dim strScale As String
            ' Worked example: strings read as A, B, C are stored as C, B, A. Each pass pushes
            ' the current scale and then applies the string, so A, the first one read, is
            ' applied last and ends up as the displayed scale.
            For Each strScale In zoomStack
                i = BChart5.cZoomPushScale(chart.lChart)
                i = BChart5.cAttrStreamSet(chart.lChart, 1, strScale)
            Next
        End If

        chart.AutoRedraw = iRedraw

    End Sub


    ''' <summary>
    ''' Deletes curves, points, cursors and selections in that order. The first nonzero code
    ''' throws, and the later kinds stay in the chart.
    ''' </summary>
    Public Sub BChartClear(ByVal chart As AxBchartLib.AxBchart)

        Dim bcError As Integer

        ' remove all data from the chart
        bcError = BChart5.cCrvDeleteAll(chart.lChart)
        If bcError <> 0 Then
            Throw New BChartException("cCrvDeleteAll", bcError)
        End If

        bcError = BChart5.cPointRemoveAll(chart.lChart)
        If bcError <> 0 Then
            Throw New BChartException("cPointRemoveAll", bcError)
        End If

        bcError = BChart5.cCursorDeleteAll(chart.lChart)
        If bcError <> 0 Then
            Throw New BChartException("cCursorDeleteAll", bcError)
        End If

        bcError = BChart5.cSelDeleteAll(chart.lChart)
        If bcError <> 0 Then
            Throw New BChartException("cSelDeleteAll", bcError)
        End If

    End Sub

#End Region

End Module

''' <summary>
''' Message example: "cCrvDeleteAll returned BCE=5".
''' </summary>
Public Class BChartException
    Inherits SolratoException
    Private Const _BCHART_EXCEPTION As String = "BChart exception"
    Public Sub New(ByVal chartMethod As String, ByVal chartErrorCode As Integer)
        MyBase.New(_BCHART_EXCEPTION, chartMethod & " returned BCE=" & chartErrorCode)
    End Sub
End Class
