' Plots KD affinity values of model fits on a BChart ActiveX chart, with fit ID on the x axis.
' PlotKineticData is the single redraw path: it clears the chart, rebuilds PlotItems from the
' fits, scales the axes and rebuilds the custom menu. A left mouse down selects a marker and
' notifies listeners. A right mouse down stores SelectedPoint and sets which menu entries are
' visible. The custom menu handler then reads SelectedPoint, changes the fits and calls
' PlotKineticData again, so it depends on that earlier right click.
Imports AxBchartLib
Imports BchartLib
Imports Solrato.S200.SharedModules
Imports Solrato.ExceptionManagement

Partial Public Class KDRankingPlotControl
    ''' <summary>
    ''' Plots a KD-Ranking plot. 
    ''' </summary>
    ''' <param name="kinData">Kinetic data that contains the fit results.</param>
    ''' <remarks>Plots the included fits. X-Axis is the fit ID. 
    ''' Y-Axis is the affinity constant (log KD).</remarks>
    Public Sub PlotKineticData(ByVal kinData As IKineticData)

        ' Drawing stays off while the chart is rebuilt and is turned back on below, so the chart
        ' draws once.
        _chart.AutoRedraw = False
        _chart.AutoZoom = True

        Util.ChartClear(_chart)

        ' Kept so the menu handlers can change and replot the same data.
        Me.KinData = kinData
        PlotItems = CreateDataPoints(kinData)

        ' When kinData is Nothing or no fit qualifies, axes and points are skipped, but the chart
        ' is still cleared and the menu is still initialised.
        If PlotItems IsNot Nothing AndAlso PlotItems.Any() Then
            ' Example with ZoomOutFactor 1: a largest KD of 2e-9 gives yMax 2.4e-9, and a smallest
            ' of 5e-10 gives yMin about 4.17e-10. Each is then widened to at least KD_Max and at
            ' most KD_Min.
            Dim yMax As Double = DetermineYMax(PlotItems) * 1.2 * ZoomOutFactor
            Dim yMin As Double = DetermineYMin(PlotItems) / 1.2 / ZoomOutFactor
            yMax = System.Math.Max(KD_Max, yMax)
            yMin = System.Math.Min(KD_Min, yMin)
            Dim xMax As Double = DetermineXMax(PlotItems)
            ' Convert.ToInt32 rounds to the nearest integer, with halves going to the even number.
            SetAxis(_chart, Convert.ToInt32(xMax), yMax, yMin)

            Plot(CreatePointItemsForTheChart(PlotItems), _chart)

            ShowStandardLabels(True)
            ' Data labels are drawn after the points so they sit on the plotted items.
            If (DisplayDataLabels) Then
                DrawLabels()
            End If
        End If

        _chart.AutoRedraw = True

        ' The menu is rebuilt on every replot, so its show-labels check is set again from
        ' DisplayDataLabels.
        ChartUtils.InitializeChartCustomMenu(_chart, IsKineticsSummary)

        ChartUtils.SetChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_SHOWLABELS, DisplayDataLabels, _chart)
    End Sub

    Protected Overrides Sub ShowStandardLabels(ByVal show As Boolean)
        Dim xLabel As String = "Sample"
        ' The trailing line break and space give the y label text a second line.
        Dim yLabel As String = "KD (log)" & vbCrLf & " "
        ChartUtils.ShowStandardLabels(_chart, show, yLabel, xLabel)
    End Sub

    ''' <summary>
    '''  Creates a list of data points to plot.
    ''' </summary>
    ''' <param name="kinData">Kinetic data that contains the fit results.</param>
    ''' <returns>List of data points to plot.</returns>
    ''' <remarks>
    ''' For each included fit a data point is created and placed in the returned list. 
    ''' X-Coordinate is the fit ID, y-Coordinate is the KD
    ''' </remarks>
    Private Shared Function CreateDataPoints(ByVal kinData As IKineticData) As IEnumerable(Of PlotItem)

        ' Returns Nothing rather than an empty sequence, which is why the caller checks for both.
        If kinData Is Nothing Then
            Return Nothing
        End If

        ' The result is a deferred LINQ query over ModelFits and runs when enumerated. The last
        ' filter drops any fit whose KD value comes back as NaN.
        Return kinData.ModelFits _
            .Where(Function(p) _
                        p.ParameterType = ModelType.KD_AFFINITY _
                        AndAlso p.Included _
                        AndAlso p.IsCheckedInKineticsSummary) _
            .Select(Function(q) New PlotItem( _
                        q.ID, q.ParameterValueOrNaN(ParamName.KD_AFFINITY), Util.FitToTooltip(q), q.GetHashCode, _
                        q.Included, q)) _
            .Where(Function(p) Not Double.IsNaN(p.Y))

    End Function


    Protected Overrides Sub HandleChartMouseDownEvent(ByVal sender As System.Object, ByVal e As _DBchartEvents_MouseDownEvent)

        Try
            Dim bcChart As AxBchart
            Dim bcPointItem As IbcPointItem = Nothing

            bcChart = sender
            ' Cleared on every mouse down, so right-clicking empty space leaves the point-based
            ' menu commands with nothing to act on.
            SelectedPoint = Nothing

            If e.button = 1 Then
                LeftMouseButtonDown = True

                Dim ret As Integer = BChart5.cPt2Point(bcChart.lChart, e.x, e.y, bcPointItem)
                ' Any return other than a marker hit is treated as a miss, which removes the cursors and
                ' reports that no point is selected.
                If BChart5.BCO_PI_MARKER <> ret Then
                    BChart5.cCursorDeleteAll(bcChart.lChart)
                    RaiseNoPointSelected()
                Else
                    ' If the hit marker matches no PlotItem, no selection is made and no event is
                    ' raised.
                    Dim item As PlotItem = ChartUtils.FindPlotItem(bcPointItem, PlotItems)
                    If item IsNot Nothing Then
                        SelectModelFit(_chart, item)
                        OnPointSelected(CType(item.Tag, ModelFit))
                    End If
                End If

            ElseIf e.button = 2 Then
                ' Stores the point under the cursor for the custom menu commands that follow.
                SelectedPoint = ChartUtils.CoordinatesToPoint(e.x, e.y, _chart)

                Dim selectedPointExists As Boolean = Not (SelectedPoint Is Nothing)
                ' Exclude and restore entries are offered only in the kinetics summary or in Edit
                ' mode.
                Dim showContextMenuForIncludedFits As Boolean = IsKineticsSummary OrElse (ViewMode = ScreeningViewMode.Edit)

                ' The first flag needs a point and an allowed mode, the second only a point, and
                ' the third needs excluded or unchecked fits plus an allowed mode.
                ChartUtils.SetChartCustomMenuVisibilityAfterMouseDown(_chart, _
                    selectedPointExists AndAlso showContextMenuForIncludedFits, _
                    selectedPointExists, _
                    KinData IsNot Nothing AndAlso KinData.HasExcludedOrUncheckedFits AndAlso showContextMenuForIncludedFits)
            End If

        Catch ex As Exception
            ' FindForm may return Nothing when the control is not on a form.
            Dim owner As Form
            owner = Me.FindForm
            ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try

    End Sub

    Protected Overrides Sub HandleChartCustomMenu(ByVal sender As System.Object, ByVal e As _DBchartEvents_CustomMenuEvent)
        Try
            Select Case e.nID

                ' Flips the axis labels against the current check state and stores the new state.
                Case ChartUtils._CUSTOM_MENU_LABELS
                    Dim bShowPoints As Boolean
                    bShowPoints = ChartUtils.IsChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_LABELS, _chart)
                    ShowStandardLabels(Not bShowPoints)
                    ChartUtils.SetChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_LABELS, Not bShowPoints, _chart)

                Case ChartUtils._CUSTOM_MENU_EXCLUDE_CYCLE
                    If Not SelectedPoint Is Nothing Then
                        Dim item = ChartUtils.FindPlotItem(SelectedPoint, PlotItems)
                        If item IsNot Nothing Then
                            Dim fit As ModelFit = CType(item.Tag, ModelFit)
                            ' In the summary the fit is only unchecked, so the CreateDataPoints
                            ' filter drops it and restore can bring it back. Otherwise its status
                            ' is set to Rejected.
                            If IsKineticsSummary Then
                                fit.IsCheckedInKineticsSummary = False
                            Else
                                fit.ChangeFitStatus(FitStatus.Rejected)
                            End If
                            ' The chart is replotted before listeners are told, so they see it
                            ' already updated.
                            PlotKineticData(KinData)
                            OnFitExcluded(fit)
                        End If
                    End If

                Case ChartUtils._CUSTOM_MENU_SENSORGRAM
                    If Not SelectedPoint Is Nothing Then
                        ' Any open tooltip is removed before the details view is requested.
                        TooltipMgr.RemoveTooltip()
                        Dim item = ChartUtils.FindPlotItem(SelectedPoint, PlotItems)
                        If item IsNot Nothing Then
                            Dim fit As ModelFit = CType(item.Tag, ModelFit)
                            OnViewDetails(fit)
                        End If
                    End If

                Case ChartUtils._CUSTOM_MENU_RESTOREPOINTS
                    ' Undoes whichever kind of exclusion this mode applies: re-checking every fit
                    ' in the summary, or otherwise including all fits.
                    If IsKineticsSummary Then
                        For Each fit In KinData.ModelFits
                            fit.IsCheckedInKineticsSummary = True
                        Next
                    Else
                        KinData.IncludeAllFits()
                    End If

                    PlotKineticData(KinData)
                    OnRestoreExcluded()

                Case ChartUtils._CUSTOM_MENU_SHOWLABELS
                    ' Inverts the current check and then replots so labels appear or vanish.
                    DisplayDataLabels = Not ChartUtils.IsChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_SHOWLABELS, _chart)
                    ChartUtils.SetChartCustomMenuChecked(ChartUtils._CUSTOM_MENU_SHOWLABELS, DisplayDataLabels, _chart)

                    PlotKineticData(KinData)

                ' This handler takes no action for export points.
                Case ChartUtils._CUSTOM_MENU_EXPORT_POINTS

            End Select
        Catch ex As Exception
            Dim owner As Form
            owner = Me.FindForm
            ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try
    End Sub
End Class
