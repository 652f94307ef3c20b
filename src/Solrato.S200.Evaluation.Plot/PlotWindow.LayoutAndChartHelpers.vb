' Builds and adjusts the plot window's layout, menus and chart for the current plot.
' ConfigureAccordingToPlotType shows, hides, enables or disables panels, tabs, adjustment menus
' and editing controls, based on the plot type, the result-view flag, the fragment-screen flag and
' whether the plot came from a published method. DoModal is the modal entry point: it sizes the
' window, attaches the ranking/cut-off handlers, refreshes the data and then runs that
' configuration before showing the dialog. The chart helpers wrap BChart5 calls, which return
' negative codes on failure, and turn each failure into a BChartException that names the failed
' call. The grid context menu changes the include state of the selected cycles and then recomputes
' the ranking/cut-off statistics and the cut-off list.
Imports System.Collections.Specialized

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.XPath

Imports Solrato.ErrorHandling
Imports Solrato.ExceptionManagement

Imports AxBchartLib
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports BchartLib
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.Plot.BLPlot

Partial Friend Class PlotWindow
    Inherits Solrato.S200.Evaluation.EvaluationManagement.MDIChildBaseForm

#Region " Methods "
    ''' <summary>
    ''' Later blocks override earlier ones, so the order matters: the enabling of
    ''' _curveNameSelectBox based on the published method is switched off again further down for
    ''' plots that are not result grids.
    ''' </summary>
    Friend Sub ConfigureAccordingToPlotType()
        ' Only ResultGrid plots get the Tools-menu adjustment items; the settings tab control and
        ' splitter are hidden and the bottom panel is collapsed to zero height.
        Select Case _plotInstance.EvaluationPlotType
            Case EvaluationPlotType.ResultGrid
                _settingsTabControl.Visible = False
                _horizontalSplitter.Visible = False
                _bottomPanel.Height = 0

                SetupMenuItem(_mwAdjustmentToolsMenuItem, "Molecular Weight Adjustment", _toolsMenu.MenuItems, AddressOf OnMolecularWeightAdjustmentButton_Click)
                SetupMenuItem(_captureAdjustmentToolsMenuItem, "Capture Adjustment", _toolsMenu.MenuItems, AddressOf OnCaptureAdjustmentButton_Click)
                ' Each adjustment is allowed or refused by the report point on the Y axis; for
                ' ReportPointVsReportPoint plots, the X axis report point is checked separately
                ' below.
                Dim mwaEnabled As Boolean = AllowMWAdj(_plotInstance.PlotSettings.YAxisReportPointName)
                Dim caEnabled As Boolean = AllowCaptureAdj(_plotInstance.PlotSettings.YAxisReportPointName)

                ' With a report point on both axes, the adjustment is picked per axis from X/Y
                ' sub-menus, and each sub-item is enabled by its own axis's check.
                If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsReportPoint Then
                    ' Add sub-menus Mw Adjustment
                    Dim mwaEnabledXAxis As Boolean = AllowMWAdj(_plotInstance.PlotSettings.XAxisReportPointName)
                    Dim caEnabledXAxis As Boolean = AllowCaptureAdj(_plotInstance.PlotSettings.XAxisReportPointName)

                    SetupMenuItem(_xAxisMWAdjustmentToolsMenuItem, "X Axis", _mwAdjustmentToolsMenuItem.MenuItems, AddressOf OnMolecularWeightAdjustmentButton_Click)
                    SetupMenuItem(_yAxisMWAdjustmentToolsMenuItem, "Y Axis", _mwAdjustmentToolsMenuItem.MenuItems, AddressOf OnMolecularWeightAdjustmentButton_Click)
                    _xAxisMWAdjustmentToolsMenuItem.Enabled = mwaEnabledXAxis
                    _yAxisMWAdjustmentToolsMenuItem.Enabled = mwaEnabled

                    ' Add sub-menus Capture Adjustment
                    SetupMenuItem(_xAxisCaptureAdjustmentToolsMenuItem, "X Axis", _captureAdjustmentToolsMenuItem.MenuItems, AddressOf OnCaptureAdjustmentButton_Click)
                    SetupMenuItem(_yAxisCaptureAdjustmentToolsMenuItem, "Y Axis", _captureAdjustmentToolsMenuItem.MenuItems, AddressOf OnCaptureAdjustmentButton_Click)
                    _xAxisCaptureAdjustmentToolsMenuItem.Enabled = caEnabledXAxis
                    _yAxisCaptureAdjustmentToolsMenuItem.Enabled = caEnabled
                Else
                    'Adjustments can't be chosen from sub-menus
                    _mwAdjustmentToolsMenuItem.Enabled = mwaEnabled
                    _captureAdjustmentToolsMenuItem.Enabled = caEnabled

                    ' Clears X/Y sub-items that an earlier call for a report-point-vs-report-point
                    ' plot may have added, so the parent item acts as a single entry.
                    If Not _mwAdjustmentToolsMenuItem.MenuItems Is Nothing Then
                        _mwAdjustmentToolsMenuItem.MenuItems.Clear()
                    End If
                    If Not _captureAdjustmentToolsMenuItem.MenuItems Is Nothing Then
                        _captureAdjustmentToolsMenuItem.MenuItems.Clear()
                    End If
                End If

                ' Applied after the per-axis setup, so a plot from a published method keeps both
                ' adjustment menus disabled whatever the axis checks gave.
                If _plotInstance.CreatedByPublishedMethod Then
                    _mwAdjustmentToolsMenuItem.Enabled = False
                    _captureAdjustmentToolsMenuItem.Enabled = False
                End If
        End Select

        ' The footer's height is handed over to the main panel before the footer is collapsed. For
        ' example, a 40 px footer and a 500 px main panel end up as 0 and 540.
        If Me.IsResultView OrElse _plotInstance.EvaluationPlotType = EvaluationPlotType.ResultGrid Then
            Dim footerPanelHeight As Integer = _footerPanel.Height
            _footerPanel.Height = 0
            _mainPanel.Height = _mainPanel.Height + footerPanelHeight

            _blankSubtractionButton.Enabled = False
            _mwAdjustmentButton.Enabled = False
            _captureAdjustmentButton.Enabled = False
            _adjustmentForControlsButton.Enabled = False

            _medianFilteringButton.Enabled = False

            _noneRadioButton.Enabled = False
            _rankingRadioButton.Enabled = False
            _cutOffRadioButton.Enabled = False
            _autoCutOffRadioButton.Enabled = False
            _manualCutOffRadioButton.Enabled = False

            _editCutOffButton.Enabled = False
            _cutOffControlSamplesComboBox.Enabled = False
            _editCutOffButton.Enabled = False
            _newRankingButton.Enabled = False
            _createDefaultRankingButton.Enabled = False
            ' Also locks the cut-off list entries, so none of the ranking/cut-off settings can be
            ' edited in this mode.
            _cutOffListControl.SetAllReadOnly(True)
            _turnOffCurveFitCb.Enabled = False
            _linearCurveFitCb.Enabled = False
            _fourParameterCb.Enabled = False
            _displayCurveParametersCb.Enabled = False
            _FitByColorCb.Enabled = False
        End If

        ' The curve, cycle-type and variable selectors are locked when the plot came from a
        ' published method.
        _curveNameSelectBox.Enabled = Not _plotInstance.CreatedByPublishedMethod
        _cycleTypeSelectBox.Enabled = Not _plotInstance.CreatedByPublishedMethod
        _variableValuesSelectBox.Enabled = Not _plotInstance.CreatedByPublishedMethod

        _curveNamesItemPreviousNext.EnablePreviousNextButtons(Not _plotInstance.CreatedByPublishedMethod)
        _cycleTypesItemPreviousNext.EnablePreviousNextButtons(Not _plotInstance.CreatedByPublishedMethod)
        _variableValuesItemPreviousNext.EnablePreviousNextButtons(Not _plotInstance.CreatedByPublishedMethod)

        ' A result view also hides cycle-type and variable stepping, even when the plot was not
        ' made by a published method.
        If Me.IsResultView Then
            _cycleTypesItemPreviousNext.EnablePreviousNextButtons(False)
            _cycleTypesItemPreviousNext.HidePreviousNextButtons(True)
            _cycleTypeSelectBox.Enabled = False
            _variableValuesItemPreviousNext.EnablePreviousNextButtons(False)
            _variableValuesItemPreviousNext.HidePreviousNextButtons(True)
            _variableValuesSelectBox.Enabled = False
        End If

        ' Plots that are not result grids never step through curve names here. Fragment screens
        ' hide all three selector strips.
        If _plotInstance.EvaluationPlotType <> EvaluationPlotType.ResultGrid Then
            _curveNamesItemPreviousNext.HidePreviousNextButtons(True)
            _curveNameSelectBox.Enabled = False

            If _plotInstance.PlotSettings.IsFragmentScreen Then
                _curveNamesItemPreviousNext.Visible = False
                _cycleTypesItemPreviousNext.Visible = False
                _variableValuesItemPreviousNext.Visible = False
            End If

            Me.modalFormFooter.OkButtonText = "Finish"

            If Me.IsResultView Then
                SetChartCustomMenuVisible(_CUSTOM_MENU_CAPTION, False, _bchart)
                SetChartCustomMenuVisible(_CUSTOM_MENU_LABELS, False, _bchart)
            End If

            ' initialize the Ranking mode selection
            If RankingCutOff.RankingMode = RankingMode.Ranking Then
                _rankingRadioButton.Checked = True
            ElseIf RankingCutOff.RankingMode = RankingMode.CutOff Then
                _cutOffRadioButton.Checked = True
            End If
        End If

        ' A CleanScreen fragment plot loses the whole settings tab control. Other fragment screens
        ' keep it but lose the ranking/cut-off and fit pages, and they get the cut-off list
        ' instead.
        If _plotInstance.PlotSettings.IsFragmentScreen Then
            If _plotInstance.PlotSettings.EvaluationPlotType = EvaluationPlotType.CleanScreen Then
                _bottomPanel.Controls.Remove(_settingsTabControl)
            Else
                _settingsTabControl.Controls.Remove(_rankingCutOffTabPage)
                _settingsTabControl.Controls.Remove(_fitTabPage)
            End If
            InitializeCutOffListControl()
        End If

        ' A new context menu is built on every call and replaces the grid's current one, so
        ' repeated calls do not stack items on the same menu.
        _valueGridContextMenu = New ContextMenuStrip()
        AddGridCustomMenu(_valueGridContextMenu)
        _valueGridWrapper.AddCopyPasteMenu(_valueGridContextMenu, True, False, False, False, True)
        _valueGridControl.ContextMenuStrip = _valueGridContextMenu
    End Sub

    ''' <summary>
    ''' Sizes the bottom panel to fit the cut-off list after loading it with the selected curve
    ''' names and the current binding statistics.
    ''' </summary>
    Private Sub InitializeCutOffListControl()
        If _plotInstance.PlotSettings.IsFragmentScreen Then
            ' A Static local is set only on the first call for this window. For BindingLevelScreen
            ' it keeps the original bottom panel height, and for other types it keeps 0, so
            ' repeated calls do not keep adding to the panel's height. For example, a panel of 120
            ' and an ideal list height of 80 give 200, and a later ideal height of 60 gives 180,
            ' not 260.
            Static compHeight As Integer = If(_plotInstance.PlotSettings.EvaluationPlotType = EvaluationPlotType.BindingLevelScreen, _bottomPanel.Height, 0)
            _cutOffListControl.Initialize(_plotInstance.PlotSettings.SelectedCurveNames.OfType(Of String).ToList, _numericalFormat, IsResultView)
            UpdateCutOffListControl()
            _cutOffListControl.Height = _cutOffListControl.IdealHeight
            _bottomPanel.Height = compHeight + _cutOffListControl.Height
            _cutOffListControl.Visible = True
        End If
    End Sub

    Private Sub UpdateCutOffListControl()
        ' The statistics are recomputed for the curve that is currently visible, so this must run
        ' again whenever the visible curve or include states change.
        _cutOffListControl.UpdateInformation(_plotInstance.CalculateBindingStatistics(GetVisibleCurveName))
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of columnName among the checked value-grid columns. If nothing
    ''' matches, the loop ends without a Return and the Function yields Integer's default, 0.
    ''' </summary>
    Private Function GetColumnIndex(ByVal columnName As String) As Integer
        Dim i As Integer = 1
        For Each column As Object In _plotInstance.PlotSettings.ValueGridColumnListChecked
            If CStr(column) = columnName Then
                Return i
            End If
            i = i + 1
        Next
    End Function

    ''' <summary>
    ''' Sets the panels and radio buttons to match RankingCutOff.RankingMode, then draws ranking
    ''' lines or the cut-off line. Any mode that is neither Ranking nor CutOff is shown as None.
    ''' </summary>
    Friend Sub initializeRankingCutOff()
        If Me.RankingCutOff.RankingMode = RankingMode.Ranking Then
            ' initialize Ranking setting
            If Me.IsResultView Then
                _rankingPanel.Enabled = False
            End If

            _rankingRadioButton.Checked = True
            _rankingPanel.Visible = True
            _cutOffPanel.Visible = False
            UpdateRankingGrid()
            DrawRankingLines()
        Else
            If Me.RankingCutOff.RankingMode = RankingMode.CutOff Then
                'initialize CutOff setting
                _cutOffRadioButton.Checked = True
                _cutOffPanel.Visible = True
                _rankingPanel.Visible = False
                UpdateCutOff()

                ' Equals is used because the = operator is False for NaN even against NaN, while
                ' Double.Equals treats two NaNs as equal.
                If CurrentCutOff.Level.Equals(Double.NaN) Then
                    _cutOffLevelLabel.Text = "NA"
                Else
                    _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(Me._numericalFormat)
                End If

                ' In Manual mode the standard-deviation count is never shown, even when it has a
                ' value.
                If CurrentCutOff.CutOffMode = CutOffMode.Manual OrElse CurrentCutOff.NrOfStDev.Equals(Double.NaN) Then
                    _noStDevLabel.Text = "NA"
                Else
                    _noStDevLabel.Text = CurrentCutOff.NrOfStDev.ToString(Me._numericalFormat)
                End If
                DrawCutOFfLine()

                If CurrentCutOff.CutOffMode = CutOffMode.Automatic Then
                    _autoCutOffRadioButton.Checked = True
                Else
                    _manualCutOffRadioButton.Checked = True
                    _autoCutOffPanel.Enabled = False
                End If

                ' none orientation
            Else
                _noneRadioButton.Checked = True
                _rankingPanel.Visible = False
                _cutOffPanel.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the main panel and the previous/next strip around long operations.
    ''' </summary>
    Private Sub EnableControls(ByVal enableValue As Boolean)
        If enableValue Then
            ' Pending window messages are processed before the controls are enabled again.
            Application.DoEvents()
        End If
        _mainPanel.Enabled = enableValue
        _itemPreviousNextPanel.Enabled = enableValue
        ' When disabling, the panels are repainted at once so the greyed-out state shows while the
        ' UI thread stays busy with the work that follows.
        If Not enableValue Then
            _mainPanel.Refresh()
            _itemPreviousNextPanel.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the cut-off, the curve list, the grids, the chart and the adjustment info after a
    ''' data change.
    ''' </summary>
    Private Sub UpdateGUI()
        ' A hidden window only records that an update is owed in _pendingUpdate and leaves the
        ' chart and grids unchanged.
        If Not Me.Visible Then
            _pendingUpdate = True
            Exit Sub
        End If

        ' In CutOff mode the statistics are recomputed first, so the cut-off level and line
        ' reflect the new data before the grids and chart are redrawn. UpdateGridsAndChart then
        ' runs here and again below.
        If Me.RankingCutOff.RankingMode = RankingMode.CutOff Then
            Me.RankingCutOff.UpdateStatistics()
            Me.UpdateCutOff()
            Me.DrawCutOFfLine()
            Me.UpdateGridsAndChart()
        End If

        If _plotInstance.CurvesHaveBeenChanged Then
            Me.UpdateCurveSelectionBox()
        End If

        Me.UpdateGridsAndChart()
        ViewAdjustmentInfo()
    End Sub

