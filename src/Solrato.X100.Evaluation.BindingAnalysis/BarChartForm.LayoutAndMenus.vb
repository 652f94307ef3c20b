' Configures the bar chart control, sizes the curve, report point and cycle grids to their panes,
' and rebuilds the Group By and Color By submenus each time the Tools menu opens. The settings
' object of _barChartInstance is the shared state: menu clicks write GroupBy, ColorBy or
' ShowColumnLabels into it and then call UpdateSettingsAndChart, and the grid sizing reads ColorBy
' back to decide which color column to show. Form events drive the layout, with _duringResize
' holding back grid sizing during a resize drag until ResizeEnd. Data updates that arrive while
' the form is hidden are deferred through _pendingUpdate and replayed when the instance raises
' OnShow.
Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Syncfusion.Windows.Forms.Chart

Partial Friend Class BarChartForm
    Inherits EvaluationManagement.MDIChildBaseForm

#Region "Private variables"
    ' data readers

    ' chart objects

    Private Const _REPORT_POINT As String = "Report Point"

#End Region

#Region "Chart initialization"

    ''' <summary>
    ''' All settings sit between BeginUpdate and EndUpdate so the chart redraws once at the end
    ''' rather than after each property change.
    ''' </summary>
    Private Sub InitializeChart()
        _barChart.BeginUpdate()

        _barChart.Text = _barChartInstance.Settings.BarChartName
        _barChart.Palette = ChartColorPalette.Custom
        ' Same array that GetNextColor cycles through, so the palette and colors handed out by
        ' GetNextColor come from one list.
        _barChart.Model.ColorModel.CustomColors = _colors
        _barChart.Palette = ChartColorPalette.Custom
        _barChart.BackColor = System.Drawing.Color.White
        _barChart.ChartInterior = New Syncfusion.Drawing.BrushInfo(New Syncfusion.Drawing.BrushInfo( _
            Syncfusion.Drawing.GradientStyle.None, Color.White, Color.White))
        _barChart.BackInterior = New Syncfusion.Drawing.BrushInfo(New Syncfusion.Drawing.BrushInfo( _
            Syncfusion.Drawing.GradientStyle.None, Color.White, Color.White))
        _barChart.ChartArea.BackInterior = New Syncfusion.Drawing.BrushInfo(New Syncfusion.Drawing.BrushInfo( _
            Syncfusion.Drawing.GradientStyle.None, Color.White, Color.White))
        _barChart.PrimaryXAxis.DrawGrid = False
        _barChart.PrimaryXAxis.TickLabelsDrawingMode = ChartAxisTickLabelDrawingMode.BothUserAndAutomaticMode

        ' The Y axis uses an explicitly set range instead of one computed from the data.
        _barChart.PrimaryYAxis.RangeType = ChartAxisRangeType.Set
        Dim axis As ChartAxis
        ' Every axis, not just the two primary ones, drops labels that would be cut off at the
        ' axis ends.
        For Each axis In _barChart.Axes
            axis.HidePartialLabels = True
        Next
        _barChart.Legend.Hide()
        _barChart.EnableXZooming = True
        _barChart.EnableYZooming = True

        ' Zooming stays enabled while the zoom scrollbars are hidden.
        _barChart.GetVScrollBar(_barChart.PrimaryYAxis).Visible = False
        _barChart.GetHScrollBar(_barChart.PrimaryXAxis).Visible = False

        _barChart.ColumnWidthMode = ChartColumnWidthMode.DefaultWidthMode
        _barChart.ColumnDrawMode = ChartColumnDrawMode.PlaneMode
        _barChart.Spacing = 15
        _barChart.ShowToolTips = True

        ' A new context menu is created and filled by AddChartCustomMenu each time the chart is
        ' initialized.
        Dim chartMenu As New ContextMenu
        AddChartCustomMenu(chartMenu)
        _barChart.ContextMenu = chartMenu
        _barChart.EndUpdate()
    End Sub

#End Region

