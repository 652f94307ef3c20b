Imports BchartLib
Imports Solrato.S200.SharedModules

''' <summary>
''' A class containing methods used for manipulating charts.
''' </summary>
Public NotInheritable Class ChartUtils

    ''' <summary>
    ''' Ids of the chart's custom menu items. Visibility and check state are addressed by id, so the
    ''' values must stay distinct.
    ''' </summary>
    Public Const _CUSTOM_MENU_CAPTION As Integer = 10
    Public Const _CUSTOM_MENU_LABELS As Integer = 11
    Public Const _CUSTOM_MENU_EXCLUDE_CYCLE As Integer = 12
    Public Const _CUSTOM_MENU_SENSORGRAM As Integer = 13
    Public Const _CUSTOM_MENU_EXPORT_POINTS As Integer = 14
    Public Const _CUSTOM_MENU_RESTOREPOINTS As Integer = 15
    Public Const _CUSTOM_MENU_SEPARATOR_2 As Integer = 22
    Public Const _CUSTOM_MENU_SHOWLABELS As Integer = 23

    Private Sub New()
        'Do not allow this class to be instantiated
    End Sub

#Region "Updating Graph Statistics"

    ''' <summary>
    ''' Force minimum and maximum values to something reasonable.
    ''' Note, this routine is currently used for non-logarithmic axis.
    ''' </summary>
    ''' <param name="min"></param>
    ''' <param name="max"></param>
    ''' <remarks></remarks>
    Public Shared Sub FixMinMaxValues(ByRef min As Double, ByRef max As Double)
        ' Zero bounds are replaced a decade apart: min 0, max 50 gives min 5; min 3, max 0 gives
        ' max 30; both 0 gives 1 and 1. Negative values pass unchanged.
        If min = 0 Then
            If max = 0 Then
                min = 1
                max = 1
            Else
                min = max / 10
            End If
        End If
        If max = 0 Then
            max = min * 10
        End If
    End Sub

    ''' <summary>
    ''' Returns a power-of-ten exponent pushed outward by a 0.1 margin: min 0.5 gives -1, max 200
    ''' gives 3, and max 1000 or even 900 gives 4. Zero gives negative infinity, and a negative
    ''' value gives NaN.
    ''' </summary>
    Public Shared Function GetChartLimitLogarithm(ByVal value As Double, ByVal limitType As LimitTypeE) As Double
        Dim limit As Double = 0
        Dim log10 As Double = 0

        'Get logarithm with decimal give us opportunity to adjust needed limit.
        log10 = System.Math.Log(value, 10)
        If limitType = LimitTypeE.Min Then
            limit = System.Math.Floor(log10 - 0.1)
        Else
            limit = System.Math.Ceiling(log10 + 0.1)
        End If

        Return limit
    End Function

    ''' <summary>
    ''' Check limits before adjusting and stop process after several simplifications,
    ''' Apply minimum and maximum for an axis.
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="isXAxis"></param>
    ''' <param name="min"></param>
    ''' <param name="max"></param>
    ''' <param name="tickMinor"></param>
    ''' <param name="tickMajor"></param>
    ''' <param name="isLog"></param>
    ''' <remarks>BchartLib.BcAxisScale is used in this method.</remarks>
    Public Shared Sub SetAxisScale(ByVal chart As AxBchartLib.AxBchart, ByVal isXAxis As Boolean, _
        ByVal min As Double, ByVal max As Double, _
        ByVal tickMinor As Double, ByVal tickMajor As Double, ByVal isLog As Integer, _
        ByVal scaleMethod As Integer, Optional ByVal useProvidedMinMax As Boolean = False)

        Dim axisToScale As Integer = 0
        If isXAxis = False Then
            axisToScale = BcAxisScale.bcAS_Y1
        End If
        '\\ Counted in such way : negative decimal part is meens that limit will increase,
        ' fraction part to integer part. And vice verca in positive case.
        Dim classMin As Double = System.Math.Pow(10, GetChartLimitLogarithm(min, LimitTypeE.Min))
        Dim classMax As Double = System.Math.Pow(10, GetChartLimitLogarithm(max, LimitTypeE.Max))

        '\\ The parameter provide that we'll change limits only is situation
        '\\ when user change limits manually
        If useProvidedMinMax = True Then
            classMax = max
            classMin = min
        End If