#Region "ToolTipPlotWindow"
    Public Sub InitiateToolTipDelays()
        ' The delays are in milliseconds: the tip stays 5 s, appears after 1 s and reappears after
        ' 0.5 s.
        InitiateToolTipDelays(5000, 1000, 500)
    End Sub

    Public Sub InitiateToolTipDelays(ByVal autoPopDelay As Integer, ByVal initialDelay As Integer, ByVal reshowDelay As Integer)
        _tooltip.AutoPopDelay = autoPopDelay
        _tooltip.InitialDelay = initialDelay
        _tooltip.ReshowDelay = reshowDelay
    End Sub

    Public Sub removeTooltip()
        _tooltip.RemoveAll()
    End Sub
#End Region

#Region "Chart Custom Menu Methods"
    Private Sub ClearChartCustomMenu(ByVal chart As AxBchart)
        chart.CustomMenuClear()
    End Sub

    Private Shared Sub AddChartCustomMenuItem(ByVal menuItemText As String, ByVal menuItemId As Integer, ByVal addAtTop As Boolean, ByVal chart As AxBchart)
        chart.CustomMenuAdd(menuItemText, menuItemId, addAtTop)
    End Sub

    Private Shared Sub AddChartCustomMenuSeparator(ByVal menuItemId As Integer, ByVal addAtTop As Boolean, ByVal chart As AxBchart)
        chart.CustomMenuAdd("-", menuItemId, addAtTop)
    End Sub

    ''' <summary>
    ''' The flag is applied to the item's visibility, not to its enabled state, despite the
    ''' parameter's name.
    ''' </summary>
    Private Shared Sub SetChartCustomMenuVisible(ByVal menuItemId As Integer, ByVal enabled As Boolean, ByVal chart As AxBchart)
        chart.CustomMenuVisible(menuItemId) = enabled
    End Sub

    Private Sub SetChartCustomMenuEnabled(ByVal menuItemId As Integer, ByVal enabled As Boolean, ByVal chart As AxBchart)
        chart.CustomMenuEnabled(menuItemId) = enabled
    End Sub

    Private Shared Sub SetChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal checked As Boolean, ByVal chart As AxBchart)
        chart.CustomMenuChecked(menuItemId) = checked
    End Sub

    Private Shared Function IsChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal chart As AxBchart) As Boolean
        Return chart.CustomMenuChecked(menuItemId)
    End Function

