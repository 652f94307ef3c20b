' Manages the plot window's cut-off panel, ranking grid, value-grid column layout, adjustment
' availability checks, plot-instance window events, annotation editing and binding-behavior
' sensitivity settings. UpdateCutOff fills the control-sample combo from
' RankingCutOff.ControlSamplesTable, keeps its selection in step with CurrentCutOff, writes the
' labels and then redraws the cut-off line. InitializeRankingGrid builds the grid's header once
' and hands off to UpdateRankingGrid, which refills the rows from RankingCutOff.RankingList. The
' two column lists in PlotSettings, ValueGridColumnListFull and ValueGridColumnListChecked, are
' shared state that AddRankingCutOffColumn, ClearRankingCutOffColumns and the annotation editor
' change before the value grid is rebuilt. The menu handlers catch every exception and show it
' through ExceptionManager.
Option Strict On
Option Explicit On

Imports System.Collections.Generic

Imports Syncfusion.Windows.Forms.Grid

Imports Solrato
Imports Solrato.Math
Imports Solrato.ExceptionManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ReportControl
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.S200.SharedModules.ViewData
Imports Solrato.S200.SharedModules.Utilities
Imports Solrato.S200.SharedModules.FormatData

Partial Friend Class PlotWindow
  Inherits MDIChildBaseForm

#Region "Fields"
#End Region