10:     'Label for use as a return point if ticks are too close.
        ' Retry point for the GoTo statements. A tick is reset only while positive, so each tick
        ' is reset at most once and the scale call runs at most three times.
        Dim nStatus As Integer = 0
        nStatus = BChart5.cAxisSetScaleEx(chart.lChart, axisToScale, classMin, classMax, tickMinor, tickMajor, isLog, scaleMethod)
        Select Case nStatus
            ' If the error persists after the reset, the status is left unhandled and scaling
            ' continues.
            Case Enums.BchartLib.bcErrorEC.bcErrAxisNSBig 'Tick not small enough.
                If tickMajor > 0 Then
                    tickMajor = -1 'Let the control do the ticks.
                    GoTo 10
                End If
            Case Enums.BchartLib.bcErrorEC.bcErrAxisNLBig 'Ticks not large enough.
                If tickMinor > 0 Then
                    tickMinor = -1 'Let the control do the ticks.
                    GoTo 10
                End If
            Case Else 'Everything is ok.
        End Select
        BChart5.cAxisAdjustScale(chart.lChart, axisToScale, 536)
    End Sub
#End Region

#Region "Point Operations"

    ''' <summary>
    ''' Find a plot item from a selected point.
    ''' </summary>
    ''' <param name="point"></param>
    ''' <param name="plotItems"></param>
    ''' <returns>The found plot item.</returns>
    ''' <remarks></remarks>
    Public Shared Function FindPlotItem(ByVal point As BchartLib.bcPointItem, ByVal plotItems As IEnumerable(Of PlotItem)) As PlotItem
        ' Matches the plot item whose Id equals the point's ItemData. The first match wins, and no
        ' match gives Nothing. point must not be Nothing.
        Return plotItems.Where(Function(p As PlotItem) p.Id = point.Data.ItemData).FirstOrDefault
    End Function

#End Region

#Region "Labels"

    ''' <summary>
    ''' Shows or hides the standard bottom and left axis labels.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub ShowStandardLabels(ByVal chart As AxBchartLib.AxBchart, ByVal show As Boolean, _
        ByVal leftText As String, ByVal bottomText As String)
        ShowStandardLabelCenterBottom(chart, show, bottomText)
        ShowStandardLabelLeftCenter(chart, show, leftText)
    End Sub

    Public Shared Sub ShowStandardLabelCenterBottom(ByVal chart As AxBchartLib.AxBchart, ByVal show As Boolean, ByVal text As String)
        ' LabelText applies to the label that LabelId selects, so the id is set first, and it
        ' stays selected after this call. Hiding sets empty text.
        chart.LabelId = 6 'this refers to the center bottom
        If show Then
            chart.LabelText = text
        Else
            chart.LabelText = ""
        End If
    End Sub

    Public Shared Sub ShowStandardLabelLeftCenter(ByVal chart As AxBchartLib.AxBchart, ByVal show As Boolean, ByVal text As String)
        chart.LabelId = 3 'this refers to the left center
        If show Then
            chart.LabelText = text
        Else
            chart.LabelText = ""
        End If
    End Sub
#End Region

#Region "Cabinet"
    ''' <summary>
    ''' Show a circle at given coordinates.
    ''' </summary>
    ''' <param name="xPos"></param>
    ''' <param name="yPos"></param>
    ''' <remarks></remarks>
    Public Shared Sub ShowCircleAtPoint(ByVal chart As AxBchartLib.AxBchart, ByVal xPos As Double, ByVal yPos As Double)
        ' Create cursor and idex (circle_id)            
        Dim circle_id As Integer = BChart5.cCursorCreate(chart.lChart, Enums.BchartLib.BcCursorType.bcCUR_Circle_Fixed_Data, Enums.Color.Red)

        ' Move cursor to new position          
        Call BChart5.cCursorMove(chart.lChart, circle_id, xPos, yPos)

        ' Show cursor        
        Call BChart5.cCursorShow(chart.lChart, circle_id, -1)
    End Sub

    ''' <summary>
    ''' Removes all circles.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub RemoveCircle(ByVal chart As AxBchartLib.AxBchart)
        ' Deletes every cursor on the chart, not only circles from ShowCircleAtPoint.
        BChart5.cCursorDeleteAll(chart.lChart)
    End Sub

    Public Shared Sub CoordinatesToPoint(ByVal xCoordinate As Integer, ByVal yCoordinate As Integer, ByRef point As IbcPointItem, ByVal chart As AxBchartLib.AxBchart)
        ' A negative status from the lookup yields Nothing instead of whatever the call left in
        ' point.
        If BChart5.cPt2Point(chart.lChart, xCoordinate, yCoordinate, point) < 0 Then point = Nothing
    End Sub

    Public Shared Function CoordinatesToPoint(ByVal xCoordinate As Integer, ByVal yCoordinate As Integer, ByVal chart As AxBchartLib.AxBchart) As bcPointItem
        Dim point As IbcPointItem = Nothing
        CoordinatesToPoint(xCoordinate, yCoordinate, point, chart)
        Return CType(point, bcPointItem)
    End Function

#Region "Custom Menu"

    ''' <summary>
    ''' Only labels id or home can be used for showing custom menu.
    ''' For using custom menu "Labels" id, setting value to chart "Label" property is not required.
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="isKineticsSummary"></param>
    ''' <remarks></remarks>
    Public Shared Sub InitializeChartCustomMenu(ByVal chart As AxBchartLib.AxBchart, ByVal isKineticsSummary As Boolean)

        'Enable custom menu
        chart.AllowPopupMenu = True

        'Remove items
        ClearChartCustomMenu(chart)

        'Add items
        Dim menuText As String
        ' The menu is cleared first, so repeated calls add no duplicates. Only Show labels starts
        ' visible, and unchecked; the other items stay hidden until
        ' SetChartCustomMenuVisibilityAfterMouseDown shows them.
        AddChartCustomMenuItem(My.Resources.Resources.MENU_VIEWDETAILS_TEXT, ChartUtils._CUSTOM_MENU_SENSORGRAM, True, chart)
        SetChartCustomMenuVisible(ChartUtils._CUSTOM_MENU_SENSORGRAM, False, chart)

        ' Summary charts hide points and other charts exclude them; only the text differs, and the
        ' item id is the same in both cases.
        If isKineticsSummary Then
            menuText = My.Resources.Resources.MENU_HIDEPOINT_TEXT
        Else
            menuText = My.Resources.Resources.MENU_EXCLUDEPOINT_TEXT
        End If
        AddChartCustomMenuItem(menuText, ChartUtils._CUSTOM_MENU_EXCLUDE_CYCLE, True, chart)
        SetChartCustomMenuVisible(ChartUtils._CUSTOM_MENU_EXCLUDE_CYCLE, False, chart)

        If isKineticsSummary Then
            menuText = My.Resources.Resources.MENU_RESTOREHIDDENPOINTS_TEXT
        Else
            menuText = My.Resources.Resources.MENU_RESTOREEXCLUDEDPOINTS_TEXT
        End If
        AddChartCustomMenuItem(menuText, ChartUtils._CUSTOM_MENU_RESTOREPOINTS, True, chart)
        SetChartCustomMenuVisible(ChartUtils._CUSTOM_MENU_RESTOREPOINTS, False, chart)

        AddChartCustomMenuItem(My.Resources.Resources.MENU_SHOW_LABELS_TEXT, ChartUtils._CUSTOM_MENU_SHOWLABELS, True, chart)
        SetChartCustomMenuVisible(ChartUtils._CUSTOM_MENU_SHOWLABELS, True, chart)

        SetChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_SHOWLABELS, False, chart)
    End Sub

    Private Shared Sub ClearChartCustomMenu(ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuClear()
    End Sub

    Private Shared Sub AddChartCustomMenuItem(ByVal menuItemText As String, ByVal menuItemId As Integer, _
        ByVal addAtTop As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuAdd(menuItemText, menuItemId, addAtTop)
    End Sub

    ''' <summary>
    ''' The parameter named enabled sets visibility, not the enabled state.
    ''' </summary>
    Private Shared Sub SetChartCustomMenuVisible(ByVal menuItemId As Integer, ByVal enabled As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuVisible(menuItemId) = enabled
    End Sub

    Public Shared Sub SetChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal checked As Boolean, ByVal chart As AxBchartLib.AxBchart)
        chart.CustomMenuChecked(menuItemId) = [checked]
    End Sub

    Public Shared Function IsChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal chart As AxBchartLib.AxBchart) As Boolean
        Return chart.CustomMenuChecked(menuItemId)
    End Function

    Public Shared Sub SetChartCustomMenuVisibilityAfterMouseDown(ByVal chart As AxBchartLib.AxBchart, _
        ByVal showExclude As Boolean, ByVal showSensorgram As Boolean, ByVal showRestore As Boolean)
        ' The Show labels item is left as it is.
        SetChartCustomMenuVisible(ChartUtils._CUSTOM_MENU_EXCLUDE_CYCLE, showExclude, chart)
        SetChartCustomMenuVisible(ChartUtils._CUSTOM_MENU_SENSORGRAM, showSensorgram, chart)
        SetChartCustomMenuVisible(ChartUtils._CUSTOM_MENU_RESTOREPOINTS, showRestore, chart)
    End Sub

#End Region

#End Region

End Class