#End Region

#Region "Grid Custom Menu Methods"

    ''' <summary>
    ''' The menu always offers Show Sensorgram(s). Include and Exclude Cycle(s) are added only
    ''' outside a result view, each followed by a separator.
    ''' </summary>
    Private Sub AddGridCustomMenu(ByRef theContexMenu As ContextMenuStrip)

        Dim ShowSensorgramGridMenuItem As New ToolStripMenuItem
        Dim IncludeCycleGridMenuItem As New ToolStripMenuItem
        Dim ExcludeCycleGridMenuItem As New ToolStripMenuItem

        ShowSensorgramGridMenuItem.Text = "Show Sensorgram(s)"
        IncludeCycleGridMenuItem.Text = "Include Cycle(s)"
        ExcludeCycleGridMenuItem.Text = "Exclude Cycle(s)"

        AddHandler ShowSensorgramGridMenuItem.Click, AddressOf ShowSensorgramGridMenuItem_Click
        theContexMenu.Items.Add(ShowSensorgramGridMenuItem)
        ' Adding the text "-" to a ContextMenuStrip creates a separator item rather than a
        ' clickable one.
        theContexMenu.Items.Add("-")

        If Not IsResultView Then

            AddHandler IncludeCycleGridMenuItem.Click, AddressOf IncludeCycleGridMenuItem_Click
            theContexMenu.Items.Add(IncludeCycleGridMenuItem)

            AddHandler ExcludeCycleGridMenuItem.Click, AddressOf ExcludeCycleGridMenuItem_Click
            theContexMenu.Items.Add(ExcludeCycleGridMenuItem)

            theContexMenu.Items.Add("-")

        End If

    End Sub

    Private Sub ShowSensorgramGridMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Acts on _selectedRowsTag, the rows selected in the value grid. Any failure is shown
            ' in the standard exception dialog instead of being passed on.
            _plotInstance.ShowSensorgram(Me, _selectedRowsTag)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the selected cycles as included, then refreshes the results that depend on include
    ''' states.
    ''' </summary>
    Private Sub IncludeCycleGridMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            With Me
                ' The inner Finally restores the cursor even on failure. The outer Finally enables
                ' the controls again even after the error dialog, so a failed call never leaves
                ' the window locked.
                Dim prevCursor As Cursor = .Cursor
                .Cursor = Cursors.WaitCursor
                Try
                    EnableControls(False)
                    _plotInstance.SetCurvesIncludeState(_selectedRowsTag, True)
                    ' Statistics are recomputed only when a ranking or cut-off is active. In None
                    ' mode nothing depends on them.
                    If Me.RankingCutOff.RankingMode <> RankingMode.None Then
                        Me.RankingCutOff.UpdateStatistics()
                    End If
                    If _plotInstance.PlotSettings.IsFragmentScreen Then
                        Me.UpdateCutOffListControl()
                    End If

                Finally
                    .Cursor = prevCursor
                End Try
            End With
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors IncludeCycleGridMenuItem_Click but passes False, so the selected cycles are excluded
    ''' and the same statistics and cut-off list are refreshed.
    ''' </summary>
    Private Sub ExcludeCycleGridMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            With Me
                Dim prevCursor As Cursor = .Cursor
                .Cursor = Cursors.WaitCursor
                Try
                    EnableControls(False)
                    _plotInstance.SetCurvesIncludeState(_selectedRowsTag, False)
                    If Me.RankingCutOff.RankingMode <> RankingMode.None Then
                        Me.RankingCutOff.UpdateStatistics()
                    End If
                    If _plotInstance.PlotSettings.IsFragmentScreen Then
                        Me.UpdateCutOffListControl()
                    End If
                Finally
                    .Cursor = prevCursor
                End Try
            End With
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            EnableControls(True)
        End Try
    End Sub

