' Handles the plot window's ranking and cut-off buttons, its report point adjustments (blank
' subtraction, MW, capture, adjustment for controls, median filtering), its previous/next
' selection of curves, cycle types and variable values, and its report printing. Each adjustment
' runs through the same refresh sequence once a settings form is accepted or a toggle changes
' something: reset ranking or cut off, refresh the numerical format where needed, show the
' adjustment info, and redraw through UpdateGridsAndChart. Selection changes are compared against
' cached copies (_selectedCurves, _selectedCycles, _selectedVariablesValues) so that a dropdown
' redraws only when the selection really changed. Print picks work by report section name and
' hands off to the shared PrintChart, PrintValueGrid and PrintCurveFittingParameters helpers.
' PrintValueGrid temporarily changes a grid's selections and frozen rows and columns, then puts
' them back.
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.S200.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.S200.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement

Partial Friend Class PlotWindow
    Inherits Evaluation.EvaluationManagement.MDIChildBaseForm

#Region "ranking and cut off"

    ''' <summary>
    ''' Builds the automatic ranking from the control sample series and then redraws the ranking
    ''' grid, the ranking lines and the main grids and chart, in that order.
    ''' </summary>
    Private Sub OnCreateDefaultRankingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _createDefaultRankingButton.Click

        Dim controlSampleSeries As IEnumerable(Of ControlSampleSeries) = RankingCutOff.ControlSamplesTable.Values
        ' Single.Equals treats NaN as equal to NaN, unlike the = operator, so this counts only the
        ' series that have a numeric average response. When there are no such series, a message is
        ' shown and the ranking is left untouched.
        If controlSampleSeries.Where(Function(cs) Not cs.AverageResponse.Equals(Single.NaN)).Select(Function(cs) cs).Count() <= 0 Then
            Util.EvalMessageBox("No valid control sample series are available.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            RankingCutOff.CreateAutomaticRanking()
            UpdateRankingGrid()
            DrawRankingLines()
            UpdateGridsAndChart()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors a ranking mode reported by RankingCutOff onto the three radio buttons. A mode value
    ''' not listed here leaves the buttons as they are.
    ''' </summary>
    Private Sub OnRankingCutOff_UpdatedRankingMode(ByVal newRankingMode As RankingMode)
        Select Case newRankingMode
            Case RankingMode.None
                _noneRadioButton.Checked = True
            Case RankingMode.Ranking
                _rankingRadioButton.Checked = True
            Case RankingMode.CutOff
                _cutOffRadioButton.Checked = True
        End Select
    End Sub

#End Region

#Region "Adjustment"

    ' blank subtraction
    Private Sub OnBlankSubtractionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _blankSubtractionButton.Click
        ' A cancelled settings form returns at once, so ranking, format and chart stay unchanged.
        If YAxisReportPointAdjustment.OpenBlankSubtractionSettingsForm(Me, Icon, RankingCutOff.AcceptQuestion) _
               = DialogResult.Cancel Then Return

        ' The adjusted values change the data the ranking or cut off was based on, so that is
        ' reset before the format and info are refreshed and everything is redrawn.
        ResetRankingCutOff()
        _numericalFormat = GetNumericalFormat()
        ViewAdjustmentInfo()
        UpdateGridsAndChart()
    End Sub

    ''' <summary>
    ''' For a normal plot, an active ranking or cut off is switched off by checking the None radio
    ''' button. For a fragment screen, the cut-off levels are reset and the list control reloaded
    ''' instead, and the recalculation happens later in UpdateGridsAndChart.
    ''' </summary>
    Private Sub ResetRankingCutOff()
        If Not (_plotInstance.PlotSettings.IsFragmentScreen) Then
            If RankingCutOff.RankingMode <> RankingMode.None Then _noneRadioButton.Checked = True
        Else
            'an adjustment was performed and therefore recalculation is needed. 
            ' the corresponding control will be turned on in the UpdateGridsAndChart method
            _plotInstance.ResetCutOffLevels()
            UpdateCutOffListControl()
        End If
    End Sub

    ' x-axis MW adjustment
    Private Sub OnMolecularWeightAdjustmentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mwAdjustmentButton.Click

        ' Only the X-axis menu item applies the MW adjustment to the X axis. The button and every
        ' other sender apply it to the Y axis (last argument True).
        If sender Is _xAxisMWAdjustmentToolsMenuItem Then
            DoAdjustment(AdjustmentType.MWAdjustment, Function(p As ReportPointAdjustment, q As String) p.TurnOffMWAdjustment(q), _
                                         Function(p As ReportPointAdjustment, q As String) p.PerformMWAdjustment(q), False)
        Else
            DoAdjustment(AdjustmentType.MWAdjustment, Function(p As ReportPointAdjustment, q As String) p.TurnOffMWAdjustment(q), _
                                         Function(p As ReportPointAdjustment, q As String) p.PerformMWAdjustment(q), True)
        End If
        ' Runs after every click, whether or not DoAdjustment changed anything, so the menu check
        ' marks always match the adjustment objects.
        SyncAdjustmentMenuItemCheckedStateWithDataModel()
    End Sub

    ' Capture level adjustment
    Private Sub OnCaptureAdjustmentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _captureAdjustmentButton.Click

        ' Same axis choice as the MW handler: only the X-axis capture menu item targets the X
        ' axis.
        If sender Is _xAxisCaptureAdjustmentToolsMenuItem Then
            DoAdjustment(AdjustmentType.CaptureAdjustment, Function(p As ReportPointAdjustment, q As String) p.TurnOffCaptureAdjustment(q), _
                                         Function(p As ReportPointAdjustment, q As String) p.PerformCaptureAdjustment(q), False)
        Else
            DoAdjustment(AdjustmentType.CaptureAdjustment, Function(p As ReportPointAdjustment, q As String) p.TurnOffCaptureAdjustment(q), _
                                         Function(p As ReportPointAdjustment, q As String) p.PerformCaptureAdjustment(q), True)
        End If
        SyncAdjustmentMenuItemCheckedStateWithDataModel()
    End Sub

    ''' <summary>
    ''' Turns the adjustment of one axis off when it is active, else performs it. A change that
    ''' went through resets ranking and cut off and redraws in the new numerical format.
    ''' </summary>
    Private Sub DoAdjustment(ByVal adjustmentType As AdjustmentType, _
                             ByVal turnOff As Func(Of ReportPointAdjustment, String, Boolean), _
                             ByVal perform As Func(Of ReportPointAdjustment, String, Boolean), ByVal yAxis As Boolean)
        ' The adjustment object is chosen by axis, and the turnOff or perform delegate is then
        ' called on it together with RankingCutOff.AcceptQuestion.
        Dim adjustment As ReportPointAdjustment = If(yAxis, YAxisReportPointAdjustment, XAxisReportPointAdjustment)
        Dim changed As Boolean
        ' Toggle behaviour: an active adjustment is turned off, an inactive one is performed. The
        ' delegate's Boolean result tells whether anything changed, for example when the user
        ' declines.
        If adjustment.GetSpecificAdjustment(adjustmentType).IsActive Then
            changed = turnOff(adjustment, RankingCutOff.AcceptQuestion)
        Else
            changed = perform(adjustment, RankingCutOff.AcceptQuestion)
        End If
        ' Only a real change triggers the reset and redraw, using the format from
        ' GetNumericalFormat.
        If changed Then UpdateAdjustmentInfo(GetNumericalFormat())
    End Sub

    ''' <summary>
    ''' Checks the MW and capture adjustment menu items whose adjustment is active. An item with
    ''' X/Y sub-items cannot be checked itself; its sub-items are.
    ''' </summary>
    Private Sub SyncAdjustmentMenuItemCheckedStateWithDataModel()
        ' The Y-axis states are kept in locals because they feed both the Y sub-items and, further
        ' down, the parent items.
        Dim yMW As Boolean = YAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.MWAdjustment).IsActive
        Dim yCapture As Boolean = YAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.CaptureAdjustment).IsActive
        _yAxisMWAdjustmentToolsMenuItem.Checked = yMW
        _xAxisMWAdjustmentToolsMenuItem.Checked = XAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.MWAdjustment).IsActive
        _yAxisCaptureAdjustmentToolsMenuItem.Checked = yCapture
        _xAxisCaptureAdjustmentToolsMenuItem.Checked = XAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.CaptureAdjustment).IsActive
        ' A parent item with no sub-items stands for the Y-axis adjustment alone, so it takes the
        ' Y state.
        If _mwAdjustmentToolsMenuItem.MenuItems.Count = 0 Then _mwAdjustmentToolsMenuItem.Checked = yMW
        If _captureAdjustmentToolsMenuItem.MenuItems.Count = 0 Then _captureAdjustmentToolsMenuItem.Checked = yCapture
    End Sub

    ''' <summary>
    ''' The format is stored before UpdateGridsAndChart so the redraw already uses the new format.
    ''' </summary>
    Private Sub UpdateAdjustmentInfo(ByVal numFormat As String)
        _numericalFormat = numFormat

        ResetRankingCutOff()
        UpdateGridsAndChart()
        ViewAdjustmentInfo()
    End Sub

    ''' <summary>
    ''' Shows the Y-axis adjustment summary text, plus one indicator picture per adjustment type
    ''' that is visible only while that Y-axis adjustment is active.
    ''' </summary>
    Private Sub ViewAdjustmentInfo()
        _adjustmentInfoLabel.Text = YAxisReportPointAdjustment.AdjustmentsInfo
        _blankSubtractionPictureBox.Visible = _
            YAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.BlankSubtraction).IsActive
        _mwAdjustmentPictureBox.Visible = _
            YAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.MWAdjustment).IsActive
        _captureAdjustmentPictureBox.Visible = _
            YAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.CaptureAdjustment).IsActive
        _afcAdjustmentPictureBox.Visible = _
            YAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.AFCAdjustment).IsActive
        _mfAdjustmentPictureBox.Visible = _
            YAxisReportPointAdjustment.GetSpecificAdjustment(AdjustmentType.MedianFiltering).IsActive

        ' Keeps the tab scrollable as the info text grows: width is fixed at 700, and height is
        ' the label bottom but at least 155. A bottom of 120 gives 155; a bottom of 300 gives 300.
        _reportPointAdjTabPage.AutoScrollMinSize = _
            New Size(700, System.Math.Max(_adjustmentInfoLabel.Bottom, 155))
    End Sub

    ''' <summary>
    ''' Returns the Y-axis adjustment format unless it equals _NUMERICAL_FORMAT_F1, in which case
    ''' the X-axis adjustment format is used.
    ''' </summary>
    Private Function GetNumericalFormat() As String
        ' if an adjustment other than capture/mw adjustment is performed, _numericalFormat is the one of the YAxisFormat
        ' capture/mw adjustment takes the numerical format of the corresponding axis if the opposite axis has _NUMERICALFORMAT_F1
        Dim numFormatOppositeAxis As String = _plotInstance.PlotSettings.ReportPointYAxisAdjustment.NumericalFormat
        If numFormatOppositeAxis = _NUMERICAL_FORMAT_F1 Then numFormatOppositeAxis = _
            _plotInstance.PlotSettings.ReportPointXAxisAdjustment.NumericalFormat
        Return numFormatOppositeAxis
    End Function

    Private Sub OnAdjustmentForControlsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _adjustmentForControlsButton.Click

        ' The form gets a cloned ArrayList of the selected curve names, so changes the form makes
        ' to that list do not touch the plot settings' own list. Axis label and unit are the
        ' adjusted ones for the Y response type.
        If YAxisReportPointAdjustment.OpenAFCSettingsForm(Me, Icon, _
        CType(_plotInstance.PlotSettings.SelectedCurveNames.Clone(), ArrayList), _
        _plotInstance.PlotSettings.XAxisVariableName, _
        GetAdjustedValueAxisLabel(_plotInstance.PlotSettings.YAxisResponseType, YAxisReportPointAdjustment, _plotInstance.PlotSettings.YAxisReportPointName), _
        GetAdjustedValueAxisUnit(_plotInstance.PlotSettings.YAxisResponseType, YAxisReportPointAdjustment), _numericalFormat, RankingCutOff.AcceptQuestion, False) = DialogResult.Cancel Then Return

        ' Unlike the MW and capture toggles, _numericalFormat is not recalculated here; only
        ' ranking, info and chart are refreshed.
        ResetRankingCutOff()
        ViewAdjustmentInfo()
        UpdateGridsAndChart()
    End Sub

    Private Sub OnMedianFilteringButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _medianFilteringButton.Click

        ' Median filtering gets the selected curve names as a list of strings and the adjusted
        ' Y-axis label; Cancel leaves everything unchanged.
        If YAxisReportPointAdjustment.OpenMedianFilteringSettingsForm(Me, Icon, _
        _plotInstance.PlotSettings.SelectedCurveNamesAsListOfString, _
        GetAdjustedValueAxisLabel(_plotInstance.PlotSettings.YAxisResponseType, YAxisReportPointAdjustment, _plotInstance.PlotSettings.YAxisReportPointName), _
        RankingCutOff.AcceptQuestion) = DialogResult.Cancel Then Return

        ResetRankingCutOff()
        ViewAdjustmentInfo()
        UpdateGridsAndChart()
    End Sub

