#Region "Imports"
Imports Solrato.Math
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.DataManagementBase.DataSetDataStructure
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.EvaluationEngine
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.Shared.PreferenceHandler
Imports Solrato.S200.SharedModules
Imports Solrato.S200.SharedModules.BChart5
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.Windows.Forms
Imports BchartLib
Imports Syncfusion.Windows.Forms.Grid

#End Region

Partial Friend Class PlotWindow
  Inherits MDIChildBaseForm

#Region "Methods 1"

#Region "ChartMouseEvents and chart methods"
  ''' <summary>
  ''' Handles a mouse down on the chart.
  ''' </summary>
  ''' <remarks>
  ''' 1. If enable ranging: Move a ranging line.
  ''' 2. Else Select a item in a grid list depending on if a information on a point
  '''    has been clicked. 
  ''' </remarks>
  Private Sub _bchart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _bchart.MouseDownEvent
    Try

      Dim bchart As AxBchartLib.AxBchart
      Dim clickedPoint As PlotPoint

      bchart = CType(sender, AxBchartLib.AxBchart)
      Dim valueGrid As GridControl = _valueGridControl

      'Clear the current selection in the grid
      valueGrid.Selections.Clear(False)
      Dim pointItem As IbcPointItem = Nothing

      'Initialize the selected point for the sensorgram custom menu
      _selectedPoint = Nothing


      'LEFT BUTTON
      If e.button = 1 Then
        ' The move handler reads this flag to drag the held line and to stop updating tooltips
        ' while the button is down.
        _leftMouseButtonDown = True

        'If the chart is not in the result view show - select ranging line
        If IsResultView = False Then
          'Get the cursor id at the given coordinates
          Dim cursorId As Integer = CoordinatesToCursor(_bchart.lChart, e.x, e.y)

          'if a cursor id is returned. Init current moving ranging line.
          If cursorId > 0 Then
            Cursor = Cursors.SizeNS
            _bchart.AutoZoom = False

            ' Each branch exits after taking hold of a line, so pressing on a line never also
            ' selects a data point. In RankingMode.None the press falls through to point
            ' selection.
            If RankingCutOff.RankingMode = RankingMode.Ranking Then
              'Handle ranking line moving
              _currentMovingRankingLine = (From r As Ranking In RankingCutOff.RankingList Where r.CursorId = cursorId _
                                Select r).FirstOrDefault
              'Put focus on ranging row in grid
              _rankingGridControl.Selections.Clear()
              For i As Integer = 1 To _rankingGridControl.RowCount
                ' Ranking rows are matched by the ranking Id stored in the Tag of column 1.
                If CType(_rankingGridControl(i, 1).Tag, Integer) = _currentMovingRankingLine.Id Then
                  _rankingGridWrapper.SelectRow(i)
                End If
              Next
              Exit Sub
            ElseIf RankingCutOff.RankingMode = RankingMode.CutOff Then
              'Handle cut-off line moving
              If CurrentCutOff.CursorId = cursorId Then
                _currentMovingCutOffLine = CurrentCutOff
              End If
              Exit Sub
            End If

          End If
        End If
        'Standard selection on sensorgram point

        If BChart5.cPt2Point(bchart.lChart, e.x, e.y, pointItem) <> 300 Then
          'point not found -> no point found -> should remove focus and selection in the grid
          BChart5.cCursorDeleteAll(bchart.lChart)
          ' cCursorDeleteAll removes every chart cursor, including the ranking and cut-off lines,
          ' so both are drawn again after a click that hits no point.
          DrawRankingLines()
          DrawCutOFfLine()
          Exit Sub
        End If

        Try
          ' Items that are not PlotPoint instances cannot be mapped to a grid row, so a failed
          ' cast ends the click without a selection.
          clickedPoint = CType(pointItem, PlotPoint)
        Catch ex As Exception
          Exit Sub
        End Try

        ' If no row's Tag matches the clicked point, the loop leaves rowIndex at RowCount + 1,
        ' which the check below uses to mean "not found".
        Dim rowIndex As Integer
        For rowIndex = 1 To valueGrid.RowCount
          If valueGrid(rowIndex, _TAG_COLUMN).Tag.ToString() = clickedPoint.Tag Then
            Exit For
          End If
        Next

        If rowIndex > valueGrid.RowCount Then
          Exit Sub
        End If

        valueGrid.CurrentCell.Deactivate(True)
        valueGrid.Selections.Clear()
        valueGrid.Selections.Add(GridRangeInfo.Row(rowIndex))

        valueGrid.ScrollCellInView(GridRangeInfo.Row(rowIndex))

        'RIGHT BUTTON
      ElseIf e.button = 2 Then
        CoordinatesToPoint(e.x, e.y, pointItem, _bchart)
        _selectedPoint = CType(pointItem, bcPointItem)

        Dim isCurve As Boolean
        ' A Tag that contains ":" marks a point on a curve. Only such points get the exclude and
        ' sensorgram menu items.
        If _selectedPoint IsNot Nothing AndAlso (_selectedPoint.Tag.IndexOf(":") >= 0) Then
          isCurve = True
        Else
          isCurve = False
        End If

        'ExcludeCycle
        If IsResultView = False Then
          SetChartCustomMenuVisible(_CUSTOM_MENU_EXCLUDE_CYCLE, isCurve, _bchart)
        Else
          SetChartCustomMenuVisible(_CUSTOM_MENU_EXCLUDE_CYCLE, False, _bchart)
        End If

        'Separator1
        SetChartCustomMenuVisible(_CUSTOM_MENU_SEPARATOR_1, isCurve, _bchart)

        'Sensorgram
        SetChartCustomMenuVisible(_CUSTOM_MENU_SENSORGRAM, isCurve, _bchart)
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Handles mouse move on the sensorgraf.
  ''' </summary>
  ''' <remarks>
  ''' 1. Show a tooltip for the actual point.
  ''' 2. If showing a ranging line has moved. Update the Y coordinate of the ranging
  '''    line.
  ''' </remarks>
  Private Sub _bchart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _bchart.MouseMoveEvent
    Try
      'Show Tooltip
      Dim pointItem As IbcPointItem = Nothing
      CoordinatesToPoint(e.x, e.y, pointItem, _bchart)
      Dim currentPoint As bcPointItem = CType(pointItem, bcPointItem)
      'For mouse down amd mouse move handling
      'or else it runs recursively
      Static lastMouseDownX As Integer = Integer.MinValue
      Static lastMouseDownY As Integer = Integer.MinValue

      If _leftMouseButtonDown = False Then
        If currentPoint IsNot Nothing Then
          ' Only points whose ItemData is 1 show a tooltip text.
          If pointItem.ItemData = 1 AndAlso _
             (lastMouseDownX <> e.x OrElse lastMouseDownY <> e.y) Then
            _tooltip.SetToolTip(_bchart, pointItem.TooltipText)
            lastMouseDownX = e.x
            lastMouseDownY = e.y
          End If
        Else
          If lastMouseDownX <> e.x OrElse lastMouseDownY <> e.y Then
            _tooltip.SetToolTip(_bchart, String.Empty)
            lastMouseDownX = e.x
            lastMouseDownY = e.y
          End If
        End If
      End If

      'Update y-coordinate of the ranging line with the same curveId as the point

      If IsResultView Then Exit Sub

      'Only look for cursors if not in ResultView
      Dim cursorId As Integer = CoordinatesToCursor(_bchart.lChart, e.x, e.y)
      With _bchart
        'If over the cursor - change mouse to moving mouse icon
        If cursorId > 0 Then
          Cursor = Cursors.SizeNS
        Else
          Cursor = Cursors.Default
        End If

        Dim xValue As Double
        Dim yValue As Double

        ' A line only moves while the left button is down and a line was taken at mouse down.
        If _leftMouseButtonDown = True Then
          'Update the ranging line if effected
          If RankingCutOff.RankingMode = RankingMode.Ranking Then
            If _currentMovingRankingLine IsNot Nothing Then
              Cursor = Cursors.SizeNS
              ' Converts the mouse pixel position to chart coordinates, so the cursor and Level
              ' are set in data units.
              .DP2UP(e.x, e.y, xValue, yValue)
              BChart5.cCursorMove(_bchart.lChart, _currentMovingRankingLine.CursorId, xValue, yValue)
              ' The label point kept for this cursor is moved to the same height and kept above
              ' the line.
              Dim label As bcPointItem = _rankingLinesCursorTable.Item(_currentMovingRankingLine.CursorId)
              label.y = CSng(yValue)
              label.LabelPlacement = piLabelPlacement.plAbovePoint
              _bchart.Refresh()
              _currentMovingRankingLine.Level = yValue
            End If
          ElseIf RankingCutOff.RankingMode = RankingMode.CutOff Then
            'Update the cut off line if effected
            If _currentMovingCutOffLine IsNot Nothing Then
              ' The cut-off line has no label point; only its cursor and Level follow the mouse.
              Cursor = Cursors.SizeNS
              .DP2UP(e.x, e.y, xValue, yValue)
              BChart5.cCursorMove(_bchart.lChart, _currentMovingCutOffLine.CursorId, xValue, yValue)
              _currentMovingCutOffLine.Level = yValue
            End If
          End If
        End If
      End With
        Catch ex As Exception
          ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
  End Sub

  ''' <summary>
  ''' Handles a click on the sonsorgram custom menu.
  ''' </summary>
  ''' <remarks>
  ''' Excludes the clicked point or draws a sensorgram with the curve that on which the
  ''' point lies.
  ''' </remarks>
  Private Sub _bchart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _bchart.CustomMenu
    Dim selectedCurves As New ArrayList
    Dim incState As New ArrayList
    Try
      ' The cases match the custom menu ids 10 to 13: caption settings, labels toggle, exclude
      ' cycle and sensorgram.
      Select Case e.nID
        'Caption Settings...
        Case _CUSTOM_MENU_CAPTION
          Dim dlg As New CaptionDialog
          dlg.ShowModal(Me, _plotInstance.PlotSettings.PlotName, _
            _plotInstance.PlotSettings.ShowCaption, _plotInstance.PlotSettings.CustomCaption, _
            _plotInstance.PlotSettings.ShowCustomCaption)


          UpdateChart()
        'Labels
        Case _CUSTOM_MENU_LABELS
          If _plotInstance.PlotSettings.LabelsVisible Then
            SetChartCustomMenuChecked(_CUSTOM_MENU_LABELS, False, _bchart)
            _plotInstance.PlotSettings.LabelsVisible = False
            UpdateChart()
          Else
            SetChartCustomMenuChecked(_CUSTOM_MENU_LABELS, True, _bchart)
            _plotInstance.PlotSettings.LabelsVisible = True
            UpdateChart()
          End If

        'Exclude cycle
        Case _CUSTOM_MENU_EXCLUDE_CYCLE
          If _selectedPoint IsNot Nothing Then
            Try
              ' The Finally block turns the controls on again even when excluding the curve
              ' throws.
              EnableControls(False)

              incState.Add(_selectedPoint.Tag)
              _plotInstance.SetCurvesIncludeState(incState, False)
              ' Statistics are only recomputed in ranking mode. In fragment screen the cut-off
              ' list is refreshed instead.
              If RankingCutOff.RankingMode = RankingMode.Ranking Then
                RankingCutOff.UpdateStatistics()
              End If
              If _plotInstance.PlotSettings.IsFragmentScreen Then
                UpdateCutOffListControl()
              End If

            Finally
              EnableControls(True)
            End Try
          End If
        'Sensorgram
        Case _CUSTOM_MENU_SENSORGRAM
          If _selectedPoint IsNot Nothing Then
            selectedCurves.Add(_selectedPoint.Tag)
            'When a sensorgram window is about to be opened, remove pre-existing tooltip
            removeTooltip()
            _plotInstance.ShowSensorgram(Me, selectedCurves)
          End If
      End Select


    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Get the curve cursor at given coordinates.
  ''' </summary>
  ''' <param name="chart">The handle of the chart.</param>
  ''' <param name="xCoordinate">x coordinate on the chart.</param>
  ''' <param name="yCoordinate">y coordinate on the chart.</param>
  ''' <returns>Cursor Id.</returns>
  Private Function CoordinatesToCursor(ByVal chart As Integer, ByVal xCoordinate As Integer, _
  ByVal yCoordinate As Integer) As Integer
    ' Negative return values are errors. 0 means no cursor, and a positive value is the cursor id.
    Dim c As Integer = BChart5.cPt2Cursor(chart, xCoordinate, yCoordinate)
    If c < 0 Then Throw New BChartException("cPt2Cursor", c)

    Return c
  End Function