#End Region

#Region "Labels"

    ''' <summary>
    ''' LabelId picks which label slot the next two properties apply to, so it must be set before
    ''' the orientation and text.
    ''' </summary>
    Private Shared Sub SetChartLabel(ByVal position As LabelPosition, ByVal orientation As LabelOrientation, ByVal labelText As String, ByVal chart As AxBchart)
        chart.LabelId = position
        chart.LabelOrientation = orientation
        chart.LabelText = labelText
    End Sub

    ''' <summary>
    ''' The axis title is centred below the plot, and the unit sits at the bottom right.
    ''' </summary>
    Private Sub SetXAxisLabels(ByVal axisTitle As String, ByVal axisUnit As String)
        SetChartLabel(LabelPosition.CenterBottom, LabelOrientation.Horizontal, axisTitle, _bchart)
        SetChartLabel(LabelPosition.RightBottom, LabelOrientation.Horizontal, axisUnit, _bchart)
    End Sub

    ''' <summary>
    ''' The Y title runs bottom-up along the left edge, and its unit sits at the top left.
    ''' </summary>
    Private Sub SetYAxisLabels(ByVal axisTitle As String, ByVal axisUnit As String)
        SetChartLabel(LabelPosition.LeftCenter, LabelOrientation.VerticalBottomUp, axisTitle, _bchart)
        SetChartLabel(LabelPosition.LeftTop, LabelOrientation.Horizontal, axisUnit, _bchart)
    End Sub

    Private Sub SetTitleLabel(ByVal title As String)
        SetChartLabel(LabelPosition.CenterTop, LabelOrientation.Horizontal, title, _bchart)
    End Sub