#Region "Read table"

    ''' <summary>
    ''' Gives the color column a fixed 40 pixels and stretches the curve column over the rest.
    ''' Example: a 300 pixel grid with a visible 17 pixel scrollbar gives 300 - 17 - 40 = 243 for
    ''' the curve column.
    ''' </summary>
    Private Sub ResizeCurveGrid()
        Dim scrollBarWidth As Integer
        ' The scrollbar width is subtracted only while it is showing, so the stretched column fits
        ' inside the visible area.
        If _curveGrid.VScroll Then
            scrollBarWidth = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        Else
            scrollBarWidth = 0
        End If

        ' The color column appears only when the chart is colored by curve.
        If _barChartInstance.Settings.ColorBy = ColorBy.Curve Then
            ShowColumn(_curveWrapper, _COLOR_COL)
        Else
            HideColumn(_curveWrapper, _COLOR_COL)
        End If

        _curveGrid.ColWidths(_COLOR_COL) = 40
        _curveGrid.ColWidths(_CURVE_COL) = _curveGrid.Width - scrollBarWidth - _curveGrid.ColWidths(_COLOR_COL)

    End Sub

    ''' <summary>
    ''' Follows the same scheme as ResizeCurveGrid, with the color column shown only when coloring
    ''' by report point.
    ''' </summary>
    Private Sub ResizeReportPointGrid()
        Dim scrollBarWidth As Integer
        If _reportPointGrid.VScroll Then
            scrollBarWidth = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        Else
            scrollBarWidth = 0
        End If

        If _barChartInstance.Settings.ColorBy = ColorBy.ReportPoint Then
            ShowColumn(_reportPointWrapper, _COLOR_COL)
        Else
            HideColumn(_reportPointWrapper, _COLOR_COL)
        End If

        _reportPointGrid.ColWidths(_COLOR_COL) = 40
        _reportPointGrid.ColWidths(_REPORT_POINT_COL) = _reportPointGrid.Width - scrollBarWidth - _reportPointGrid.ColWidths(_COLOR_COL)
    End Sub

    ''' <summary>
    ''' Sets fixed widths for the cycle, purpose, file and color columns, gives each concentration
    ''' column at least 80 pixels, then lets the sample column fill what is left or turns on
    ''' horizontal scrolling when its content needs more. Example: width 600, scrollbar 17 and two
    ''' files give 600 - 17 - 50 - 90 - 30 - 40 = 373; with concentration columns totalling 240, 133
    ''' remains, so a sample column needing 110 is widened to 133.
    ''' </summary>
    Private Sub ResizeCycleGrid()
        Dim scrollBarWidth As Integer
        If _cycleGrid.VScroll Then
            scrollBarWidth = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        Else
            scrollBarWidth = 0
        End If

        ' With fewer than two result files the file column is given zero width and hidden, so it
        ' takes nothing from the space left for the sample column.
        If _dataReader.NumberOfResultFiles < 2 Then
            _cycleGrid.ColWidths(_FILE_COL) = 0
            HideColumn(_cyclegridWrapper, _FILE_COL)
        Else
            _cycleGrid.ColWidths(_FILE_COL) = 30
        End If

        ' These six modes are the ones that color per cycle row; Curve and Report Point keep the
        ' cycle grid's color column hidden.
        If _barChartInstance.Settings.ColorBy = ColorBy.Cycle _
            Or _barChartInstance.Settings.ColorBy = ColorBy.File _
            Or _barChartInstance.Settings.ColorBy = ColorBy.FileAndCycle _
            Or _barChartInstance.Settings.ColorBy = ColorBy.SampleName _
            Or _barChartInstance.Settings.ColorBy = ColorBy.Conc _
            Or _barChartInstance.Settings.ColorBy = ColorBy.AssayStepPurpose Then
            ShowColumn(_cyclegridWrapper, _COLOR_COL)
        Else
            HideColumn(_cyclegridWrapper, _COLOR_COL)
        End If

        _cycleGrid.ColWidths(_CYCLE_COL) = 50
        _cycleGrid.ColWidths(_CYCLE_PURPOSE_COL) = 90
        _cycleGrid.ColWidths(_COLOR_COL) = 40

        ' Space left for the sample and concentration columns after the fixed columns and any
        ' visible vertical scrollbar.
        Dim stubcolAndVScrollWidth As Integer = _cycleGrid.Width - scrollBarWidth - _
            _cycleGrid.ColWidths(_CYCLE_COL) - _
            _cycleGrid.ColWidths(_CYCLE_PURPOSE_COL) - _
            _cycleGrid.ColWidths(_FILE_COL) - _
            _cycleGrid.ColWidths(_COLOR_COL)

        _cycleGrid.BeginUpdate()

        Dim concCellTotWidth As Integer = 0
        Dim firstConcColIndex As Integer
        ' When the conc column exists its width counts toward the concentration total, and the
        ' extra concentration columns start one grid column later, at 7 instead of 6.
        If _barChartInstance.Settings.HasConcColumn Then
            concCellTotWidth = _cycleGrid.ColWidths(_CONC_COL)
            firstConcColIndex = 7
        Else
            firstConcColIndex = 6
        End If

        If Not _cycleTableConcColumns Is Nothing Then
            For concColIndex As Integer = firstConcColIndex To (firstConcColIndex + _cycleTableConcColumns.Count - 1)
                ' Narrower columns are widened to 80; wider ones keep their current width.
                _cycleGrid.ColWidths(concColIndex) = System.Math.Max(80, _cycleGrid.ColWidths(concColIndex))
                concCellTotWidth += _cycleGrid.ColWidths(concColIndex)
            Next
        End If


        ' Sizes the sample column to its content across all rows, giving the width needed for the
        ' fit test below.
        _cyclegridWrapper.ResizeColumnsToFitContents(0, _SAMPLE_COL, _
            _cycleGrid.RowCount, _SAMPLE_COL, True, True)


        ' make the name column fill the available area
        If (stubcolAndVScrollWidth - concCellTotWidth) < _cycleGrid.ColWidths(_SAMPLE_COL) Then
            ' The content is wider than the remaining space, so the sample column keeps its
            ' content width and the grid scrolls horizontally.
            _cycleGrid.HScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Enabled
        Else
            ' Otherwise the sample column absorbs all leftover space and horizontal scrolling is
            ' turned off.
            _cycleGrid.ColWidths(_SAMPLE_COL) = stubcolAndVScrollWidth - concCellTotWidth
            _cycleGrid.HScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Disabled
        End If

        _cycleGrid.EndUpdate()

        ' Adapt row heights to actual contents
        _cycleGrid.RowHeights.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Row(0))
    End Sub