#End Region

#Region "Item Previous Next"

    ''' <summary>
    ''' One handler serves all three previous/next controls, which are told apart by reference.
    ''' Previous/Next steps the selection and always redraws, while the dropdown redraws only if the
    ''' selection differs from the cached copy.
    ''' </summary>
    Private Sub ItemPreviousNext_Click(ByVal caller As ItemPreviousNext, _
            ByVal clickType As ItemPreviousNextClickType) _
            Handles _curveNamesItemPreviousNext.Click, _
            _cycleTypesItemPreviousNext.Click, _variableValuesItemPreviousNext.Click

        Try
            Select Case clickType
                ' Previous and Next share the same code path, with only the direction value
                ' differing.
                Case ItemPreviousNextClickType.PreviousClick, ItemPreviousNextClickType.NextClick

                    Dim selectType As ItemPreviousNextSelectType
                    If clickType = ItemPreviousNextClickType.PreviousClick Then
                        selectType = ItemPreviousNextSelectType.SelectPrevious
                    Else
                        selectType = ItemPreviousNextSelectType.SelectNext
                    End If
                    If caller Is _curveNamesItemPreviousNext Then
                        _curveNameSelectBox.SetSelection( _
                         selectType, _plotInstance.PlotSettings.SelectedCurveNames)
                        ' The cache is refreshed after each step so that a later dropdown
                        ' comparison starts from the current selection.
                        _selectedCurves = CopyArraylist(_plotInstance.PlotSettings.SelectedCurveNames)
                    ElseIf caller Is _cycleTypesItemPreviousNext Then
                        ' Cycle types are not read from the plot settings here. The local list
                        ' starts as Nothing, is handed to SetSelection, and whatever it holds
                        ' afterwards is copied into _selectedCycles.
                        Dim selectedCycleTypes As ArrayList = Nothing
                        _cycleTypeSelectBox.SetSelection( _
                            selectType, selectedCycleTypes)
                        _selectedCycles = CopyArraylist(selectedCycleTypes)
                    ElseIf caller Is _variableValuesItemPreviousNext Then
                        _variableValuesSelectBox.SetSelection( _
                        selectType, _plotInstance.PlotSettings.SelectedVariableValues)
                        _selectedVariablesValues = CopyArraylist(_plotInstance.PlotSettings.SelectedVariableValues)
                    End If
                    UpdateGridsAndChart()

                Case ItemPreviousNextClickType.DropDownClick

                    If caller Is _curveNamesItemPreviousNext Then

                        _curveNameSelectBox.DoModeless(caller.AlignmentControl, _
                         _plotInstance.PlotSettings.SelectedCurveNames, caller.MinWidth)
                        ' The curve selection is compared against the cache to detect whether the
                        ' modeless box changed anything; the cache is only renewed when it did.
                        If Not CompareArrayList(_plotInstance.PlotSettings.SelectedCurveNames, _selectedCurves) Then
                            _selectedCurves = CopyArraylist(_plotInstance.PlotSettings.SelectedCurveNames)
                            UpdateGridsAndChart()
                        End If

                    ElseIf caller Is _cycleTypesItemPreviousNext Then

                        ' As in the step case, the cycle-type selection comes back through a local
                        ' list rather than from the plot settings.
                        Dim selectedCycleTypes As ArrayList = Nothing
                        _cycleTypeSelectBox.DoModeless(caller.AlignmentControl, _
                         selectedCycleTypes, caller.MinWidth)
                        If Not CompareArrayList(selectedCycleTypes, _selectedCycles) Then
                            _selectedCycles = CopyArraylist(selectedCycleTypes)
                            UpdateGridsAndChart()
                        End If


                    ElseIf caller Is _variableValuesItemPreviousNext Then

                        _variableValuesSelectBox.DoModeless(caller.AlignmentControl, _
                                _plotInstance.PlotSettings.SelectedVariableValues, caller.MinWidth)
                        If Not CompareArrayList(_plotInstance.PlotSettings.SelectedVariableValues, _selectedVariablesValues) Then
                            _selectedVariablesValues = CopyArraylist(_plotInstance.PlotSettings.SelectedVariableValues)
                            UpdateGridsAndChart()
                        End If

                    End If

            End Select
        Catch ex As Exception
            ' Any exception from selecting or redrawing is shown in a dialog owned by this window
            ' instead of leaving the event handler.
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ' compares array lists (only the contained strings) to validate if for the given variable the selection has changed
    ' returns True if 2 array lists are equal, false if not
    Friend Shared Function CompareArrayList(ByVal collectionOne As ArrayList, ByVal collectionTwo As ArrayList) As Boolean

        ' Order is ignored, and duplicates are only checked by count and containment. For example,
        ' {"a","a","b"} and {"a","b","b"} compare as equal, while {"a"} and {"a","b"} do not,
        ' because their counts differ.
        If collectionOne.Count <> collectionTwo.Count Then Return False
        ' Each entry is read as a String, so the lists are expected to hold strings only.
        For Each entry As String In collectionOne
            If Not collectionTwo.Contains(entry) Then Return False
        Next
        Return True
    End Function

    ' all objects in the array list are strings
    Friend Shared Function CopyArraylist(ByVal collectionOne As ArrayList) As ArrayList

        ' Makes a new list holding the same element references, so adding to or removing from
        ' either list afterwards does not affect the other.
        Dim collectionTwo As New ArrayList
        For Each entry As Object In collectionOne
            collectionTwo.Add(entry)
        Next
        Return collectionTwo
    End Function
#End Region

#Region "Reporting"

    ''' <summary>
    ''' Fills whichever report section is being prepared; one call may match several of the checks
    ''' below, depending on e.ReportSection.ReportSectionName.
    ''' </summary>
    Friend Sub Print(ByVal e As PrepareReportSectionEventArgs)
        ' MW curves or capture curves or binding level
        If e.ReportSection.ReportSectionName = "Plot" Then
            If Not _plotInstance.PlotSettings.IsFragmentScreen Then
                PrintChart(_plotInstance, _bchart.lChart, _parameterGridControl, e, False)
            Else
                ' The curve name is taken from after the last "@" in the display name, so
                ' "Plot@CurveA" gives "CurveA". Without an "@", LastIndexOf returns -1 and the
                ' whole display name is used.
                Dim currentSection As String = e.ReportSection.DisplayName.Substring(1 + e.ReportSection.DisplayName.LastIndexOf("@", StringComparison.Ordinal))
                ' Every curve but the last selected one is printed with onlyPlot set, so the
                ' ranking and cut-off grid is added only once, with the last curve.
                Dim appendOnly As Boolean = Not String.Equals(currentSection, _plotInstance.PlotSettings.SelectedCurveNamesList.Last, StringComparison.Ordinal)
                Dim currentCurve As String = _cutOffListControl.CheckedCurveName
                Try
                    ' The cut-off list is switched to the curve being printed, and the Finally
                    ' block restores the user's checked curve even if printing throws.
                    _cutOffListControl.CheckedCurveName = currentSection
                    PrintChart(_plotInstance, _bchart.lChart, _parameterGridControl, e, appendOnly)
                Finally
                    _cutOffListControl.CheckedCurveName = currentCurve
                End Try
            End If
        End If

        If e.ReportSection.ReportSectionName = "Plot-XYtable" Then
            PrintValueGrid("Table", e, _valueGridControl)
        End If

        ' The curve fitting section is filled only when fitted curves are plotted; otherwise that
        ' section gets no content.
        If _plotInstance.PlotSettings.PlotFittedCurves AndAlso _
                         e.ReportSection.ReportSectionName = "Plot-CurveFitting" Then
            PrintCurveFittingParameters(_plotInstance.PlotSettings.FittingFunction, _parameterGridControl, e)
        End If

        ' The adjustments table is printed only when at least one axis has a valid adjustment.
        If _plotInstance.PlotSettings.ReportPointXAxisAdjustment.AxisHasValidAdjustment OrElse _
            _plotInstance.PlotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment Then

            If e.ReportSection.ReportSectionName = "Plot-ReportPointAdjustments" Then
                ' The QC plot flag is passed to the export so it can lay out the adjustment grid
                ' for that plot type.
                Dim qcPlotExport As Boolean = _plotInstance.EvaluationPlotType = EvaluationPlotType.QCPlot
                Dim adjustmentGrid As GridControl = Export.PresentAdjustmentsInGrid(_plotInstance.PlotSettings.ReportPointXAxisAdjustment, _
                                                        _plotInstance.PlotSettings.ReportPointYAxisAdjustment, qcPlotExport)
                PrintValueGrid("ReportPointAdjustments", e, adjustmentGrid)
            End If
        End If
    End Sub

    'clones the value grid to lay out a grid suitable for printing
    Friend Shared Sub PrintValueGrid(ByVal variableName As String, ByVal e As PrepareReportSectionEventArgs, ByVal ParamArray gridControls As GridControl())

        ' Declared outside the loop, these hold the saved frozen counts used in the restore step
        ' after rendering.
        Dim frozenColumns As Integer
        Dim frozenRows As Integer
        ' Each grid is rendered with its selection cleared and its freezing reduced, turned into
        ' metafiles, and then given back its frozen counts and selection.
        For Each gridControl As GridControl In gridControls
            Dim selectedRanges As New ArrayList
            For Each gridRange As GridRangeInfo In gridControl.Selections
                selectedRanges.Add(gridRange)
            Next
            ' Selections are copied first and then cleared so the printed image carries no
            ' selection highlight; they are reselected after rendering.
            gridControl.Selections.Clear()
            If gridControl.Model.Cols.FrozenCount > 0 Then
                frozenColumns = gridControl.Model.Cols.FrozenCount
                gridControl.Model.Cols.FrozenCount = 0
            End If
            ' Frozen rows are cut to one only when there are more than one, so a grid with one or
            ' no frozen rows keeps its setting.
            If gridControl.Model.Rows.FrozenCount > 1 Then
                frozenRows = gridControl.Model.Rows.FrozenCount
                gridControl.Model.Rows.FrozenCount = 1
            End If
            ' The metafile size comes from the report column variable named by variableName.
            Dim columnWidth As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.Width)
            Dim rowHeight As Integer = e.GetColumnVariableProperty(variableName, VariableProperties.Height)
            ' Each metafile produced from the grid becomes one report table row in the loop below.
            Dim metafiles As ArrayList = New GridWrapper(gridControl).CreateMetafiles(columnWidth, rowHeight)
            For Each metafile As System.Drawing.Imaging.Metafile In metafiles
                e.TableRows.AddTableRow.SetColumnVariable(variableName, metafile)
            Next
            If frozenColumns > 0 Then
                gridControl.Model.Cols.FrozenCount = frozenColumns
            End If
            If frozenRows > 1 Then
                gridControl.Model.Rows.FrozenCount = frozenRows
            End If
            For Each gridRange As GridRangeInfo In selectedRanges
                gridControl.Selections.SelectRange(gridRange, True)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Prints the chart and ranking cut off of the plot, except for the QC plot where only the chart
    ''' is resported because the ranking/cut off is not supported.
    ''' </summary>
    Friend Shared Sub PrintChart(ByVal plotInstance As Plot, ByVal chartNo As Integer, ByVal parameterGridControl As GridControl, ByVal e As PrepareReportSectionEventArgs, ByVal onlyPlot As Boolean)

        ' Sets the plot type variable, renders the chart into a metafile, writes the curve and
        ' cycle-type selections as text, and adds the ranking or cut-off grid when it applies.
        With plotInstance
            e.Variables.SetVariable("Type", If(.EvaluationPlotType = EvaluationPlotType.QCPlot, "QCPlot", "ResultPlot"))

            ' Print Chart
            Dim referenceDC As ReferenceDC = e.GetReferenceDC
            ' The chart is drawn into an in-memory enhanced metafile against the report's
            ' reference device context, sized by the Chart variable's width and height.
            Dim hWnd As Integer = BChart5.cChartCreateMemEMF(chartNo, referenceDC.DC, _
                                                    e.GetVariableProperty("Chart", VariableProperties.Width), _
                                                    e.GetVariableProperty("Chart", VariableProperties.Height))
            ' The reference DC is only needed to create the metafile, so it is disposed right
            ' after.
            referenceDC.Dispose()
            ' Passing True lets the Metafile own the returned handle and delete it when the
            ' metafile is disposed.
            e.Variables.SetVariable("Chart", New System.Drawing.Imaging.Metafile(New IntPtr(hWnd), True))

            'a concatenation of all curve names will be placed inside the report variable
            Dim valueString As String = ""
            Dim curveNames As List(Of String) = .PlotSettings.ConvertArrayListToStringArrayList(.PlotSettings.SelectedCurveNames)
            For Each valueObjectString As String In curveNames
                ' In Visual Basic, a String compared with Nothing is True when it is empty, so the
                ' first name is taken without a separator. Names A, B and C give "A , B , C".
                If valueString = Nothing Then
                    valueString = valueObjectString.ToString
                Else
                    valueString = valueString & " , " & valueObjectString.ToString
                End If
            Next
            e.Variables.SetVariable("DataSelection.Curves", valueString)

            'a concatenation of all cycle types will be placed inside the report variable
            Dim cycleValueString As String = ""
            ' Cycle types are joined the same way, using FirstDeclaredName of each selected cycle
            ' type.
            For Each cycleType As CycleASP In .GetSelectedCycleTypes
                If cycleValueString = Nothing Then
                    cycleValueString = FirstDeclaredName(cycleType)
                Else
                    cycleValueString = cycleValueString & " , " & FirstDeclaredName(cycleType)
                End If
            Next
            e.Variables.SetVariable("DataSelection.CycleASP", cycleValueString)

            ' Print Ranking Cut Off Grid when the Plot is printed together with ranking cut off
            If Not onlyPlot AndAlso .EvaluationPlotType <> EvaluationPlotType.QCPlot AndAlso _
            .PlotSettings.RankingCutOff.RankingMode <> RankingMode.None Then
                Dim lBStat As Dictionary(Of String, BindingStatistics) = Nothing
                ' Binding statistics are computed per curve name in the cut-off table only for
                ' binding level screens; other plot types pass Nothing to the export.
                If .EvaluationPlotType = EvaluationPlotType.BindingLevelScreen Then
                    lBStat = .PlotSettings.RankingCutOff.CurveNameAndCutOffs.ToDictionary(Function(p) p.Key, _
                    New Func(Of KeyValuePair(Of String, CutOff), BindingStatistics)(Function(q) _
                        .CalculateBindingStatistics(q.Key)))
                End If
                Dim controlGrid As GridControl = Export.PresentCutOffAndRankingInGrid( _
                                                    .PlotSettings.RankingCutOff.RankingMode, .PlotSettings.RankingCutOff, _
                                                    .PlotSettings.ReportPointYAxisAdjustment.NumericalFormat, lBStat)
                PrintValueGrid("RankingCutOff", e, controlGrid)
            End If

        End With
    End Sub

    'prepares the fitting functions to print
    Private Shared Sub PrintCurveFittingParameters(ByVal fittingFunction As FittingFunction, ByVal parameterGridControl As GridControl, ByVal e As PrepareReportSectionEventArgs)

        ' Header texts come from row 0 of the parameter grid. Langmuir fills three parameter
        ' columns (3 to 5); any other function fills five (3 to 7).
        With parameterGridControl

            e.Variables.SetVariable("CurveFittingHeaders.CurveHeader", .Item(0, 1).Text)
            e.Variables.SetVariable("CurveFittingHeaders.FunctionHeader", .Item(0, 2).Text)
            If fittingFunction = FittingFunction.Langmuir Then
                e.Variables.SetVariable("CurveFittingHeaders.Parameter1Header", .Item(0, 3).Text)
                e.Variables.SetVariable("CurveFittingHeaders.Parameter2Header", .Item(0, 4).Text)
                e.Variables.SetVariable("CurveFittingHeaders.Parameter3Header", .Item(0, 5).Text)
            Else
                e.Variables.SetVariable("CurveFittingHeaders.Parameter1Header", .Item(0, 3).Text)
                e.Variables.SetVariable("CurveFittingHeaders.Parameter2Header", .Item(0, 4).Text)
                e.Variables.SetVariable("CurveFittingHeaders.Parameter3Header", .Item(0, 5).Text)
                e.Variables.SetVariable("CurveFittingHeaders.Parameter4Header", .Item(0, 6).Text)
                e.Variables.SetVariable("CurveFittingHeaders.Parameter5Header", .Item(0, 7).Text)
            End If


            Dim tableRowItem As TableRowItem

            ' Data rows start at 1, since row 0 holds the headers. Curve and function use the raw
            ' Text, while parameters use FormattedText so the report shows the same number format
            ' as the grid.
            For row As Integer = 1 To .RowCount
                tableRowItem = e.TableRows.AddTableRow
                tableRowItem.SetColumnVariable("CurveFitting.CurveValue", .Item(row, 1).Text)
                tableRowItem.SetColumnVariable("CurveFitting.FunctionValue", .Item(row, 2).Text)
                If fittingFunction = FittingFunction.Langmuir Then
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter1Value", .Item(row, 3).FormattedText)
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter2Value", .Item(row, 4).FormattedText)
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter3Value", .Item(row, 5).FormattedText)
                Else
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter1Value", .Item(row, 3).FormattedText)
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter2Value", .Item(row, 4).FormattedText)
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter3Value", .Item(row, 5).FormattedText)
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter4Value", .Item(row, 6).FormattedText)
                    tableRowItem.SetColumnVariable("CurveFitting.Parameter5Value", .Item(row, 7).FormattedText)
                End If
            Next

        End With

    End Sub
#End Region

    ''' <summary>
    ''' The window reports the plot's own name as its evaluation item name.
    ''' </summary>
    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _plotInstance.Name
        End Get
    End Property

    ''' <summary>
    ''' The class display name is likewise taken from the plot instance.
    ''' </summary>
    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _plotInstance.ClassDisplayName
        End Get
    End Property

    ''' <summary>
    ''' The help topic is looked up on each access through GetHelpTopic.
    ''' </summary>
    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            Return GetHelpTopic()
        End Get
    End Property

End Class