#End Region

#Region "Chart and Curve Methods"

    ''' <summary>
    ''' Removes all curves, points and cursors from the chart. The first call that fails throws, and
    ''' the remaining removals are skipped.
    ''' </summary>
    Private Sub ClearChart()
        Dim errorCode As Integer = BChart5.cCrvDeleteAll(_bchart.lChart)
        If errorCode < 0 Then
            Throw New BChartException("cCrvDeleteAll", errorCode)
        End If

        errorCode = BChart5.cPointRemoveAll(_bchart.lChart)
        If errorCode < 0 Then
            Throw New BChartException("cPointRemoveAll", errorCode)
        End If

        ' make sure there are no cursors left
        errorCode = BChart5.cCursorDeleteAll(_bchart.lChart)
        If errorCode < 0 Then
            Throw New BChartException("cCursorDeleteAll", errorCode)
        End If

    End Sub

    ''' <summary>
    ''' Converts the given x/y coordinates into a chart point item through cPt2Point and writes the
    ''' result into the ByRef point.
    ''' </summary>
    Private Sub CoordinatesToPoint(ByVal xCoordinate As Integer, ByVal yCoordinate As Integer, ByRef point As IbcPointItem, ByVal chart As AxBchart)
        Dim errorCode As Integer = BChart5.cPt2Point(chart.lChart, xCoordinate, yCoordinate, point)
        If errorCode < 0 Then
            Throw New BChartException("cPt2Point", errorCode)
        End If
    End Sub


    Public Sub AddPointToChart(ByVal point As IbcPointItem)
        ' -> INPUT: point HAS TO BE IN THE CORRECT COORDINATES !
        ' -> if not, correct coordinates can be obtained through coordinatesToPoint(xCoordinate as integer,yCoordinate as integer, byref point as IbcPointItem, chart as bchart)

        Dim errorCode As Integer = BChart5.cPointAdd(_bchart.lChart, point)
        If errorCode < 0 Then
            Throw New BChartException("cPointAdd", errorCode)
        End If

        'now the point is in the chart, possibility to modify point.tag
    End Sub

    ''' <summary>
    ''' Creates a named curve that shows in the legend but is excluded from export. The marker is
    ''' set again after creation, and RGB drops the colour's alpha channel.
    ''' </summary>
    Private Function CreateLegendCurve(ByVal curveName As String, ByVal curveMarkerStyle As MarkerStyle, ByVal markerSize As Integer, ByVal curveLineStyle As LineStyle, ByVal lineWidth As Integer, ByVal markerColor As Color, ByVal chart As AxBchart) As Integer
        Dim curveHandle As Integer = BChart5.cCrvCreate(chart.lChart, curveName, curveMarkerStyle, markerSize, curveLineStyle, lineWidth, RGB(markerColor.R, markerColor.G, markerColor.B))
        If curveHandle < 0 Then
            Throw New BChartException("cCrvCreate", curveHandle)
        End If

        Dim errorCode As Integer = BChart5.cCrvSetMarker(chart.lChart, curveHandle, curveMarkerStyle, markerSize, RGB(markerColor.R, markerColor.G, markerColor.B))
        If errorCode < 0 Then
            Throw New BChartException("cCrvSetMarker", errorCode)
        End If

        ' CInt(True) is -1 in Visual Basic, and that is the value passed to the chart as true.
        errorCode = BChart5.cCrvShowInLegend(chart.lChart, curveHandle, CInt(True))
        If errorCode < 0 Then
            Throw New BChartException("cCrvShowInLegend", errorCode)
        End If

        errorCode = BChart5.cCrvSetAllowExport(chart.lChart, curveHandle, CInt(False))
        If errorCode < 0 Then
            Throw New BChartException("cCrvSetAllowExport", errorCode)
        End If

        Return curveHandle
    End Function

    ''' <summary>
    ''' Creates a curve from an expression with cCrvExprCreate over minValue to maxValue. Legend
    ''' visibility is set from showInLegend, and the handle is returned for later use.
    ''' </summary>
    Private Function CreateExpressionCurve(ByVal curveExpression As String, ByVal curveName As String, ByVal curveMarkerStyle As MarkerStyle, ByVal markerSize As Integer, ByVal curveLineStyle As LineStyle, ByVal lineWidth As Integer, ByVal minValue As Double, ByVal maxValue As Double, ByVal markerColor As Color, ByVal showInLegend As Boolean, ByVal chart As AxBchart) As Integer

        Dim curveHandle As Integer = BChart5.cCrvExprCreate(chart.lChart, curveName, curveExpression, minValue, maxValue, curveLineStyle, lineWidth, RGB(markerColor.R, markerColor.G, markerColor.B))
        If curveHandle < 0 Then
            Throw New BChartException("cCrvExprCreate", curveHandle)
        End If

        Dim errorCode As Integer = BChart5.cCrvShowInLegend(chart.lChart, curveHandle, CInt(showInLegend))
        If errorCode < 0 Then
            Throw New BChartException("cCrvShowInLegend", errorCode)
        End If
        Return curveHandle
    End Function

    ''' <summary>
    ''' Builds the chart title from the caption flags. The plot name gets an en dash and the visible
    ''' curve name when one exists, and the custom caption goes on a second line. For example,
    ''' "Plot1" with curve "Fc2" and caption "Run A" gives "Plot1 – Fc2" followed by "Run A" on the
    ''' next line.
    ''' </summary>
    Friend Sub UpdateChartName()
        If _plotInstance.PlotSettings.ShowCaption Then
            Dim curveName As String = GetVisibleCurveName()
            Dim curveNamePostFix As String = If(Not String.IsNullOrEmpty(curveName), " " & ChrW(8211) & " " & curveName, String.Empty)

            If _plotInstance.PlotSettings.ShowCustomCaption Then
                SetTitleLabel(_plotInstance.PlotSettings.PlotName & curveNamePostFix & Environment.NewLine & _plotInstance.PlotSettings.CustomCaption)
            Else
                SetTitleLabel(_plotInstance.PlotSettings.PlotName & curveNamePostFix)
            End If
        Else
            ' With the standard caption off, only the custom caption is shown, or an empty title
            ' that clears any earlier one.
            If _plotInstance.PlotSettings.ShowCustomCaption Then
                SetTitleLabel(_plotInstance.PlotSettings.CustomCaption)
            Else
                SetTitleLabel("")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a ranking level as a chart cursor placed at y = yValue, with x set to 0, and returns
    ''' the cursor handle so the line can be addressed later.
    ''' </summary>
    Private Function CreateRankingLine(ByVal yValue As Double, ByVal lineColor As Color) As Integer
        Dim cursorHandle As Integer = BChart5.cCursorCreate(_bchart.lChart, 2, RGB(lineColor.R, lineColor.G, lineColor.B))
        If cursorHandle < 0 Then
            Throw New BChartException("cCursorCreate", cursorHandle)
        End If

        Dim errorCode As Integer = BChart5.cCursorMove(_bchart.lChart, cursorHandle, 0, yValue)
        If errorCode < 0 Then
            Throw New BChartException("cCursorMove", errorCode)
        End If

        Return cursorHandle
    End Function

    Private Function CreateRankingLabel(ByVal rankingItem As Ranking, ByVal clr As Color, ByVal rankingLineHandle As Integer) As BchartLib.bcPointItem

        Dim rankingLabel As New BchartLib.bcPointItem
        ' The label stores the handle of its ranking line as invariant-culture text, which ties
        ' the text point to its cursor.
        rankingLabel.Tag = rankingLineHandle.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
        rankingLabel.Data.Label = rankingItem.Name
        rankingLabel.ItemData = 0
        ' The label is placed at the ranking level, so it lines up with the cursor line drawn by
        ' CreateRankingLine.
        rankingLabel.y = rankingItem.Level
        rankingLabel.LabelPlacement = CType(1, piLabelPlacement)
        rankingLabel.LabelOrientation = CType(0, piLabelOrientation)

        'Set Point Props
        rankingLabel.Data.Style.MarkerStyle = CType(0, psMarkerStyle)
        rankingLabel.Data.Style.FontColor = CUInt(RGB(clr.R, clr.G, clr.B))

        ' The point is added to the chart before it is returned, so the caller gets an item that
        ' is already shown.
        Dim errorCode As Integer = BChart5.cPointAdd(_bchart.lChart, rankingLabel)

        If errorCode < 0 Then
            Throw New BChartException("cPointAdd", errorCode)
        End If

        Return rankingLabel

    End Function