#End Region

#Region "Tools Menu Click"

    ''' <summary>
    ''' Rebuilds both submenus on every opening because the available options depend on
    ''' MultipleFiles and HasConcColumn, which can change. The checked item is cloned before the
    ''' list is cleared and put back at its place in the new list; if nothing was checked, the item
    ''' matching the stored setting is checked instead.
    ''' </summary>
    Private Sub ToolsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Group by Menu
        Dim tempGroupByMenuItem As New MenuItem
        Dim newMenuItem As MenuItem
        Dim groupByActions As New ArrayList
        Dim groupByText As String = ""
        Try
            ' The check follows the stored setting, which a loaded method may have switched on.
            _showColumnLabelsMenuItem.Checked = _barChartInstance.Settings.ShowColumnLabels
            ' The order added here is the order shown in the menu; the file-based options exist
            ' only when several result files are loaded.
            groupByActions.Add("Curve")
            If _barChartInstance.MultipleFiles Then
                groupByActions.Add("File")
                groupByActions.Add("File and Cycle")
            End If
            groupByActions.Add("Cycle")
            groupByActions.Add(_REPORT_POINT)
            groupByActions.Add("Sample Name")
            ' Gives the menu text for the stored setting; it is used only when no item was checked
            ' before the rebuild.
            Select Case _barChartInstance.Settings.GroupBy
                Case GroupBy.Curve
                    groupByText = "Curve"
                Case GroupBy.File
                    groupByText = "File"
                Case GroupBy.FileAndCycle
                    groupByText = "File and Cycle"
                Case GroupBy.Cycle
                    groupByText = "Cycle"
                Case GroupBy.ReportPoint
                    groupByText = _REPORT_POINT
                Case GroupBy.SampleName
                    groupByText = "Sample Name"
            End Select

            ' first take the selected item to top
            If _groupByMenuItem.MenuItems.Count > 0 Then
                ' If several items were checked, the last one found is kept.
                For Each item As MenuItem In _groupByMenuItem.MenuItems
                    If item.Checked Then
                        tempGroupByMenuItem = item.CloneMenu
                    End If
                Next
            End If

            ' Clearing drops every previous item, so each action is re-added and gets its handler
            ' attached below.
            _groupByMenuItem.MenuItems.Clear()

            For Each action As String In groupByActions
                ' The clone takes the place of a freshly built item with the same text and is
                ' marked checked again. If its text is not among the current actions, it is not
                ' re-added.
                If action = tempGroupByMenuItem.Text Then
                    _groupByMenuItem.MenuItems.Add(tempGroupByMenuItem)
                    tempGroupByMenuItem.Checked = True
                    AddHandler tempGroupByMenuItem.Click, AddressOf GroupByMenu_Click
                Else
                    newMenuItem = New MenuItem
                    newMenuItem.Text = action
                    _groupByMenuItem.MenuItems.Add(newMenuItem)
                    AddHandler newMenuItem.Click, AddressOf GroupByMenu_Click
                End If
            Next

            ' An empty clone text means no item was checked, as on the first opening; the
            ' checkmark then follows the stored setting.
            If tempGroupByMenuItem.Text = "" Then
                For Each item As MenuItem In _groupByMenuItem.MenuItems
                    If item.Text = groupByText Then
                        item.Checked = True
                    End If
                Next
            End If

            ' --------------------------------------------------------------------------

            ' Color By Menu
            Dim colorByTemp As New MenuItem
            ' Built with the same scheme as Group By; Concentration appears only with a conc
            ' column, and Cycle Purpose appears regardless.
            Dim colorByActions As New ArrayList
            Dim colorByText As String = ""

            colorByActions.Add("Curve")
            If _barChartInstance.MultipleFiles Then
                colorByActions.Add("File")
                colorByActions.Add("File and Cycle")
            End If
            colorByActions.Add("Cycle")
            colorByActions.Add(_REPORT_POINT)
            colorByActions.Add("Sample Name")
            If _barChartInstance.Settings.HasConcColumn Then
                colorByActions.Add("Concentration")
            End If
            colorByActions.Add("Cycle Purpose")

            ' Gives the menu text for the stored color setting, used only when no item was checked
            ' before the rebuild.
            Select Case _barChartInstance.Settings.ColorBy
                Case ColorBy.Curve
                    colorByText = "Curve"
                Case ColorBy.FileAndCycle
                    colorByText = "File and Cycle"
                Case ColorBy.File
                    colorByText = "File"
                Case ColorBy.Cycle
                    colorByText = "Cycle"
                Case ColorBy.ReportPoint
                    colorByText = _REPORT_POINT
                Case ColorBy.SampleName
                    colorByText = "Sample Name"
                Case ColorBy.Conc
                    colorByText = "Concentration"
                Case ColorBy.AssayStepPurpose
                    colorByText = "Cycle Purpose"
            End Select

            ' first take the selected item to top
            If _colorByMenuItem.MenuItems.Count > 0 Then
                For Each item As MenuItem In _colorByMenuItem.MenuItems
                    If item.Checked Then
                        colorByTemp = item.CloneMenu
                    End If
                Next
            End If

            _colorByMenuItem.MenuItems.Clear()

            For Each action As String In colorByActions
                If action = colorByTemp.Text Then
                    _colorByMenuItem.MenuItems.Add(colorByTemp)
                    colorByTemp.Checked = True
                    AddHandler colorByTemp.Click, AddressOf ColorByMenu_Click
                Else
                    newMenuItem = New MenuItem
                    newMenuItem.Text = action
                    _colorByMenuItem.MenuItems.Add(newMenuItem)
                    AddHandler newMenuItem.Click, AddressOf ColorByMenu_Click
                End If
            Next

            ' Fallback for when no Color By item was checked before the rebuild.
            If colorByTemp.Text = "" Then
                For Each item As MenuItem In _colorByMenuItem.MenuItems
                    If item.Text = colorByText Then
                        item.Checked = True
                    End If
                Next
            End If


        Catch ex As Exception
            ' Errors are shown in a dialog instead of propagating out of the menu event.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the checkmark to the clicked item, maps its text to a GroupBy value and redraws
    ''' through UpdateSettingsAndChart. The strings compared here must match those added in
    ''' ToolsMenu_Click, or the setting is left unchanged.
    ''' </summary>
    Private Sub GroupByMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim clickedItem As MenuItem
        Try
            With Cursor
                .Current = Cursors.WaitCursor
                If _groupByMenuItem.MenuItems.Count > 0 Then
                    For Each menuItem1 As MenuItem In _groupByMenuItem.MenuItems
                        If menuItem1.Checked Then
                            menuItem1.Checked = False
                        End If
                    Next
                End If
                ' The sender is cast to MenuItem; ToolsMenu_Click attaches this handler to the
                ' Group By submenu items.
                clickedItem = CType(sender, MenuItem)
                clickedItem.Checked = True

                If clickedItem.Text = "Curve" Then
                    _barChartInstance.Settings.GroupBy = GroupBy.Curve
                ElseIf clickedItem.Text = "File and Cycle" Then
                    _barChartInstance.Settings.GroupBy = GroupBy.FileAndCycle
                ElseIf clickedItem.Text = "File" Then
                    _barChartInstance.Settings.GroupBy = GroupBy.File
                ElseIf clickedItem.Text = "Cycle" Then
                    _barChartInstance.Settings.GroupBy = GroupBy.Cycle
                ElseIf clickedItem.Text = _REPORT_POINT Then
                    _barChartInstance.Settings.GroupBy = GroupBy.ReportPoint
                ElseIf clickedItem.Text = "Sample Name" Then
                    _barChartInstance.Settings.GroupBy = GroupBy.SampleName
                End If
                UpdateSettingsAndChart()
                .Current = Cursors.Default
            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Color By like Group By, but the cycle-level modes also refill the cycle grid before
    ''' the chart update. Those are the same modes for which ResizeCycleGrid shows the cycle grid's
    ''' color column; Curve and Report Point do not refill it.
    ''' </summary>
    Private Sub ColorByMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim clickedItem As MenuItem
        Try
            With Cursor
                .Current = Cursors.WaitCursor
                If _colorByMenuItem.MenuItems.Count > 0 Then
                    For Each menuItem1 As MenuItem In _colorByMenuItem.MenuItems
                        If menuItem1.Checked Then
                            menuItem1.Checked = False
                        End If
                    Next
                End If
                clickedItem = CType(sender, MenuItem)
                clickedItem.Checked = True

                If clickedItem.Text = "Curve" Then
                    _barChartInstance.Settings.ColorBy = ColorBy.Curve
                ElseIf clickedItem.Text = "File and Cycle" Then
                    _barChartInstance.Settings.ColorBy = ColorBy.FileAndCycle
                    FillCycleGrid(False)
                ElseIf clickedItem.Text = "File" Then
                    _barChartInstance.Settings.ColorBy = ColorBy.File
                    FillCycleGrid(False)
                ElseIf clickedItem.Text = "Cycle" Then
                    _barChartInstance.Settings.ColorBy = ColorBy.Cycle
                    FillCycleGrid(False)
                ElseIf clickedItem.Text = _REPORT_POINT Then
                    _barChartInstance.Settings.ColorBy = ColorBy.ReportPoint
                ElseIf clickedItem.Text = "Sample Name" Then
                    _barChartInstance.Settings.ColorBy = ColorBy.SampleName
                    FillCycleGrid(False)
                ElseIf clickedItem.Text = "Concentration" Then
                    _barChartInstance.Settings.ColorBy = ColorBy.Conc
                    FillCycleGrid(False)
                ElseIf clickedItem.Text = "Cycle Purpose" Then
                    _barChartInstance.Settings.ColorBy = ColorBy.AssayStepPurpose
                    FillCycleGrid(False)
                End If
                UpdateSettingsAndChart()
                .Current = Cursors.Default
            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the checkmark and the stored setting together, so the two stay equal, then redraws.
    ''' </summary>
    Private Sub ShowColumnLabelsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            With Cursor
                .Current = Cursors.WaitCursor
                If _showColumnLabelsMenuItem.Checked Then
                    _showColumnLabelsMenuItem.Checked = False
                    _barChartInstance.Settings.ShowColumnLabels = False
                Else
                    _showColumnLabelsMenuItem.Checked = True
                    _barChartInstance.Settings.ShowColumnLabels = True
                End If
                UpdateSettingsAndChart()
                .Current = Cursors.Default
            End With
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Grid sizing is skipped while a drag resize is in progress, while the form is hidden or while
    ''' it is being disposed; ResizeEnd then sizes the grid once.
    ''' </summary>
    Private Sub BindingAnalysisForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Try
            If Not _duringResize AndAlso Visible AndAlso Not DirectCast(sender, System.Windows.Forms.Control).Disposing Then
                ResizeCycleGrid()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub BindingAnalysisForm_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin
        Try
            ' Set at the start of a drag so the Resize handler leaves the grid alone until
            ' ResizeEnd.
            _duringResize = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does the one deferred layout after a drag, then lets later Resize events size the grid
    ''' again.
    ''' </summary>
    Private Sub BindingAnalysisForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        Try
            If Visible Then
                ResizeCycleGrid()
            End If
            _duringResize = False
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moving the splitter changes the cycle grid's width, so its columns are fitted again.
    ''' </summary>
    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        Try
            If Me.Visible Then
                ResizeCycleGrid()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches the form to the given MDI parent, takes its icon and title from the instance, shows
    ''' it and opens the help topic.
    ''' </summary>
    Private Sub _barChartInstance_OnShow(ByVal mdiParentForm As System.Windows.Forms.Form) Handles _barChartInstance.OnShow
        Try
            MdiParent = mdiParentForm
            Icon = _barChartInstance.Icon
            Me.Text = _barChartInstance.Name
            Show()
            Focus()
            _barChartInstance.ShowHelpTopic(Me, Global.Solrato.X100.Evaluation.BindingAnalysis.HelpTopic.Binding_Analysis, "gs_bindinganalysis", False)
            ' The replay comes after Show because OnUpdateData checks Visible and, on a hidden
            ' form, would only set the flag again.
            If _pendingUpdate Then
                _pendingUpdate = False
                _barChartInstance_OnUpdateData()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The instance asks the form to close through this event.
    ''' </summary>
    Private Sub _barChartInstance_OnCloseWindow() Handles _barChartInstance.OnCloseWindow
        Try
            Close()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ' This method implements the actions needed when the underlying BindingAnalysisInstance needs to update its data.
    Private Sub _barChartInstance_OnUpdateData() Handles _barChartInstance.OnUpdateData
        ' A hidden form only records the update; a visible one refills just the grids whose change
        ' flags are set and then updates the chart.
        Try
            If Not Me.Visible Then
                _pendingUpdate = True
            Else
                If _barChartInstance.CurvesHaveBeenChanged Then
                    ' Each flag is cleared only after its fill succeeds, so an exception leaves it
                    ' set and the next update fills that grid again.
                    FillCurveGrid(True)
                    _barChartInstance.CurvesHaveBeenChanged = False
                End If
                If _barChartInstance.CyclesHaveBeenChanged Then
                    FillCycleGrid(True)
                    _barChartInstance.CyclesHaveBeenChanged = False
                End If
                If _barChartInstance.ReportPointsHaveBeenChanged Then
                    FillReportPointGrid(True)
                    _barChartInstance.ReportPointsHaveBeenChanged = False
                End If
                UpdateSettingsAndChart()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the name of the first report point, from any curve of a sample cycle, that is valid,
    ''' has a valid relative response and lies inside a sample injection. The end bound is
    ''' DissociationEndTime when valid, else StopTime; if neither is valid the injection is skipped.
    ''' Example: start 100 and dissociation end 400 accept a point at 250 but not one at 450.
    ''' Returns "" when nothing matches.
    ''' </summary>
    Private Function GetFirstReportPointInSampleInjection() As String
        Dim ds As New DataSelection
        ' File numbers run from 1 to NumberOfResultFiles.
        For fileNumber As Integer = 1 To _dataReader.NumberOfResultFiles
            ds.AddFileNumber(fileNumber)
        Next
        ds.AddCycleASP(CycleASP.SampleCycle)
        For Each cycle As CycleItem In _dataReader.GetCycles(ds)
            For Each iitem As InjectionItem In cycle.Injections
                ' Sample injections are recognised here by the name prefix.
                If iitem.Name.StartsWith("Sample") Then
                    For Each reportPoint As ReportPointItem In cycle.Curves.AnyCurve.ReportPoints
                        ' rp between start time and stopTime
                        If reportPoint.IsValid AndAlso reportPoint.IsRelativeResponseValid Then
                            If iitem.IsDissociationEndTimeValid Then
                                ' Both bounds are inclusive, so a point at exactly the start or
                                ' end time qualifies.
                                If reportPoint.Time >= iitem.StartTime And reportPoint.Time <= iitem.DissociationEndTime Then
                                    Return reportPoint.Name
                                End If
                            ElseIf iitem.IsStopTimeValid Then
                                If reportPoint.Time >= iitem.StartTime And reportPoint.Time <= iitem.StopTime Then
                                    Return reportPoint.Name
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Hands out colors round-robin: it returns the color at the counter, then advances it and
    ''' wraps to 0 after the last entry. Example: with 5 colors, index 4 is returned and the counter
    ''' resets to 0. Needs a non-empty _colors array and a counter within its bounds.
    ''' </summary>
    Public Function GetNextColor() As System.Drawing.Color
        Dim nextColor As Color = _colors(_colorIndexCounter)
        If _colorIndexCounter >= _colors.Length - 1 Then
            _colorIndexCounter = 0
        Else
            _colorIndexCounter += 1
        End If

        Return nextColor
    End Function

    ''' <summary>
    ''' Collects the distinct names of report points falling inside [StartTime, StopTime] of any
    ''' sample injection in any cycle, in the order first seen. Unlike
    ''' GetFirstReportPointInSampleInjection, it selects injections by Type rather than by name and
    ''' checks neither report point validity nor dissociation end times.
    ''' </summary>
    Private Function ReportPoints() As List(Of String)
        Dim reportPointNames As New List(Of String)

        For Each cycle As CycleItem In _dataReader.Cycles
            For Each iitem As InjectionItem In cycle.Injections
                If iitem.Type = InjectionType.SampleInjection Then
                    Dim startTime As Double = iitem.StartTime
                    Dim stopTime As Double = iitem.StopTime

                    For Each reportPoint As ReportPointItem In cycle.Curves.AnyCurve.ReportPoints
                        If reportPoint.Time >= startTime And reportPoint.Time <= stopTime Then
                            ' Duplicates across cycles and injections are dropped so each name
                            ' appears once.
                            If Not reportPointNames.Contains(reportPoint.Name) Then
                                reportPointNames.Add(reportPoint.Name)
                            End If
                        End If
                    Next
                End If
            Next
        Next

        Return reportPointNames
    End Function

    ''' <summary>
    ''' Places the given title at the top of the bar chart.
    ''' </summary>
    Private Sub SetTitleLabel(ByVal title As String)
        SetChartLabel(ChartTextPosition.Top, title, _barChart)
    End Sub

#End Region

End Class