#Region "Cutoff functions"

  ''' <summary>
  ''' Rebuilds the control-sample combo and the cut-off labels from RankingCutOff and CurrentCutOff,
  ''' then redraws the line so the chart matches the labels.
  ''' </summary>
  Private Sub UpdateCutOff()
    _cutOffControlSamplesComboBox.Items.Clear()
    ' With no control samples an automatic cut-off has nothing to work from, so a placeholder item
    ' is selected, manual mode is forced and the automatic option is disabled.
    If RankingCutOff.ControlSamplesTable.Count = 0 Then
      _cutOffControlSamplesComboBox.Items.Add("No controls are available")
      _cutOffControlSamplesComboBox.SelectedIndex = 0
      _manualCutOffRadioButton.Checked = True
      _autoCutOffRadioButton.Enabled = False
    Else
      _cutOffControlSamplesComboBox.Items.AddRange(RankingCutOff.ControlSamplesTable.Values.ToArray())

      If Not _plotInstance.PlotSettings.IsFragmentScreen AndAlso CurrentCutOff.CutOffMode = CutOffMode.Automatic Then
        If Not CurrentCutOff.ControlSampleSeries Is Nothing AndAlso _
           RankingCutOff.ControlSamplesTable.Keys.Contains(CurrentCutOff.ControlSampleSeries.SampleName) Then
          ' Setting SelectedItem can change NrOfStDev through whatever reacts to the selection
          ' change, so the value is captured first and written back if it differs afterwards.
          Dim tmpStdev As Double = CurrentCutOff.NrOfStDev
          ' Items are compared by reference with Is, and the selection is only reassigned when a
          ' different item is selected.
          If Not _cutOffControlSamplesComboBox.SelectedItem Is RankingCutOff.ControlSamplesTable(CurrentCutOff.ControlSampleSeries.SampleName) Then
            _cutOffControlSamplesComboBox.SelectedItem = RankingCutOff.ControlSamplesTable(CurrentCutOff.ControlSampleSeries.SampleName)
          End If
          If CurrentCutOff.NrOfStDev <> tmpStdev Then
            CurrentCutOff.NrOfStDev = tmpStdev
          End If
        ElseIf CurrentCutOff.ControlSampleName <> "" Then
          ' The cut-off names a control sample that is no longer in the table, so the level is
          ' marked unknown and is shown below as "NA".
          CurrentCutOff.Level = Double.NaN
        Else
          ' Automatic mode with no control sample at all falls back to the first listed sample.
          _cutOffControlSamplesComboBox.SelectedIndex = 0
        End If
      Else
        If _cutOffControlSamplesComboBox.Items.Count > 0 Then
          ' In a fragment screen or in manual mode the first entry is simply selected.
          _cutOffControlSamplesComboBox.SelectedIndex = 0
        End If
      End If
    End If

    If CurrentCutOff.CutOffMode = CutOffMode.Automatic Then
      ' NaN.Equals(NaN) is True in .NET while NaN = NaN is False, so Equals is what detects a
      ' missing value here.
      If CurrentCutOff.NrOfStDev.Equals(Double.NaN) Then
        _noStDevLabel.Text = "NA"
      Else
        _noStDevLabel.Text = CurrentCutOff.NrOfStDev.ToString(_numericalFormat)
      End If
      If CurrentCutOff.Level.Equals(Double.NaN) Then
        _cutOffLevelLabel.Text = "NA"
      Else
        _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(_numericalFormat)
      End If
    Else
      ' In manual mode a standard-deviation count does not apply, so only the level is shown as a
      ' number.
      _noStDevLabel.Text = "NA"
      If CurrentCutOff.Level.Equals(Double.NaN) Then
        _cutOffLevelLabel.Text = "NA"
      Else
        _cutOffLevelLabel.Text = CurrentCutOff.Level.ToString(_numericalFormat)
      End If
    End If
    DrawCutOFfLine()
  End Sub

  'Init the ranking grid
  Private Sub InitializeRankingGrid()
    ' The context menu is filled with copy/paste entries by the wrapper that also manages grid
    ' updates below.
    Dim mnuCutOffList As ContextMenu = New ContextMenu
    _rankingGridWrapper = New GridWrapper(_rankingGridControl, Nothing)
    _rankingGridWrapper.AddCopyPasteMenu(mnuCutOffList, True, False, False, False, True)

    FormatGrid(_rankingGridControl, New ArrayList, New ArrayList, New ArrayList, _rankingGridWrapper)

    _rankingGridControl.ListBoxSelectionMode = SelectionMode.One
    ' The grid is made writable only while the header cells are set and is made read-only again
    ' once the header is done.
    _rankingGridControl.ReadOnly = False

    ' Column 0 is the row header, so the three data columns are 1 to 3: name, response level and
    ' value.
    _rankingGridControl.ColCount = 3
    _rankingGridControl(0, 1).CellValue = "Name"
    _rankingGridControl.ColStyles(1).HorizontalAlignment = GridHorizontalAlignment.Left
    _rankingGridControl(0, 2).CellValue = "Response"
    _rankingGridControl.ColStyles(2).HorizontalAlignment = GridHorizontalAlignment.Right
    _rankingGridControl(0, 3).CellValue = "Value"
    _rankingGridControl.ColStyles(3).HorizontalAlignment = GridHorizontalAlignment.Right
    _rankingGridControl.ReadOnly = True

    UpdateRankingGrid()
  End Sub

  Private Sub UpdateRankingGrid()
    ' Row 0 holds the header, so data rows start at 1 and RowCount equals the number of ranking
    ' items.
    Dim rowIndex As Integer = 1

    _rankingGridWrapper.BeginUpdate()
    _rankingGridControl.ReadOnly = False

    ' Remove all rows
    _rankingGridControl.RowCount = 0
    ' Setting RowCount to 0 first drops all old cells before the grid is resized to the new list.
    _rankingGridControl.RowCount = RankingCutOff.RankingList.Count

    ' Rows are sorted by level, highest first; Double.CompareTo places NaN below every number, so
    ' levels 2.5, NaN and 7.1 appear as 7.1, 2.5 and "NA".
    For Each rankingItem As Ranking In RankingCutOff.RankingList.OrderByDescending(Function(r) r.Level)
      _rankingGridControl(rowIndex, 1).CellValue = rankingItem.Name
      If rankingItem.Level.Equals(Double.NaN) Then
        _rankingGridControl(rowIndex, 2).CellValue = "NA"
      Else
        _rankingGridControl(rowIndex, 2).CellValue = rankingItem.Level.ToString(_numericalFormat)
      End If
      _rankingGridControl(rowIndex, 3).CellValue = rankingItem.Value.ToString
      ' The item Id is kept in the name cell's Tag so a row can be mapped back to its ranking
      ' item.
      _rankingGridControl(rowIndex, 1).Tag = rankingItem.Id

      rowIndex += 1
    Next
    _rankingGridWrapper.ResizeColumnsToFitContents(0, 0, _rankingGridControl.RowCount, _rankingGridControl.ColCount, True, False)

    _rankingGridWrapper.EndUpdate(True)
    _rankingGridControl.ReadOnly = True
    'Bring forward ranking grid
    SuspendLayout()
    ' The ranking grid is raised first and the chart panel after it, so the chart stays above the
    ' grid in z-order.
    _rankingGridControl.Visible = True
    _rankingGridControl.BringToFront()
    _chartPanel.BringToFront()
    ResumeLayout()
  End Sub

  ''' <summary>
  ''' Adds a column to both column lists unless the full list already has it, placing it after the
  ''' last of "Cycle", "X-Value" or "Y-Value" present in the checked list. Later matches override
  ''' earlier ones, so with checked [Cycle, Y-Value, Curve] and full [Cycle, X-Value, Y-Value,
  ''' Curve] the column goes to index 2 in checked and index 3 in full. With no match, both
  ''' positions stay 0.
  ''' </summary>
  Private Sub AddRankingCutOffColumn(ByVal columnName As String)
    Dim idx As Integer
    Dim newIdx As Integer
    Dim insertIdx As Integer

    Dim cValueGridColumnListFull As ArrayList = _plotInstance.PlotSettings.ValueGridColumnListFull
    Dim cValueGridColumnListChecked As ArrayList = _plotInstance.PlotSettings.ValueGridColumnListChecked

    If Not cValueGridColumnListFull.Contains(columnName) Then
      insertIdx = 0
      idx = cValueGridColumnListChecked.IndexOf("Cycle")
      If idx <> -1 Then
        insertIdx = idx + 1
        newIdx = cValueGridColumnListFull.IndexOf("Cycle") + 1
      End If

      idx = cValueGridColumnListChecked.IndexOf("X-Value")
      If idx <> -1 Then
        insertIdx = idx + 1
        newIdx = cValueGridColumnListFull.IndexOf("X-Value") + 1
      End If

      idx = cValueGridColumnListChecked.IndexOf("Y-Value")
      If idx <> -1 Then
        insertIdx = idx + 1
        newIdx = cValueGridColumnListFull.IndexOf("Y-Value") + 1
      End If

      ' A marker found in the checked list but not in the full list gives IndexOf -1 plus 1, so
      ' newIdx is already 0 in that case.
      If newIdx = -1 Then
        newIdx = 0
      End If

      cValueGridColumnListChecked.Insert(insertIdx, columnName)
      cValueGridColumnListFull.Insert(newIdx, columnName)
      ' "Ranking" always gets its "Ranking value" column placed directly after it in both lists.
      If columnName = "Ranking" Then
        cValueGridColumnListChecked.Insert(insertIdx + 1, "Ranking value")
        cValueGridColumnListFull.Insert(newIdx + 1, "Ranking value")
      End If
    End If

  End Sub

  ''' <summary>
  ''' Returns False for the absolute and baseline-difference response types and when no report point
  ''' has this name. Otherwise it returns True as soon as an included cycle has a Baseline keyword
  ''' that parses as a number.
  ''' </summary>
  Private Function AllowMWAdj(ByVal reportPointName As String) As Boolean
    If _plotInstance.PlotSettings.YAxisResponseType.ToUpper() = "Absolute Response".ToUpper() OrElse _
       _plotInstance.PlotSettings.YAxisResponseType.ToUpper() = "Baseline Difference (Cycle n+1 - Cycle n)".ToUpper() Then
      Return False
    Else
      ' The query also ranges over each cycle's injections, so a cycle without injections
      ' contributes no match.
      Dim resultRP = From c In _plotInstance.DataReader.Cycles, i In c.Injections, rp In c.Curves.AnyCurve.ReportPoints
                     Where TypeOf rp Is ReportPointItem AndAlso DirectCast(rp, ReportPointItem).Name = reportPointName
                     Select rp
      If resultRP.FirstOrDefault() Is Nothing Then
        Return False
      End If

      For Each cycle As CycleItem In _plotInstance.DataReader.Cycles
        If cycle.IsIncluded Then
          Dim baselineKW As KeywordItem = cycle.Curves.AnyCurve.GetKeyword(KeywordType.Baseline)
          Dim relResp As Double
          ' Only the success of the invariant-culture parse matters; the parsed value is not used.
          If Not baselineKW Is Nothing AndAlso Double.TryParse(baselineKW.Value, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, relResp) Then
            Return True
          End If
        End If
      Next cycle

      Return False
    End If
  End Function

  ''' <summary>
  ''' Returns True when an included cycle that has a Capture injection holds a report point of this
  ''' name timed between the earliest CaptureStarted and the earliest CaptureEnded start times. With
  ''' starts at 120 and 300 and an end at 250 the window is 120 to 250, so a point at 200 qualifies.
  ''' </summary>
  Private Function AllowCaptureAdj(ByVal reportPointName As String) As Boolean
    Dim rpsInCapture As List(Of ReportPointItem)
    Dim capture As Boolean

    If _plotInstance.PlotSettings.YAxisResponseType.ToUpper() = "Absolute Response".ToUpper() OrElse _
       _plotInstance.PlotSettings.YAxisResponseType.ToUpper() = "Baseline Difference (Cycle n+1 - Cycle n)".ToUpper() Then
      Return False
    Else
      For Each cycle As CycleItem In _plotInstance.DataReader.Cycles
        If cycle.IsIncluded Then
          rpsInCapture = (From rp In cycle.Curves.AnyCurve.ReportPoints
                          Where Not rp Is Nothing AndAlso DirectCast(rp, ReportPointItem).Name = reportPointName
                          Select DirectCast(rp, ReportPointItem)).ToList()
          If rpsInCapture.Count > 0 Then
            For Each rp As ReportPointItem In rpsInCapture
              capture = (From inj In cycle.Injections
                            Where DirectCast(inj, InjectionItem).Type = InjectionType.Capture
                            Select inj).FirstOrDefault() IsNot Nothing

              If capture Then
                ' Both bounds start at Single.MaxValue so Min keeps the earliest marker, and a
                ' cycle with no CaptureStarted marker leaves a lower bound that no real time
                ' reaches.
                Dim captureStart As Single = Single.MaxValue
                Dim captureEnd As Single = Single.MaxValue
                For Each injData As InjectionItem In rp.Curve.Cycle.Injections
                  If injData.Type = InjectionType.CaptureEnded Then
                    captureEnd = System.Math.Min(captureEnd, injData.StartTime)
                  ElseIf injData.Type = InjectionType.CaptureStarted Then
                    captureStart = System.Math.Min(captureStart, injData.StartTime)
                  End If
                Next
                If rp.Time >= captureStart And rp.Time <= captureEnd And capture Then
                  Return True
                End If
              End If
            Next
          End If
        End If
      Next cycle
      Return False
    End If
  End Function


  ''' <summary>
  ''' True when any report point named by the Y-axis setting, taken from cycles with the Cutoff
  ''' purpose, belongs to an included cycle.
  ''' </summary>
  Friend Function AllowAFC() As Boolean
    Dim selectedRps As List(Of ReportPointItem)
    Dim selection As New DataSelection
    selection.AddCycleASP(CycleASP.Cutoff)
    selection.AddReportPoint(_plotInstance.PlotSettings.YAxisReportPointName)
    selectedRps = _plotInstance.DataReader.GetReportPoints(selection)
    For Each selectedRp As ReportPointItem In selectedRps
      If selectedRp.Curve.Cycle.IsIncluded Then
        Return True
      End If
    Next
    Return False
  End Function

  Friend Sub ClearRankingCutOffColumns()
    ' Removes the three ranking/cut-off columns and then rebuilds the value grid so the layout
    ' matches the shortened lists.
    _plotInstance.PlotSettings.RemoveRankingCutOffColumn("Ranking")
    _plotInstance.PlotSettings.RemoveRankingCutOffColumn("Ranking value")
    _plotInstance.PlotSettings.RemoveRankingCutOffColumn("Cut-off")
    InitializeValueGrid()
  End Sub

  ''' <summary>
  ''' Each caption shows the single value when its list has exactly one entry; an empty list or
  ''' several entries both show "&lt;Overlay&gt;".
  ''' </summary>
  Private Sub SetSpinSelectCaptions(ByVal theCurveNames As ArrayList, _
                                    ByVal theCycleTypes As ArrayList, _
                                    ByVal variableName As String, _
                                    ByVal theVariableValues As ArrayList)
    Dim result As Integer

    Dim assayStepPurposeDisplayName As String = PlotConfigSettings.GetDisplayName("AssayStepPurpose")
    Dim variableNameDisplayName As String

    Dim curveNameNbr As Integer = theCurveNames.Count

    If (curveNameNbr = 1) Then
      _curveNamesItemPreviousNext.Text = "Curve Name: " & CStr(theCurveNames.Item(0))
    Else
      _curveNamesItemPreviousNext.Text = "Curve Names: <Overlay>"
    End If

    ' Set labels for cycle types
    result = theCycleTypes.Count
    If (result = 1) Then
      _cycleTypesItemPreviousNext.Text = assayStepPurposeDisplayName & ": " & CStr(theCycleTypes.Item(0))
    Else
      _cycleTypesItemPreviousNext.Text = assayStepPurposeDisplayName & ": <Overlay>"
    End If

    variableNameDisplayName = PlotConfigSettings.GetDisplayName(variableName)

    result = theVariableValues.Count
    If (result = 1) Then
      _variableValuesItemPreviousNext.Text = variableNameDisplayName & ": " & CStr(theVariableValues.Item(0))
    Else
      _variableValuesItemPreviousNext.Text = variableNameDisplayName & ": <Overlay>"
    End If
  End Sub

#End Region

#Region "Plot"
  Private Sub _plotInstance_OnShow(ByVal parentForm As MdiParentBaseForm)
    ' Events that arrive after the window is disposed are ignored.
    If IsDisposed = False Then
      MdiParent = parentForm ' set correct MdiParent when assigning many plots to same variable
      Icon = _plotInstance.Icon
      Text = _plotInstance.Name
      ' A window that is not yet visible gets its ranking/cut-off handlers, unless it is a result
      ' view, and is maximized before it is shown.
      If Visible = False Then
        If Not IsResultView Then AddRankingCutOffHandlers()
        parentForm.SetChildWindowState(Me, FormWindowState.Maximized)
      End If


      ViewAdjustmentInfo()
      Show()
      Focus()

      ' The flag is cleared before the deferred update runs, so that update is applied only once,
      ' after the window is shown.
      If _pendingUpdate Then
        _pendingUpdate = False
        _plotInstance_OnUpdateData()
      End If

      ConfigureAccordingToPlotType()
      SyncAdjustmentMenuItemCheckedStateWithDataModel()
    End If

  End Sub

  Private Sub _plotInstance_OnCloseWindow()
    ' Clearing the flag before Close marks this close as one requested by the plot instance.
    _dontCloseMdiChild = False
    Close()
  End Sub

  Private Sub _plotInstance_OnUpdateData()
    UpdateGUI()
  End Sub


#End Region

#Region "Annotations"

  ''' <summary>
  ''' When the annotation editor reports a change, the "Annot:" columns are rebuilt from the current
  ''' annotations. With full [Cycle, Annot:A, Annot:B] and annotations A and C, the full list
  ''' becomes [Cycle, Annot:A, Annot:C]; Annot:C is added to the checked list as new, and Annot:B is
  ''' dropped from it.
  ''' </summary>
  Private Sub EditAnnotationsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Try

      ' Edits annotations in ValueGridControl and plotInstance.Annotations
      ' Updates the grid.
      ' Also removes any Annotations from plot that no longer applies
      Dim annotationMappings As New List(Of Dictionary(Of [Shared].Annotation, [Shared].Comment))
      For Each res As ResultPlotCurve In _plotInstance.PlotSettings.ResultPlotCurves
        annotationMappings.Add(res.AnnotationMappings)
      Next
      If AnnotationHandler.EditAndUpdateAnnotations(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.Runs), Me, _plotInstance.Annotations, annotationMappings, (_plotInstance.CreatedByPublishedMethod Or IsResultView)) Then
        Dim currentCursor As Cursor = Cursor
        Cursor = Cursors.WaitCursor
        Try
          ' Both lists are copied first because the PlotSettings lists are cleared and refilled
          ' below.
          Dim oldColumnList As List(Of String) = (From p In _plotInstance.PlotSettings.ValueGridColumnListFull
                                                  Select DirectCast(p, String)).ToList()
          Dim newColumnListChecked As List(Of String) = (From p In _plotInstance.PlotSettings.ValueGridColumnListChecked
                                                         Select DirectCast(p, String)).ToList()

          ' oldColumnsOfInterest holds original columns that begin with "Annot:"
          Dim oldColumnsOfInterest As List(Of String) = (From x In oldColumnList
                                                         Where x.StartsWith("Annot:")).ToList()
          Dim newColumnList As List(Of String) = (From x In oldColumnList
                                                  Where Not x.StartsWith("Annot:")).ToList()

          ' newColumnList gets the current annotation columns; new ones are also checked
          For Each annotation As [Shared].Annotation In _plotInstance.Annotations
            newColumnList.Add("Annot:" & annotation.Value)
            If Not oldColumnsOfInterest.Contains("Annot:" & annotation.Value) Then
              newColumnListChecked.Add("Annot:" & annotation.Value)
            End If
          Next

          ' tempList holds only the original ones no longer to be displayed
          Dim tempList As List(Of String) = (From x As String In newColumnListChecked
                                             Where x.StartsWith("Annot:") AndAlso Not newColumnList.Contains(x)).ToList()
          For Each s As String In tempList
            newColumnListChecked.Remove(s)
          Next

          ' SortedColumn is a 1-based position in the checked list, so 3 names element 2. The name
          ' is captured before the lists are replaced so the sort can be restored by name, and 0
          ' or an out-of-range value gives "".
          Dim lastChosenColumn As String = ""
          If _plotInstance.PlotSettings.ValueGridColumnListChecked.Count >= _plotInstance.PlotSettings.SortedColumn AndAlso _plotInstance.PlotSettings.SortedColumn > 0 Then
            lastChosenColumn = CStr(_plotInstance.PlotSettings.ValueGridColumnListChecked(_plotInstance.PlotSettings.SortedColumn - 1))
          End If
          _plotInstance.PlotSettings.ValueGridColumnListFull.Clear()
          _plotInstance.PlotSettings.ValueGridColumnListFull.AddRange(newColumnList)
          _plotInstance.PlotSettings.ValueGridColumnListChecked.Clear()
          _plotInstance.PlotSettings.ValueGridColumnListChecked.AddRange(newColumnListChecked)
          ' The columns are rebuilt first, then the grid is refilled with the restored sort
          ' column.
          UpdateValueGridColumns(lastChosenColumn)
          UpdateValueGrid()
        Finally
          Cursor = currentCursor
        End Try
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
    End Try
  End Sub
#End Region

#Region "Binding Behavior"

  Private Sub SensitivityMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      ' The dialog works on local copies, and the settings are written back only when it returns
      ' OK. The plot points are then regenerated before the grids and chart are refreshed.
      Using dlg As New SensitivityDialog

        Dim bindingSettings As BindingBehaviorSettings = _plotInstance.PlotSettings.BindingBehaviorSettings

        Dim RLargerThanRmax As Double = bindingSettings.RLargerThanRmax
        Dim slope As Double = bindingSettings.Slope
        Dim slowDiss As Double = bindingSettings.SlowDiss
        Dim res As DialogResult = dlg.DoModal(RLargerThanRmax, slope, slowDiss, IsResultView)

        If res = System.Windows.Forms.DialogResult.OK Then
          bindingSettings.RLargerThanRmax = RLargerThanRmax
          bindingSettings.Slope = slope
          bindingSettings.SlowDiss = slowDiss

          _plotInstance.CreatePlotPoints()

          UpdateGridsAndChart()

        End If
      End Using
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
    End Try
  End Sub

#End Region

End Class