#End Region

#Region "Ranging Panel Methods"
  ''' <summary>
  ''' Handles a click on the NewRanging button.
  ''' </summary>
  ''' <remarks>
  ''' Show RangeSettingsDialog and update the grid, draw ranging lines, select the newly
  ''' added ranging line and update the chart.
  ''' </remarks>
  Private Sub OnNewRankingButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _newRankingButton.Click
    Dim newRankingDialog As RankingSettingsDialog = New RankingSettingsDialog
    ' -1 as the ranking id makes the dialog add a new ranking rather than edit one.
    If newRankingDialog.DoModal(Me, RankingCutOff, _numericalFormat, -1) = DialogResult.OK Then
      UpdateRankingGrid()
      DrawRankingLines()

      'Select newly added ranging in the grid
      Dim maxRanging As Integer = (From r As Ranking In Me.RankingCutOff.RankingList _
                        Select r.Id).Max

      For i As Integer = 1 To _rankingGridControl.RowCount
        If CType(_rankingGridControl(i, 1).Tag, Integer) = maxRanging Then
          _rankingGridWrapper.SelectRow(i)
          Exit For
        End If
      Next

      ' The Ranking column is added to the value grid columns only once.
      If Not _plotInstance.PlotSettings.ValueGridColumnListChecked.Contains("Ranking") Then
        _plotInstance.PlotSettings.ValueGridColumnListChecked.Add("Ranking")
      End If

      UpdateGridsAndChart()
    End If
  End Sub
#End Region

#Region "Ranking & Cutoff Panel"
  ''' <summary>
  ''' Handles "None" radio button check.
  ''' </summary>
  ''' <remarks>
  ''' Set ranking mode to RankingMode.None and hide both ranking and cut-off panel. Clear
  ''' ranking list so no ranking lines are added. Update value grid and the chart.
  ''' </remarks>
  Private Sub OnNoneRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If _noneRadioButton.Checked Then
      RankingCutOff.RankingMode = RankingMode.None
      _rankingPanel.Visible = False
      _cutOffPanel.Visible = False
      ' Clearing the list and the grid rows leaves no ranking lines to draw.
      RankingCutOff.RankingList.Clear()
      _rankingGridControl.RowCount = 0

      ClearRankingCutOffColumns()

      UpdateGridsAndChart()
    End If
  End Sub

  ''' <summary>
  ''' Handles "Ranking" radio button check.
  ''' </summary>
  ''' <remarks>
  ''' Set ranking mode to RankingMode.Ranking and show ranking panel and hide cut-off
  ''' panel. Add Ranking column and remove Cut-off column from value grid. Update
  ''' ranking grid. Initialise value grid and draw the chart.
  ''' </remarks>
  Private Sub OnRankingRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If _rankingRadioButton.Checked Then
      RankingCutOff.RankingMode = RankingMode.Ranking
      _cutOffPanel.Visible = False
      _rankingPanel.Visible = True

      'Remove cutOff column if ranking button is checked
      _plotInstance.PlotSettings.RemoveRankingCutOffColumn("Cut-off")

      AddRankingCutOffColumn("Ranking")

      UpdateRankingGrid()
      InitializeValueGrid()
      UpdateGridsAndChart()
    End If

  End Sub

  ''' <summary>
  ''' Handles "CutOff" radio button check.
  ''' </summary>
  ''' <remarks>
  ''' Initialise cut-off. Set ranging mode to RankingMode.CutOff. Update cut-off, show
  ''' cut-off panel and hide ranging panel. Nothing is done for fragment screen. 
  ''' Remove Ranging and Ranging value column and add Cut-off column to value grid. Draw
  ''' cut-off line, initialise the value grid and update the grids and chart.
  ''' </remarks>
  Private Sub OnCutOffRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If _cutOffRadioButton.Checked Then
      ' In fragment screen this handler changes nothing; the mode stays as it was.
      If Not _plotInstance.PlotSettings.IsFragmentScreen Then
        RankingCutOff.RankingMode = RankingMode.CutOff


        CurrentCutOff.CutOffMode = CutOffMode.Automatic

        RankingCutOff.NumericalFormat = GetNumericalFormat()
        ' With a valid control sample series the automatic level is set from it. Without one,
        ' manual mode is selected.
        If RankingCutOff.FirstValidControlSampleSeries IsNot Nothing Then
          CurrentCutOff.ControlSampleSeries = RankingCutOff.FirstValidControlSampleSeries
          CurrentCutOff.SetDefaultFromControlSampleSeries()
          _autoCutOffRadioButton.Checked = True
          _manualCutOffRadioButton.Checked = False
        Else
          _manualCutOffRadioButton.Checked = True
          _autoCutOffRadioButton.Checked = False
        End If
        UpdateCutOff()

        _rankingPanel.Visible = False
        _cutOffPanel.Visible = True

        ' Automatic cut-off can only be chosen when there is at least one control sample.
        _autoCutOffRadioButton.Enabled = (RankingCutOff.ControlSamplesTable.Count > 0)

        'Remove Ranging and Rangin value column and add cutOff column
        _plotInstance.PlotSettings.RemoveRankingCutOffColumn("Ranking")
        _plotInstance.PlotSettings.RemoveRankingCutOffColumn("Ranking value")
        AddRankingCutOffColumn("Cut-off")

        'Draw the Cut Off
        DrawCutOFfLine()
        InitializeValueGrid()
        UpdateGridsAndChart()

      End If
    End If

  End Sub

  ''' <summary>
  ''' Handles "AutoCutOff" radio button check.
  ''' </summary>
  ''' <remarks>
  ''' Enable Auto Cutoff panel. Set cutoff mode to CutOffMode.Automatic and update cut-
  ''' off. 
  ''' </remarks>
  Private Sub OnAutoCutOffRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If _autoCutOffRadioButton.Checked Then
      _autoCutOffPanel.Enabled = True
      CurrentCutOff.CutOffMode = CutOffMode.Automatic

      If RankingCutOff.FirstValidControlSampleSeries IsNot Nothing Then
        CurrentCutOff.ControlSampleSeries = RankingCutOff.FirstValidControlSampleSeries
        ' The combo box and labels are only updated when the combo holds items.
        If _cutOffControlSamplesComboBox.Items.Count > 0 Then
          _cutOffControlSamplesComboBox.SelectedItem = RankingCutOff.ControlSamplesTable.Item(CurrentCutOff.ControlSampleSeries.SampleName)
          ' Level.Equals(Double.NaN) is used because an = comparison with NaN is always False;
          ' Equals is True when Level is NaN, which marks a level that is not set.
          If CurrentCutOff.Level.Equals(Double.NaN) Then
            _cutOffLevelLabel.Text = "NA"
          Else
            _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(_numericalFormat)
          End If

          CurrentCutOff.UpdateStDevOffset()

          _noStDevLabel.Text = CurrentCutOff.NrOfStDev.ToString(_numericalFormat)

          DrawCutOFfLine()
        End If
      Else
        'No control sample
        CurrentCutOff.ControlSampleSeries = RankingCutOff.ControlSamplesTable.Values(0)
        _cutOffControlSamplesComboBox.SelectedItem = RankingCutOff.ControlSamplesTable.Values(0)

      End If
      If CurrentCutOff.NrOfStDev.Equals(Double.NaN) Then
        _noStDevLabel.Text = "NA"
      Else
        _noStDevLabel.Text = CurrentCutOff.NrOfStDev.ToString(_numericalFormat)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Handles "Manual" radio button check.
  ''' </summary>
  Private Sub OnManualCutOffRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If _manualCutOffRadioButton.Checked Then
      _autoCutOffPanel.Enabled = False
      CurrentCutOff.CutOffMode = CutOffMode.Manual
      _noStDevLabel.Text = "NA"
      ' A level that is not set is replaced by the default level of the visible curve, so manual
      ' mode always starts from a number.
      If CurrentCutOff.Level.Equals(Double.NaN) Then
        CurrentCutOff.Level = _plotInstance.GetDefaultCutOffLevel(GetVisibleCurveName())
      End If
      _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(_numericalFormat)
      DrawCutOFfLine()
      InitializeValueGrid()

      UpdateGridsAndChart()
    End If
  End Sub
#End Region

#Region "Ranking grid"
  ''' <summary>
  ''' Handles CurrentCellActivating on ranking grid.
  ''' </summary>
  ''' <param name="e">CurrentCellActivatingEventArgs</param>
  ''' <remarks>
  ''' Prevent clicks in cells other than ColIndex 0 (the color cell).
  ''' </remarks>
  Private Sub _rankingGridControl_CurrentCellActivating(ByVal sender As System.Object, _
    ByVal e As GridCurrentCellActivatingEventArgs) Handles _rankingGridControl.CurrentCellActivating
    Try
      ' Forcing column 0 means only the color cell can ever become the current cell.
      e.ColIndex = 0
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  ''' <summary>
  ''' Handles CurrentCellMoving on ranking grid.
  ''' </summary>
  ''' <param name="e">CurrentCellMovingEventArgs.</param>
  ''' <remarks>
  ''' Prevent navigation except for clicks in the ColIndex of the color cell.
  ''' </remarks>
  Private Sub _rankingGridControl_CurrentCellMoving(ByVal sender As System.Object, _
    ByVal e As GridCurrentCellMovingEventArgs) Handles _rankingGridControl.CurrentCellMoving
    Try
      ' As above, moves are redirected to column 0.
      e.ColIndex = 0
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  ''' <summary>
  ''' Handles MouseDowm on ranging grid.
  ''' </summary>
  ''' <remarks>
  ''' Take care of selection handling.
  ''' </remarks>
  Private Sub OnRankingGridControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _rankingGridControl.MouseDown
    Dim rowIndex As Integer
    Dim columnIndex As Integer
    Dim gridList As New GridRangeInfoList
    Try
      Dim grid As GridControl = CType(sender, GridControl)
      If e.Button = MouseButtons.Right Then
        grid.PointToRowCol(New Point(e.X, e.Y), rowIndex, columnIndex)
        grid.Selections.GetSelectedRanges(gridList, True)
        ' A right click outside the current selection moves the selection to the clicked cell. A
        ' click inside keeps a multi-row selection.
        If Not gridList.AnyRangeIntersects(GridWrapper.CreateCellRange(rowIndex, columnIndex, rowIndex, columnIndex)) Then
          grid.Selections.Clear()
          grid.CurrentCell.MoveTo(rowIndex, columnIndex)
        End If
        '--- end selection handling

        gridList = grid.Selections.GetSelectedRows(False, True)

        ' Row 0 is the header and -1 is outside the grid; neither shows the context menu.
        If rowIndex = 0 Or rowIndex = -1 Then
          'nothing to do
        Else
          'ranging grid context menu
          _rankingGridWrapper.ShowContextMenu(sender, e)
        End If

      End If

    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Handles SelectionChanged on ranging grid.
  ''' </summary>
  ''' <remarks>
  ''' Enable ranging edit and delete buttons.
  ''' </remarks>
  Private Sub OnRankingGridControl_SelectionChanged(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs) Handles _rankingGridControl.SelectionChanged
    If _rankingGridControl.Selections Is Nothing OrElse Me.IsResultView Then
      'Disable both buttons
      _editRankingButton.Enabled = False
      _deleteRankingButton.Enabled = False
      Exit Sub
    End If

    ' Top 0 is the header row, which has no ranking Id in its Tag.
    If _rankingGridControl.Model.SelectedRanges.ActiveRange.Top <> 0 Then 'if title row is not selected
      Dim activeRow As Integer = _rankingGridControl.Model.SelectedRanges.ActiveRange.Top
      Dim rankingID As Integer = Integer.Parse(_rankingGridControl(activeRow, 1).Tag.ToString)
      Dim selectedRanking As Ranking = (From r As Ranking In Me.RankingCutOff.RankingList _
                        Where r.Id = rankingID _
                        Select r).FirstOrDefault
      ' The lowest range can never be deleted, so its delete button stays off.
      _deleteRankingButton.Enabled = Not selectedRanking.IsLowestRange
    End If
    ' Edit is turned on even when the header row is the active range.
    _editRankingButton.Enabled = True
  End Sub

  ''' <summary>
  ''' Handles a click on the EditRange button next to the ranging grid.
  ''' </summary>
  ''' <remarks>
  ''' Update grid, draw ranging lines. Update chart.
  ''' </remarks>
  Private Sub OnEditRankingButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _editRankingButton.Click
    Dim activeRow As Integer = _rankingGridControl.Model.SelectedRanges.ActiveRange.Top
    ' A row without a Tag holds no ranking, so there is nothing to edit.
    If _rankingGridControl(activeRow, 1).Tag Is Nothing Then Exit Sub
    Dim rankingID As Integer = Integer.Parse(_rankingGridControl(activeRow, 1).Tag.ToString)

    Dim newRankingDialog As RankingSettingsDialog = New RankingSettingsDialog
    ' The selected ranking Id is passed so the dialog edits that ranking.
    If newRankingDialog.DoModal(Me, RankingCutOff, _numericalFormat, rankingID) = DialogResult.OK Then
      UpdateRankingGrid()
      DrawRankingLines()
      UpdateGridsAndChart()
    End If

    'Keep selection in ranging grid
    _rankingGridWrapper.SelectRow(activeRow)
  End Sub

  ''' <summary>
  ''' Handles a click on the DeleteRange button next to the ranging grid.
  ''' </summary>
  ''' <remarks>
  ''' Delete selected ranging line, update chart and the default ranging and the individual
  ''' ranging.
  ''' </remarks>
  Private Sub OnDeleteRankingButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _deleteRankingButton.Click
    Dim activeRow As Integer = _rankingGridControl.Model.SelectedRanges.ActiveRange.Top

    Dim v As Object = _rankingGridControl(activeRow, 1).Tag
    ' A row without a Tag holds no ranking, so nothing is deleted.
    If v IsNot Nothing Then
      Dim selectedRangingID As Integer = Integer.Parse(v.ToString)

      Dim r As Ranking = (From m As Ranking In Me.RankingCutOff.RankingList _
                         Where m.Id = selectedRangingID _
                         Select m).FirstOrDefault

      RankingCutOff.RankingList.Remove(r)

      ' If only one ranking is left after the removal, the list is emptied, so a single remaining
      ' range is never kept alone.
      If Me.RankingCutOff.RankingList.Count = 1 Then
        Me.RankingCutOff.RankingList.Clear()
      End If

      UpdateRankingGrid()
      DrawRankingLines()
      UpdateGridsAndChart()

      ' Both buttons are turned off because no ranking row is selected after the delete.
      _editRankingButton.Enabled = False
      _deleteRankingButton.Enabled = False
    End If
  End Sub