#End Region

    ''' <summary>
    ''' Internal method for use by a parent MDIForm. THE PLOTWINDOW SHOULD OWN ALL
    ''' RESPONSIBILTY FOR DOING 'DOMODAL' STUFF.
    ''' </summary>
    Friend Overloads Function DoModal(ByVal parentForm As Form) As DialogResult

        ' An MDI child cannot be shown with ShowDialog, so the window is detached from its MDI
        ' parent first.
        Me.MdiParent = Nothing
        Me.Icon = _plotInstance.Icon
        Me.Text = _plotInstance.Name

        Dim captionHeight As Integer = SystemInformation.CaptionHeight
        ' Note that we are working with the current screen here
        ' A Scenario we develop can mixed resolutions in a multimonitor setup, the
        ' screen we want the window to fit the best on might not be the current
        Dim scrArea As Rectangle = Screen.FromControl(parentForm).WorkingArea
        ' The window fills the working area of the parent's screen below one caption height. For
        ' example, a 1920x1040 area with a 23 px caption gives bounds of 0, 23, 1920, 1017.
        Me.SetDesktopBounds(0, captionHeight, scrArea.Width, scrArea.Height - captionHeight)
        ' FitValueGridPanelWidth must be called after setting the dimensions of the window, but
        ' before displaying it
        FitValueGridPanelWidth()
        ViewAdjustmentInfo()

        ' The toolbar adjustment buttons are enabled from the Y axis report point.
        ' ConfigureAccordingToPlotType below may disable them again for result views and grids.
        _mwAdjustmentButton.Enabled = AllowMWAdj(_plotInstance.PlotSettings.YAxisReportPointName)
        _captureAdjustmentButton.Enabled = AllowCaptureAdj(_plotInstance.PlotSettings.YAxisReportPointName)
        _adjustmentForControlsButton.Enabled = AllowAFC()

        AddRankingCutOffHandlers()


        ' For non-fragment cut-off plots with neither a standard-deviation count nor valid control
        ' statistics, defaults are first taken from the control sample series so the cut-off can
        ' be computed.
        If Me.RankingCutOff.RankingMode = RankingMode.CutOff AndAlso Not _plotInstance.PlotSettings.IsFragmentScreen Then
            If CurrentCutOff.NrOfStDev.Equals(Double.NaN) AndAlso
                Not CurrentCutOff.ControlSampleSeries.HasValidStatistics Then
                CurrentCutOff.SetDefaultFromControlSampleSeries()
            End If

            Me.UpdateCutOff()
        End If

        ' Data is refreshed before the configuration step, and menu check states are synced last,
        ' so they reflect the menu items that the configuration step has just created.
        _plotInstance_OnUpdateData()
        ConfigureAccordingToPlotType()
        SyncAdjustmentMenuItemCheckedStateWithDataModel()

        ' The window is sized to the screen above; scaling it to the font (Mono's base font is wider
        ' than the designer's) would widen it past the screen.
        Me.AutoScale = False
        Return MyBase.ShowDialog(parentForm)
    End Function

    ''' <summary>
    ''' The ranking and cut-off controls' handlers: attached by DoModal, and by the first show of a QC plot's window,
    ''' which is shown without DoModal.
    ''' </summary>
    Private Sub AddRankingCutOffHandlers()
        ' Caches the settings' RankingCutOff in _rankingCutOff. Each AddHandler adds a separate
        ' subscription, so calling this a second time would run every handler twice per event.
        _rankingCutOff = _plotInstance.PlotSettings.RankingCutOff
        AddHandler _rankingCutOff.UpdatedRankingMode, AddressOf OnRankingCutOff_UpdatedRankingMode

        AddHandler _noneRadioButton.CheckedChanged, AddressOf OnNoneRadioButton_CheckedChanged
        AddHandler _rankingRadioButton.CheckedChanged, AddressOf OnRankingRadioButton_CheckedChanged
        AddHandler _cutOffRadioButton.CheckedChanged, AddressOf OnCutOffRadioButton_CheckedChanged
        AddHandler _autoCutOffRadioButton.CheckedChanged, AddressOf OnAutoCutOffRadioButton_CheckedChanged
        AddHandler _manualCutOffRadioButton.CheckedChanged, AddressOf OnManualCutOffRadioButton_CheckedChanged
        AddHandler _cutOffControlSamplesComboBox.SelectedIndexChanged, AddressOf OnCutOffControlSamplesComboBox_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Reloads the available curves for the current X/Y report points, drops selected names that no
    ''' longer exist, and refills the curve-name selector.
    ''' </summary>
    Friend Sub UpdateCurveSelectionBox()
        Dim currentCurveTypes As Dictionary(Of String, Object)
        Dim selection As New DataSelection()
        Dim currentCurveType As CurveType
        Dim selectedCurveNamesToRemove As StringCollection = New StringCollection()
        Dim curveName As String

        'Get all available suitable sensorgrams
        selection.AddReportPoint(_plotInstance.PlotSettings.YAxisReportPointName)
        selection.AddReportPoint(_plotInstance.PlotSettings.XAxisReportPointName)
        _plotInstance.PlotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(_plotInstance, selection, False)
        _curveNameSelectBox.ClearItems()

        'Remove the curve names that has been deleted from Selected curve names list
        For Each selectedCurveName As String In _plotInstance.PlotSettings.SelectedCurveNames
            If Not _plotInstance.PlotSettings.AvailableCurveNames.Contains(selectedCurveName) Then
                selectedCurveNamesToRemove.Add(selectedCurveName)
            End If
        Next

        ' Removal is deferred to this second loop because changing SelectedCurveNames while
        ' enumerating it would end the For Each with an exception.
        If selectedCurveNamesToRemove.Count > 0 Then
            For Each selectedCurveName As String In selectedCurveNamesToRemove
                _plotInstance.PlotSettings.SelectedCurveNames.Remove(selectedCurveName)
            Next
        End If

        'Populate the combobox of curve names in the Plots window with the new added curve names
        For Each curveName In _plotInstance.PlotSettings.AvailableCurveNames
            ' When curve-type filters exist, only curves whose type name is in FilteredCurveTypes
            ' are listed. With no filters, every available curve is listed.
            If _plotInstance.PlotSettings.FilteredCurveTypes.Count > 0 Then
                currentCurveType = _plotInstance.DataReader.GetCurveTypeFromCurveName(curveName)
                If _plotInstance.PlotSettings.FilteredCurveTypes.Contains(currentCurveType.ToString) Then
                    currentCurveTypes = New Dictionary(Of String, Object)()
                    ' Each selector item is a dictionary with a single "Curve Name" key that holds
                    ' the curve's name.
                    currentCurveTypes.Add("Curve Name", curveName)
                    _curveNameSelectBox.AddItem(currentCurveTypes)
                End If
            Else
                currentCurveTypes = New Dictionary(Of String, Object)()
                currentCurveTypes.Add("Curve Name", curveName)
                _curveNameSelectBox.AddItem(currentCurveTypes)
            End If
        Next

    End Sub
#End Region

End Class
