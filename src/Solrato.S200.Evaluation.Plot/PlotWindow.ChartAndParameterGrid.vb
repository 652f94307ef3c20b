' Fills value-grid columns with keyword values or rack positions, rebuilds the chart with axis
' captions, legend, points, fitted curves and ranking or cut-off cursors, fills the fit parameter
' grid, and picks a help topic. Most of it reads the shared _plotInstance and its PlotSettings and
' writes to _bchart or the two grids. Grid rows map to PlotPoints by position: row n shows the
' point at index n-1, and column 1 holds the name SetSelection and StoreSelections match on.
' UpdateChart runs CalculateSplineFit before drawing fitted curves. UpdateParameterGrid does not
' compute the fit; it reads FittedCurves as they stand.
Imports Solrato.Data
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.X100.SharedModules.Grid
Imports BchartLib
Imports System.Globalization
Imports System.Collections
Imports System.ComponentModel
Imports Solrato.S200.SharedModules
Imports Solrato.ExceptionManagement
Imports Syncfusion.Windows.Forms.Grid

Partial Friend Class PlotWindow
  Inherits MDIChildBaseForm

#Region "Constants"
  ''' <summary>
  ''' Column header texts for the parameter grid, built in order by UpdateParameterGrid.
  ''' </summary>
  Private Const _CURVE_NAME_TEXT As String = "Curve"
  Private Const _FUNCTION_NAME_TEXT As String = "Function"
  Private Const _RHI_TEXT As String = "Rhi"
  Private Const _RLO_TEXT As String = "Rlo"
  Private Const _A1_TEXT As String = "A1"
  Private Const _A2_TEXT As String = "A2"
  Private Const _CHI2_TEXT As String = "Chi²"
  Private Const _INTERCEPT_TEXT As String = "Intercept"
  Private Const _R2_TEXT As String = "R²"
  ''' <summary>
  ''' Text shown in the parameter grid's Function column for a valid fit.
  ''' </summary>
  Private Const _CURVE_FITTING_LINEAR As String = "Linear"
  Private Const _CURVE_FITTING_PARAMETER As String = "4 Parameter"
  ''' <summary>
  ''' Axis units used when the axis has no valid report point adjustment.
  ''' </summary>
  Private Const UNIT_RU As String = "RU"
  Private Const UNIT_SLOPE As String = "RU/s"
#End Region

#Region "Members"

#End Region

#Region "Methods for filling value grid"
  ''' <summary>
  ''' Writes one value-grid column. It builds a selection of the selected curves, cycle types and
  ''' axis report points, reads the matching report points, and rebuilds a plot point for each. It
  ''' matches that point to PlotPoints by tag and writes the keyword value or rack position into the
  ''' matching row. Report points whose rebuilt point has no match get no cell.
  ''' </summary>
  Private Sub FillValueGridColumnKeyword(ByVal columnPosition As Integer, ByVal columnType As KeywordColumnType, ByVal keyword As String)
    Dim settings As PlotSettings = _plotInstance.PlotSettings
    Dim dataSelection As New DataSelection()
    dataSelection.AddCurve(settings.ConvertArrayListToStringArrayList(settings.SelectedCurveNames))
    dataSelection.AddCycleASP(settings.SelectedCycleTypes)
    If settings.PlotType = PlotType.ReportPointVsVariable Then
      dataSelection.AddReportPoint(settings.YAxisReportPointName)
    ElseIf settings.PlotType = PlotType.ReportPointVsReportPoint Then
      dataSelection.AddReportPoint(settings.XAxisReportPointName)
      ' When both axes use the same report point it is added once, so it is not read twice.
      If settings.YAxisReportPointName <> settings.XAxisReportPointName Then
        dataSelection.AddReportPoint(settings.YAxisReportPointName)
      End If
    End If
    Dim tempPlotPoints As List(Of PlotPoint) = _plotInstance.PlotPoints.Cast(Of PlotPoint)().ToList()
    ' rowIndex and curveToIndex live across the whole loop and go to
    ' GetPointForReportPointVsVariable for each item; this method does not read them afterwards.
    Dim rowIndex As Integer = 1

    Dim curveToIndex As New Hashtable()

    For Each reportPointItem As ReportPointItem In _plotInstance.DataReader.GetReportPoints(dataSelection)
      Dim pointCreated As Boolean
      Dim point As PlotPoint
      ' QC plots take every report point the reader returns; other plot types keep only those
      ' PlotSettings includes.
      If _plotInstance.EvaluationPlotType = EvaluationPlotType.QCPlot OrElse _plotInstance.PlotSettings.IncludeReportPoint(reportPointItem) Then
        point = Nothing

        Select Case settings.PlotType
          Case PlotType.ReportPointVsVariable
            _plotInstance.GetPointForReportPointVsVariable(reportPointItem, point, pointCreated, rowIndex, curveToIndex)

          Case PlotType.ReportPointVsReportPoint
            _plotInstance.GetPointForReportPointVsReportPoint(reportPointItem, point, pointCreated)

        End Select
        If pointCreated Then
          ' The point made here is a new object: it is matched to the plot's point by its tag
          ' (file, cycle and curve), so only points in PlotPoints get a grid row.
          Dim query = From p As PlotPoint In tempPlotPoints Where p.Tag = point.Tag
          Dim firstOrDefault = query.Select(Function(p) p).FirstOrDefault()
          If Not firstOrDefault Is Nothing Then
            ' Row 0 is the header, so the point at index 0 goes to row 1. An IndexOf miss gives -1
            ' + 1 = 0, which the check below rejects.
            Dim pointIndex As Integer = _plotInstance.PlotPoints.IndexOf(firstOrDefault) + 1
            If pointIndex > 0 Then
              Select Case columnType
                Case KeywordColumnType.Keyword
                  Dim keywordName As String = PlotConfigSettings.GetRealKeywordName(keyword)
                  ' Renamed keywords keep their name. All others are mapped through the variable
                  ' names; a column no variable of the selected curves names keeps its own name.
                  If Not PlotConfigSettings.KeywordsToRename.Contains(keywordName) Then keywordName = If(_plotInstance.PlotSettings.Variables.GetRealName(keywordName), keywordName)
                  Dim keywordItem As KeywordItem = reportPointItem.Curve.Keywords(keywordName)
                  If Not keywordItem Is Nothing Then
                    Dim value As String = keywordItem.Value
                    ' Numerical keywords are parsed with the invariant culture, so "1.5E3" becomes
                    ' 1500 whatever the user's locale. A value that does not parse skips to the
                    ' next report point and leaves the cell untouched.
                    If (_plotInstance.datareader.NumericalKeywordNames.Contains(keywordName)) Then
                      Dim number As Double
                      If Not Double.TryParse(value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, number) Then
                        Continue For
                      End If
                      _valueGridControl.Item(pointIndex, columnPosition).CellValue = number

                    Else
                      _valueGridControl.Item(pointIndex, columnPosition).CellValue = value

                    End If
                  End If


                Case KeywordColumnType.RackPosition
                  Dim rackPosition As String = Nothing
                  ' The rack position comes from the first event with ID 33 whose "i" entry is
                  ' "Sample 1". Its Parameters are ";"-separated entries whose first character is
                  ' the key and whose remainder is the value. A repeated key character makes
                  ' ToDictionary throw.
                  For Each cycleEventItem As CycleEventItem In reportPointItem.Curve.Cycle.CycleEvents
                    If cycleEventItem.EventID = 33 Then
                      If Not String.IsNullOrEmpty(cycleEventItem.Parameters) Then
                        Dim parameterMap = cycleEventItem.Parameters.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries).ToDictionary(Of Char, String)(Function(p) p(0), Function(p) p.Substring(1))
                        Dim value As String = Nothing
                        If parameterMap.TryGetValue("i"c, value) Then
                          If String.Equals(value, "Sample 1", StringComparison.Ordinal) Then
                            If parameterMap.TryGetValue("p"c, value) Then
                              Dim sb As Text.StringBuilder = New Text.StringBuilder()
                              Dim needsSpace As Boolean = False
                              ' Inserts a space where a letter follows a digit, so "R2A3" becomes
                              ' "R2 A3". A comma anywhere empties the result, which then shows as
                              ' "NA".
                              For Each c As Char In value.ToCharArray()
                                If c = ","c Then
                                  sb.Length = 0
                                  Exit For
                                End If
                                If needsSpace AndAlso Char.IsLetter(c) Then
                                  sb.Append(" "c)
                                End If
                                sb.Append(c)
                                needsSpace = Char.IsDigit(c)
                              Next
                              rackPosition = sb.ToString()
                              ' Leaves the cycle-event loop after the first usable event; later
                              ' events are not looked at.
                              Exit For
                            End If
                          End If
                        End If
                      End If
                    End If
                  Next
                  If Not String.IsNullOrEmpty(rackPosition) Then
                    _valueGridControl.Item(pointIndex, columnPosition).CellValue = rackPosition
                  Else
                    'a result file that has no 33 event
                    _valueGridControl.Item(pointIndex, columnPosition).CellValue = "NA"
                  End If
              End Select
            End If
          End If
        End If

      End If
    Next reportPointItem

    ' Resets the column's numerical format once all cells are written.
    _valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
  End Sub

  Private Function RemoveFileExtension(ByVal fileName As String) As String
    ' InStrRev is 1-based and cuts at the last dot, so "run.2.blr" becomes "run.2". A name without a
    ' dot is returned unchanged.
    Dim pos As Integer = InStrRev(fileName, ".")
    If pos > 0 Then
      Return fileName.Substring(0, pos - 1)
    Else
      Return fileName
    End If
  End Function

#End Region

#Region "Methods for updating chart and other controls"
  ''' <summary>
  ''' Rebuilds the whole chart with redraw switched off. The Finally block turns redraw back on,
  ''' including after the early Return for mixed units. Any exception is shown in a dialog and not
  ''' rethrown, so callers carry on.
  ''' </summary>
  Private Sub UpdateChart()
    Try
      _bchart.AutoRedraw = False
      ClearChart()

      UpdateChartName()

      Dim xAxisScaleType As Integer
      Dim xAxisCursorOptions As Integer

      ' File 1's concentration unit is the reference for the check below and becomes the x unit
      ' for a CONC axis. Files are numbered from 1.
      Dim defaultConUnit As String = _plotInstance.DataReader.GetConcentrationUnit(1, Nothing)
      If _plotInstance.PlotSettings.XAxisVariableName.ToUpper() = "CONC" AndAlso _plotInstance.DataReader.NumberOfResultFiles > 1 Then
        For resultFileIndex As Integer = 2 To _plotInstance.DataReader.NumberOfResultFiles
          ' With a CONC x axis, any file whose unit differs from file 1 stops the redraw. Only the
          ' message is shown; no axes, legend or points are drawn.
          If Not defaultConUnit = _plotInstance.DataReader.GetConcentrationUnit(resultFileIndex, Nothing) Then
            _bchart.LabelId = 8
            _bchart.LabelFont = New Font("Arial", 12)
            _bchart.LabelText = "The result files have different concentration units."
            _bchart.LegendVisible = False
            Return
          End If
        Next
      End If

      Dim yAxisCaption As AxisCaption = CreateAdjustedValueAxisCaption(_plotInstance.PlotSettings.YAxisResponseType, YAxisReportPointAdjustment, _plotInstance.PlotSettings.YAxisReportPointName)
      SetYAxisLabels(yAxisCaption.Label, yAxisCaption.Unit)

      Dim xAxisCaption = New AxisCaption()
      ' Sorted modes replace the variable label with the sort direction and leave the unit empty.
      ' Only CONC and TEMP get a unit.
      If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsVariable Then
        If _plotInstance.PlotSettings.SortOrder = SortOrder.AsDefined Then
          Select Case _plotInstance.PlotSettings.XAxisVariableName.ToUpper()
            Case "CONC"
              xAxisCaption.Unit = defaultConUnit
            Case "TEMP"
              xAxisCaption.Unit = "°C"
          End Select
          xAxisCaption.Label = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.XAxisVariableName)
        ElseIf _plotInstance.PlotSettings.SortOrder = SortOrder.Ascending Then
          xAxisCaption.Label = "Sort Ascending"
        Else
          xAxisCaption.Label = "Sort Descending"
        End If
      End If
      ' For report point against report point, the x caption is built the same way as the y
      ' caption, from the x-axis settings.
      If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsReportPoint Then
        xAxisCaption = CreateAdjustedValueAxisCaption(_plotInstance.PlotSettings.XAxisResponseType, XAxisReportPointAdjustment, _plotInstance.PlotSettings.XAxisReportPointName)
      End If
      SetXAxisLabels(xAxisCaption.Label, xAxisCaption.Unit)

      ' One legend entry per legend item, drawn as a marker only (LineStyle.Null).
      For Each item As LegendItem In _plotInstance.LegendItems
        CreateLegendCurve(item.Name, MarkerStyle.SolidDiamond, 16, LineStyle.Null, 0, item.Color, _bchart)
      Next

      Dim pointVisibleInChart As Boolean = False

      ' when the adjustment is invalid, points that are discarded in the adjustment
      ' are still included in the chart
      AddPointToChart(_plotInstance.PlotPoints, pointVisibleInChart, Not YAxisReportPointAdjustment.AxisHasValidAdjustment)

      ' The status label is cleared on every redraw, so a message from an earlier run does not
      ' linger once points are visible.
      _bchart.LabelId = 8
      _bchart.LabelFont = New Font("Arial", 12)
      _bchart.LabelText = ""
      If Not pointVisibleInChart Then
        _bchart.LabelText = "No points exist for these settings."
        _bchart.LegendVisible = False
      End If

      ' The fit is recalculated on every redraw. Invalid fits are not drawn, and each valid curve
      ' spans only its own MinXValue to MaxXValue.
      If _plotInstance.PlotSettings.PlotFittedCurves Then
        _plotInstance.CalculateSplineFit()
        For Each item As FittedCurveItem In _plotInstance.FittedCurves
          If item.Valid Then
            CreateExpressionCurve _
                (item.BChart5Expression, item.Key, MarkerStyle.Diamond, 16, LineStyle.Solid, 1, _
                 item.MinXValue, item.MaxXValue, item.Color, False, _bchart)
          End If
        Next
      End If
      DrawRankingLines()
      DrawCutOFfLine()

      ' The label format is chosen once and stored in the settings, so later redraws keep it until
      ' it is set back to IsNothing.
      If _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.IsNothing Then
        _plotInstance.PlotSettings.XAxisLabelFormat = _plotInstance.SetXAxisLabelFormat(_plotInstance.PlotSettings.XAxisVariableName)
      End If


      ' Worked flags: the integer label format gives 28 Or 2 Or 64 = 94, and 94 Or 512 = 606 is
      ' passed on. The cursor options become 92 Or 512 = 604.
      xAxisScaleType = 28
      If _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.IntegerLabel Then
        ' if use integer label, add in the following two flags
        xAxisScaleType = xAxisScaleType Or 2 Or 64
        BChart5.cTickSetLabelFormat(_bchart.lChart, 0, 0)
      End If

      If _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.Hidden Then
        ' Set x-axis tick label type to hidden
        BChart5.cTickSetLabelFormat(_bchart.lChart, 0, 1)
      End If

      If _plotInstance.PlotSettings.XAxisLabelFormat = XAxisScaleEnum.DoubleLabel Then
        ' Set the default tick label type to number
        BChart5.cTickSetLabelFormat(_bchart.lChart, 0, 0)
      End If
      xAxisCursorOptions = 92

      BChart5Util.BChartRescale(_bchart, _zoomLockCheckBox.Checked, xAxisScaleType Or 512, _
                    xAxisCursorOptions Or 512)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
    Finally
      _bchart.AutoRedraw = True
    End Try
  End Sub


  ''' <summary>
  ''' Builds a report point axis caption from the shared unit and label rules below.
  ''' </summary>
  Private Shared Function CreateAdjustedValueAxisCaption(ByVal responseType As String, ByVal reportPointAdjustment As ReportPointAdjustment, ByVal reportPointName As String) As AxisCaption
    Return New AxisCaption() With {.Unit = GetAdjustedValueAxisUnit(responseType, reportPointAdjustment), _
                                    .Label = GetAdjustedValueAxisLabel(responseType, reportPointAdjustment, reportPointName)}
  End Function

  ''' <summary>
  ''' A valid adjustment supplies its own unit. Otherwise a response type equal to _SLOPE_TEXT gets
  ''' RU/s and any other gets RU.
  ''' </summary>
  Private Shared Function GetAdjustedValueAxisUnit(ByVal responseType As String, ByVal reportPointAdjustment As ReportPointAdjustment) As String
    If reportPointAdjustment.AxisHasValidAdjustment Then
      Return reportPointAdjustment.ResponseUnit
    End If

    If responseType = _SLOPE_TEXT Then
      Return UNIT_SLOPE
    End If


    Return UNIT_RU
  End Function


  ''' <summary>
  ''' For example, "Relative response" with report point "Binding" and a valid adjustment gives
  ''' "Relative response - Binding - Adjusted". The baseline-difference response type leaves out the
  ''' report point name.
  ''' </summary>
  Private Shared Function GetAdjustedValueAxisLabel(ByVal responseType As String, ByVal reportPointAdjustment As ReportPointAdjustment, ByVal reportPointName As String) As String
    Dim label As String = responseType
    If responseType <> "Baseline Difference (Cycle n+1 - Cycle n)" Then
      label += " - " + reportPointName
    End If

    If reportPointAdjustment.AxisHasValidAdjustment Then
      label += " - Adjusted"
    End If

    Return label
  End Function

  ''' <summary>
  ''' Returns the curve checked in the cut-off list for fragment screens only. Nothing means no
  ''' curve filter applies.
  ''' </summary>
  Private Function GetVisibleCurveName() As String

    If (Not _plotInstance.PlotSettings.IsFragmentScreen) Then
      Return Nothing
    End If
    Return _cutOffListControl.CheckedCurveName

  End Function


  ''' <summary>
  ''' Adds every point that passes the adjustment filter to the chart, then sets its visibility. A
  ''' point is visible only when its cycle is included, its curve is selected, and it matches the
  ''' visible curve filter. Points skipped by the filter keep their old Visible flags.
  ''' pointVisibleInChart is only ever set to True here, so the caller must start it as False.
  ''' </summary>
  Private Sub AddPointToChart(ByVal plotPoints As ObjectModel.ReadOnlyCollection(Of PlotPoint), ByRef pointVisibleInChart As Boolean, ByVal ignoreDiscardedInAdjustmentInformation As Boolean)
    Dim visibleCurveName As String
    visibleCurveName = GetVisibleCurveName()

    For Each plotPoint In plotPoints
      If ignoreDiscardedInAdjustmentInformation OrElse Not plotPoint.DiscardedInAdjustment Then

        AddPointToChart(plotPoint)
        Dim saveAnotherCurve As Boolean = String.IsNullOrEmpty(visibleCurveName) OrElse plotPoint.CurveName = visibleCurveName
        If _plotInstance.IsCycleIncluded(plotPoint.FileNumber, plotPoint.CycleNumber) AndAlso _plotInstance.PlotSettings.IsInSelectedCurveNames(plotPoint.CurveName) AndAlso saveAnotherCurve Then
          pointVisibleInChart = True
          plotPoint.Visible = True
          plotPoint.LabelVisible = _plotInstance.PlotSettings.LabelsVisible
        Else
          plotPoint.Visible = False
        End If

      End If
    Next
  End Sub

  ''' <summary>
  ''' In ranking mode, removes the cursors and labels of the previous draw, then draws one line and
  ''' label per ranking, sorted by name. The lowest range gets no line. The table maps each cursor
  ''' ID to its label, which may be Nothing.
  ''' </summary>
  Private Sub DrawRankingLines()
    Dim cursorId As Integer
    Dim label As BchartLib.bcPointItem
    If RankingCutOff.RankingMode = RankingMode.Ranking Then
      For Each cursorId In _rankingLinesCursorTable.Keys
        BChart5.cCursorDelete(_bchart.lChart, cursorId)
      Next
      For Each label In _rankingLinesCursorTable.Values
        If (Not label Is Nothing) Then
          BChart5.cPointRemove(_bchart.lChart, label)
        End If
      Next
      _rankingLinesCursorTable.Clear()
      For Each ranking As Ranking In (From r In RankingCutOff.RankingList Order By r.Name)
        If Not ranking.IsLowestRange Then
          cursorId = CreateRankingLine(ranking.Level, ranking.Color)
          ranking.CursorId = cursorId
          label = CreateRankingLabel(ranking, ranking.Color, cursorId)
          _rankingLinesCursorTable.Add(cursorId, label)
        End If
      Next
    End If
  End Sub


  ''' <summary>
  ''' In cut-off mode, deletes the previous cursor and draws a red line at the current level. -1
  ''' marks that no cursor exists.
  ''' </summary>
  Private Sub DrawCutOFfLine()
    If RankingCutOff.RankingMode = RankingMode.CutOff Then
      If CurrentCutOff.CursorId > 0 Then
        BChart5.cCursorDelete(_bchart.lChart, CurrentCutOff.CursorId)
      End If
      CurrentCutOff.CursorId = -1

      ' Double.Equals treats NaN as equal to NaN, unlike the = operator, so this test really
      ' detects an unset level.
      If Not CurrentCutOff.Level.Equals(Double.NaN) Then
        CurrentCutOff.CursorId = CreateRankingLine(CurrentCutOff.Level, Color.Red)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Selects every value-grid row whose column 1 text equals one of the given curve names.
  ''' Duplicated names select all their rows.
  ''' </summary>
  Public Sub SetSelection(ByVal selectedItems As Specialized.StringCollection)
    _valueGridControl.Selections.Clear()
    For Each curveName As String In selectedItems
      For i As Integer = 1 To _valueGridControl.RowCount
        If curveName.Equals(CStr(_valueGridControl.Item(i, 1).CellValue)) Then
          _valueGridControl.Selections.SelectRange(GridRangeInfo.Row(i), True)
        End If
      Next
    Next
    _valueGridControl.Refresh()
  End Sub

  ''' <summary>
  ''' Reads column 1 of every selected row, in the form SetSelection takes. A name appears once for
  ''' each of its selected rows.
  ''' </summary>
  Private Function StoreSelections() As Specialized.StringCollection
    Dim selections As New Specialized.StringCollection
    Dim selectionInfos As GridRangeInfoList = _valueGridControl.Selections.GetSelectedRows(True, False)
    For Each selectionInfo As GridRangeInfo In selectionInfos
      Dim top As Integer = selectionInfo.Top
      Dim bottom As Integer = selectionInfo.Bottom
      For rowIndex As Integer = top To bottom
        selections.Add(_valueGridControl.Item(rowIndex, 1).CellValue.ToString)
      Next
    Next
    Return selections
  End Function

  ''' <summary>
  ''' Maps the two Booleans onto ResizeToFit's option flags; with both False no options are passed.
  ''' </summary>
  Public Shared Sub ResizeColumnsToFitContents(ByVal grid As GridControl, _
                                               ByVal top As Integer, _
                                               ByVal left As Integer, _
                                               ByVal bottom As Integer, _
                                               ByVal right As Integer, _
                                               ByVal includeHeaders As Boolean, _
                                               ByVal includeCoveredCells As Boolean)
    If includeHeaders And includeCoveredCells Then
      grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), GridResizeToFitOptions.IncludeHeaders Or GridResizeToFitOptions.IncludeCoveredCells)
    ElseIf includeHeaders Then
      grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), GridResizeToFitOptions.IncludeHeaders)
    ElseIf includeCoveredCells Then
      grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right), GridResizeToFitOptions.IncludeCoveredCells)
    Else
      grid.ColWidths.ResizeToFit(GridRangeInfo.Cells(top, left, bottom, right))
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds the parameter grid: the two name columns, then three linear or five 4-parameter
  ''' columns, then one row per fitted curve. When the grid is switched off it is cleared and hidden
  ''' first but still rebuilt. Visibility is set again at the end. The grid is writable only while
  ''' it is being filled.
  ''' </summary>
  Private Sub UpdateParameterGrid()
    Dim headers As New ArrayList
    Dim headersAlign As New ArrayList
    Dim rowIndex As Integer = 1
    Dim rowCount As Integer

    If Not _plotInstance.PlotSettings.ShowParameterGrid Then
      _parameterGridWrapper.ClearCellsInGrid(True)
      SuspendLayout()
      _parameterGridControl.Visible = False
      ResumeLayout()
    End If
    _parameterGridWrapper.BeginUpdate()
    _parameterGridControl.ReadOnly = False
    headers.Add(_CURVE_NAME_TEXT)
    headersAlign.Add(_COL_ALIGN_LEFT)
    headers.Add(_FUNCTION_NAME_TEXT)
    headersAlign.Add(_COL_ALIGN_LEFT)

    If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear Then
      headers.Add(_SLOPE_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
      headers.Add(_INTERCEPT_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
      headers.Add(_R2_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
    ElseIf _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter Then
      headers.Add(_RHI_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
      headers.Add(_RLO_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
      headers.Add(_A1_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
      headers.Add(_A2_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
      headers.Add(_CHI2_TEXT)
      headersAlign.Add(_COL_ALIGN_RIGHT)
    End If

    ' Rows are dropped before the column count changes, so no old fit rows remain. rowCount holds
    ' the header count, which is the column count.
    _parameterGridControl.RowCount = 0
    rowCount = headers.Count
    _parameterGridControl.ColCount = rowCount
    For cellIndex As Integer = 1 To rowCount
      _parameterGridControl.Item(0, cellIndex).CellValue = CStr(headers(cellIndex - 1))
      _parameterGridControl.ColStyles(cellIndex).HorizontalAlignment = CInt(headersAlign(cellIndex - 1))
    Next
    ' Rows are filled only when fitted curves are plotted; otherwise only the headers remain.
    If _plotInstance.PlotSettings.PlotFittedCurves Then
      _parameterGridControl.RowCount = _plotInstance.FittedCurves.Count
      For Each item As FittedCurveItem In _plotInstance.FittedCurves
        _parameterGridControl.Item(rowIndex, 1).CellValue = item.Key
        If item.Valid Then
          If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear Then
            _parameterGridControl.Item(rowIndex, 2).Text = _CURVE_FITTING_LINEAR
          ElseIf _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter Then
            _parameterGridControl.Item(rowIndex, 2).Text = _CURVE_FITTING_PARAMETER
          End If
          ' Parameter values start at column 3. Two linear values fill columns 3 and 4 with R² in
          ' 5; four 4-parameter values fill 3 to 6 with Chi² in 7.
          For i As Integer = 3 To item.ParameterValues.Count + 2
            _parameterGridControl.Item(rowIndex, i).CellValue = item.ParameterValues(i - 3).ToString(_NUMERICAL_FORMAT_G4)
          Next
          If _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter Then
            ' A Chi² of zero or less is shown as N/A rather than as a number.
            If item.Chi2 > 0 Then
              _parameterGridControl.Item(rowIndex, item.ParameterValues.Count + 3).CellValue = item.Chi2.ToString(_NUMERICAL_FORMAT_G4)
            Else
              _parameterGridControl.Item(rowIndex, item.ParameterValues.Count + 3).CellValue = "N/A"
            End If
          Else
            _parameterGridControl.Item(rowIndex, item.ParameterValues.Count + 3).CellValue = item.R2.ToString(_NUMERICAL_FORMAT_G4)
          End If
        Else
          ' A failed fit shows the error text in the Function column and colours the whole row
          ' red.
          _parameterGridControl.Item(rowIndex, 2).CellValue = "Fitting Failed" & item.ErrorMessage
          _parameterGridControl.RowStyles(rowIndex).TextColor = Color.Red
        End If
        rowIndex += 1
      Next
    End If
    _parameterGridWrapper.ResizeColumnsToFitContents(0, 0, _parameterGridControl.RowCount, _parameterGridControl.ColCount, True, False)
    _parameterGridWrapper.EndUpdate(True)
    _parameterGridControl.ReadOnly = True
    SuspendLayout()
    _parameterGridControl.Visible = _plotInstance.PlotSettings.ShowParameterGrid
    _parameterGridControl.BringToFront()
    ' The chart panel is brought to front after the grid, so it ends up above it.
    _chartPanel.BringToFront()
    ResumeLayout()
  End Sub

  ''' <summary>
  ''' Returns "Plot_" plus the topic name, for example "Plot_QCPlot". For result plots the settings
  ''' tab decides: tab 0 adjustment, tab 1 ranking/cut-off, any other curve fitting. Read-only
  ''' variants apply when _isResultView is set. Plot types not listed leave the topic at its default
  ''' value.
  ''' </summary>
  Private Function GetHelpTopic() As String
    Dim topic As Global.Solrato.S200.Evaluation.Plot.HelpTopic
    Select Case _plotInstance.EvaluationPlotType
      Case EvaluationPlotType.QCPlot
        topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.QCPlot
      Case EvaluationPlotType.ResultPlot
        If (_settingsTabControl.SelectedIndex = 0) Then
          If _isResultView Then
            topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.ReportPointAdjustmentReadOnly
          Else
            topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.ReportPointAdjustment
          End If
        ElseIf _settingsTabControl.SelectedIndex = 1 Then
          If _isResultView Then
            topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.RankingCutOffReadOnly
          Else
            topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.RankingCutOff
          End If
        ElseIf _isResultView Then
          topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.CurveFittingReadOnly
        Else
          topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.CurveFitting
        End If

      Case EvaluationPlotType.CleanScreen
        If _isResultView Then
          topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.CleanScreenReadOnly
        Else
          topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.CleanScreen
        End If

      Case EvaluationPlotType.BindingLevelScreen
        If _isResultView Then
          topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.BindingLevelScreenReadOnly
        Else
          topic = Global.Solrato.S200.Evaluation.Plot.HelpTopic.BindingLevelScreen
        End If

    End Select
    Return "Plot_" & topic.ToString()
  End Function

#End Region
End Class