#End Region  'Ranking grid

#Region "CutOff panel"
  ''' <summary>
  ''' Handles control sample combo selection change.
  ''' </summary>
  ''' <remarks>
  ''' Update cut-off. Update grid and chart.
  ''' </remarks>
  Private Sub OnCutOffControlSamplesComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    If RankingCutOff.ControlSamplesTable.Count > 0 Then
      CurrentCutOff.ControlSampleSeries = CType(_cutOffControlSamplesComboBox.SelectedItem, ControlSampleSeries)
      CurrentCutOff.SetDefaultFromControlSampleSeries()
      If CurrentCutOff.Level.Equals(Double.NaN) Then
        _cutOffLevelLabel.Text = "NA"
      Else
        _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(_numericalFormat)
      End If

      ' Manual mode never shows a number of standard deviations.
      If CurrentCutOff.CutOffMode = CutOffMode.Manual OrElse CurrentCutOff.NrOfStDev.Equals(Double.NaN) Then
        _noStDevLabel.Text = "NA"
      Else
        _noStDevLabel.Text = CurrentCutOff.NrOfStDev.ToString(_numericalFormat)
      End If
      UpdateGridsAndChart()
    End If
  End Sub

  ''' <summary>
  ''' Handles click on cut-off setting button next to cut-off panel.
  ''' </summary>
  ''' <remarks>
  ''' Show CutOFfSettingsDialog and take action depending on OK or not OK.
  ''' </remarks>
  Private Sub OnEditCutOffButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _editCutOffButton.Click
    Dim cutOffSettingDialog As CutOffSettingsDialog = New CutOffSettingsDialog
    ' The dialog edits a copy, so Cancel leaves CurrentCutOff unchanged. On OK only NrOfStDev is
    ' taken in automatic mode and only Level in manual mode.
    Dim editedCutOff As CutOff = New CutOff(CurrentCutOff)
    If cutOffSettingDialog.DoModal(Me, editedCutOff, _NUMERICALFORMAT) = DialogResult.OK Then
      If CurrentCutOff.CutOffMode = CutOffMode.Automatic Then
        CurrentCutOff.NrOfStDev = editedCutOff.NrOfStDev
        If CurrentCutOff.NrOfStDev.Equals(Double.NaN) Then
          _noStDevLabel.Text = "NA"
          _cutOffLevelLabel.Text = "NA"
        Else
          _noStDevLabel.Text = CurrentCutOff.NrOfStDev.ToString(_NUMERICALFORMAT)
        End If

      Else
        CurrentCutOff.Level = editedCutOff.Level
      End If
      If CurrentCutOff.Level.Equals(Double.NaN) Then
        _cutOffLevelLabel.Text = "NA"
      Else
        _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(_numericalFormat)
      End If

      UpdateGridsAndChart()
      ' The line is drawn after the grids and chart are updated with the new level.
      DrawCutOFfLine()
    End If
  End Sub

  ''' <summary>
  ''' CutOff value has been changed in the cut-off list control.
  ''' </summary>
  ''' <remarks>
  ''' This handler only handles changes that are not launched from the mouse move event
  ''' handler. Update cut-off and event args are created by the cut-off list control
  ''' Level.Set  to reduce reloops.
  ''' </remarks>
  Private Sub _cutOffListControl_CutOffChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _cutOffListControl.CutOffChanged, _cutOffListControl.CheckedChanged
    Try
      ' This handler also receives CheckedChanged, which passes plain EventArgs. TryCast gives
      ' Nothing there, so only a CutOffChanged event with a curve name and level writes a level.
      Dim cutOffEventArgs As CutOffChangedEventArgs = TryCast(e, CutOffChangedEventArgs)
      If cutOffEventArgs IsNot Nothing Then
        _plotInstance.GetCutOff(cutOffEventArgs.CurveName).Level = cutOffEventArgs.Level
      End If

      UpdateGridsAndChart()
      DrawCutOFfLine()
      UpdateCutOffListControl()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Update the value in the cut-off list control if a change is made directly in the 
  ''' CutOffList control.
  ''' </summary>
  ''' <remarks>
  ''' Called from cut-off list control.
  ''' </remarks>
  Private Sub _cutOffListControl_CutOffUpdating(ByVal sender As Object, ByVal e As CutOffEventArgs) Handles _cutOffListControl.CutOffUpdating
    Try
      ' The list control is given the stored level of that curve back.
      _cutOffListControl.SetLevel(e.CurveName, _plotInstance.GetCutOff(e.CurveName).Level)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub
#End Region


#Region "UpdateLineCurosorLevel Events"
  ''' <summary>
  ''' Event from current moving ranging line that a value has been changed.
  ''' </summary>
  Private Sub OnCurrentMovingRankingLine_UpdateLevel(ByVal value As Double) Handles _currentMovingRankingLine.UpdateLevel
    For rowNr As Integer = 1 To _rankingGridControl.RowCount
      If CType(_rankingGridControl(rowNr, 1).Tag, Integer) = _currentMovingRankingLine.Id Then
        ' The ranking grid is read-only; it is opened only for writing the level into column 2 and
        ' then closed again.
        _rankingGridControl.ReadOnly = False
        _rankingGridControl(rowNr, 2).CellValue = value.ToString(_numericalFormat)

        _rankingGridControl.ReadOnly = True
        Exit For
      End If
    Next
  End Sub

  ''' <summary>
  ''' Event from cut-off line that the cut-off line level is changed.
  ''' </summary>
  ''' <remarks>
  ''' Update cut-off list control.
  ''' </remarks>
  Private Sub OnCurrentMovingCutOffLine_UpdatedCutOffLevel(ByVal level As Double) Handles _currentMovingCutOffLine.UpdatedCutOffLevel
    If CurrentCutOff.Level.Equals(Double.NaN) Then
      _cutOffLevelLabel.Text = "NA"
    Else
      _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(_numericalFormat)
    End If
    If _plotInstance.PlotSettings.IsFragmentScreen Then
      UpdateCutOffListControl()
    End If

    If CurrentCutOff.NrOfStDev.Equals(Double.NaN) Then
      _noStDevLabel.Text = "NA"
    Else
      ' The number of standard deviations is shown only in automatic mode.
      If CurrentCutOff.CutOffMode = CutOffMode.Automatic Then
        _noStDevLabel.Text = CurrentCutOff.NrOfStDev.ToString(_numericalFormat)
      Else
        _noStDevLabel.Text = "NA"
      End If
    End If
  End Sub
#End Region


#End Region
End Class
