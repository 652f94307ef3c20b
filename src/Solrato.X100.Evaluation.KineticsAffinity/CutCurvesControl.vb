' Lets the user remove x ranges from blank-subtracted curves and mark curves as included or
' excluded, working on a copy of the input curve set. LoadWizStepData must supply the input set
' before LoadWizStepSettings builds the working copy and replays the saved cuts. Each cut is
' pushed onto a per-subset stack. Undo rebuilds a subset from a fresh clone of the input set and
' reapplies the remaining cuts. The subsets selected in the list box decide what the grid, the
' chart, the cut and the undo act on. GetWizStepResults hands the working set on.
Imports Solrato.ReportControl
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules.Splitter


''' <summary>
''' A user control for the Cut Curves wizard step.
''' </summary>
Friend Class CutCurvesControl
  Implements IWizStep

#Region "Private declarations"
''' <summary>
''' Input set from LoadWizStepData; this control only reads, copies and clones it, and clones from
''' it to rebuild subsets on undo.
''' </summary>
Private _curveSetAfterBlank As CurveSetItem
''' <summary>
''' Working copy holding cuts and include states; disposed and recreated by every
''' LoadWizStepSettings call.
''' </summary>
Private _curveSetAfterCut As CurveSetItem

''' <summary>
''' Set while LoadWizStepSettings selects list items, so the selection handler does not redraw for
''' each item.
''' </summary>
Private _ignoreEvents As Boolean
Private Const _SECTION_SUBSET As String = "Subset"
#End Region

  Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

  End Sub

#Region " Public & Internal methods "
Friend Sub Init()
	_chart.Init("Time", "s", "Response", "RU", True)
	_grid.Init(EnumsAndHelp.WizardGridMode.CutCurves)

End Sub

#End Region

#Region "Private methods"

Private Sub UpdateGrid()
	Dim row As Integer = 1 'first row
	Dim curveIndex As Integer
	Dim subset As SampleSubSetItem
	Dim subsetIndexes() As Integer = Nothing
	' GetSelectedSubsets fills subsetIndexes in step with the returned list, so subsetIndexes(n)
	' is the curve-set position of selectedSubsets(n).
	Dim selectedSubsets As ArrayList = _curveSetAfterCut.GetSelectedSubsets(_subsetLb, subsetIndexes)
	Dim n As Integer = 0
	For Each subset In selectedSubsets
		n += subset.GridRows
	Next
	_grid.BeginUpdate()
	' The row count is the sum of GridRows over the selected subsets, set before any subset writes
	' its rows.
	_grid.Grid.RowCount = n
	For n = 0 To selectedSubsets.Count - 1
		subset = CType(selectedSubsets(n), SampleSubSetItem)
		curveIndex = subsetIndexes(n)

		' The subset's position is passed one-based, so position 0 is shown as subset 1.
		subset.DisplayInGrid(EnumsAndHelp.WizardGridMode.CutCurves, _grid, row, curveIndex + 1, _
															False, False)
	Next
	_grid.EndUpdate()
End Sub

Private Sub UpdateChart()

	Dim subset As SampleSubSetItem = Nothing
	Dim subsetIndexes() As Integer = Nothing
	Dim allSelectedSubsets As ArrayList = _curveSetAfterCut.GetSelectedSubsets(_subsetLb, subsetIndexes)
	Dim subsetIndex As Integer
	' Per-subset colours are used only when there is more than one subset; otherwise Color.Empty
	' is passed.
	Dim useIndex As Boolean = (_curveSetAfterBlank.NoSubsets > 1)

	_chart.BeginUpdate()
	_chart.Clear()

	Dim col As Color
	Dim n As Integer
	' Display Excluded Curves
	For n = 0 To allSelectedSubsets.Count - 1
		subset = CType(allSelectedSubsets(n), SampleSubSetItem)
		subsetIndex = subsetIndexes(n)

		If Not useIndex Then
			col = Color.Empty
		Else
			col = KineticsAffinity.GetColor(subsetIndex)
		End If

		subset.DisplayExcludedInChart(_chart, col, useIndex)
	Next

	' Included curves are drawn in a second pass, after every excluded curve.
	For n = 0 To allSelectedSubsets.Count - 1
		subset = CType(allSelectedSubsets(n), SampleSubSetItem)
		subsetIndex = subsetIndexes(n)

		If Not useIndex Then
			col = Color.Empty
		Else
			col = KineticsAffinity.GetColor(subsetIndex)
		End If
		subset.DisplayIncludedInChart(_chart, col, useIndex, False)
	Next


	' With no subset selected the loop never runs and the value stays True, so the
	' blank-subtracted title is shown.
	Dim allSubsetBlankSubtracted As Boolean = True
	For Each item As SampleSubSetItem In allSelectedSubsets
		allSubsetBlankSubtracted = allSubsetBlankSubtracted And item.BlankSubtracted
	Next
	If allSubsetBlankSubtracted Then
		_chart.Title = "Blank Subtracted Sensorgrams"
	Else
		_chart.Title = ""
	End If

	_chart.EndUpdate()
End Sub

Private Sub UpdateIncludeState(ByVal newIncludeState As Boolean)
	' Sets every curve of each selected subset to the same state, then redraws the grid and the
	' chart.
	For Each item As SampleSubSetItem In _curveSetAfterCut.GetSelectedSubsets(_subsetLb)
		item.SetAllCurvesIncludeState(newIncludeState)
	Next
	UpdateGrid()
	UpdateChart()
End Sub

Private Sub RemoveSelection()
	Dim minX, maxX As Double
	Dim selectionString As String
	If _chart.Selection(minX, maxX) Then
		Dim selectedSubsets As ArrayList = _curveSetAfterCut.GetSelectedSubsets(_subsetLb)
		For Each item As SampleSubSetItem In selectedSubsets
			' Subsets with no included curves get no cut.
			If item.NumberOfIncludedCurves > 0 Then
				' The cut is "<included cycle names>:<minX>:<maxX>" with two invariant-culture
				' decimals, e.g. a selection from 12.3 to 80 gives "...:12.30:80.00".
				selectionString = item.AllIncludedCycleNames() & ":" & minX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo) & _
						":" & maxX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo)
				item.CutAndPush(selectionString)
			End If
		Next
		_undoBtn.Enabled = True
		_chart.DeleteSelection()
		' Only the chart is redrawn here; the grid is not refreshed.
		UpdateChart()
	End If
End Sub

Private Sub UndoRemove()
	Dim subsetIndexes() As Integer = Nothing
	Dim selectedSubsets As ArrayList = _curveSetAfterCut.GetSelectedSubsets(_subsetLb, subsetIndexes)
	Dim subsetIndex As Integer
	Dim selectedSubset As SampleSubSetItem
	Dim stack As Stack
	For n As Integer = 0 To selectedSubsets.Count - 1
		subsetIndex = subsetIndexes(n)
		selectedSubset = CType(selectedSubsets(n), SampleSubSetItem)
		stack = selectedSubset.CutStack
		If stack.Count > 0 Then
			' The most recent cut is dropped. The subset is then rebuilt from an uncut clone of
			' the input set and the remaining stack is replayed by Cut, rather than the cut being
			' reversed in place.
			stack.Pop()
			selectedSubset = _curveSetAfterBlank.GetClonedSubset(subsetIndex)
			selectedSubset.CutStack = stack
			selectedSubset.Cut()
			' The rebuilt subset replaces the one in the working set at the same position.
			_curveSetAfterCut.SetSubset(subsetIndex, selectedSubset)
		End If
	Next
	Me.UpdateUndoButton()
	UpdateGrid()
	UpdateChart()
End Sub

Private Sub UpdateUndoButton()
	For Each item As SampleSubSetItem In _curveSetAfterCut.GetSelectedSubsets(_subsetLb)
		' The button stays enabled if any selected subset still has cuts.
		If item.CutsExist Then
			_undoBtn.Enabled = True
			Exit Sub
		End If
	Next
	_undoBtn.Enabled = False
End Sub

#End Region

#Region "Control event handlers"

Private Sub _subsetLb_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
	Handles _subsetLb.SelectedIndexChanged
	Try
		If _ignoreEvents Then Exit Sub
		UpdateGrid()
		UpdateChart()
		UpdateUndoButton()
	Catch ex As Exception
		Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
	End Try
End Sub

Private Sub _removeSelectionBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _removeSelectionBtn.Click
	Try
		RemoveSelection()
	Catch ex As Exception
		Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
	End Try
End Sub

Private Sub _undoBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _undoBtn.Click
	Try
		UndoRemove()
	Catch ex As Exception
		Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
	End Try
End Sub

Private Sub _chart_SelectionChanged(ByVal Sender As Object, ByVal selection As Boolean) _
	Handles _chart.SelectionChanged
	Try
		' Removing is only possible while the chart reports a selection.
		_removeSelectionBtn.Enabled = selection
	Catch ex As Exception
		Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
	End Try
End Sub

Private Sub _grid_CurveIncludeStateChanged(ByVal subsetIndex As Integer, ByVal fileIndex As Integer, _
																							ByVal cycleNumber As Integer, ByVal includeState As Boolean) Handles _grid.CurveIncludeStateChanged
	Try
		' subsetIndex is used as given here, while the multiple-curve handler subtracts one from
		' its parsed subset number.
		_curveSetAfterCut.GetSubset(subsetIndex).SetCurveIncludeState(fileIndex, cycleNumber, includeState)
		UpdateChart()
	Catch ex As Exception
		Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
	End Try
End Sub

Private Sub _grid_MultipleCurvesIncludeStateChanged(ByVal selectedCurves As System.Collections.Specialized.StringCollection, ByVal includeState As Boolean) Handles _grid.MultipleCurvesIncludeStateChanged
	Try
		For Each s As String In selectedCurves
			' Each entry has the form "subset:file-cycle" with a one-based subset, e.g. "2:0-5"
			' sets file 0, cycle 5 of the subset at position 1.
			Dim subsetIndex As Integer = Integer.Parse(s.Substring(0, s.IndexOf(":")))
			Dim fileIndex As Integer = Integer.Parse(s.Substring(s.IndexOf(":") + 1, _
				 s.IndexOf("-") - s.IndexOf(":") - 1))
			Dim cycleNumber As Integer = Integer.Parse(s.Substring(s.IndexOf("-") + 1))
			_curveSetAfterCut.GetSubset(subsetIndex - 1).SetCurveIncludeState(fileIndex, cycleNumber, includeState)
		Next
		UpdateGrid()
		UpdateChart()
	Catch ex As Exception
		Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
	End Try
End Sub

#End Region

#Region " IWizStep implementation "
Friend Function OnNext() As Boolean Implements IWizStep.OnNext
	' SDP Intervention to check that there is enough data for fitting
	Dim xMax As Double
	Dim xMin As Double

	' Loop through all subsets/curves to see if any curve only consists of one point
	For Each subSet As SampleSubSetItem In _curveSetAfterCut
		' Checks every subset of the working set, not only the selected ones, and stops at the
		' first failing curve.
		For Each kinCurve As KinCurveItem In subSet
			If Not kinCurve.GetXMinMax(xMin, xMax) Then
				Util.EvalMessageBox( _
						"The curve '<VAR>' does not contain enough data points.".Replace("<VAR>", kinCurve.ToolTip), _
						MessageBoxButtons.OK, _
						MessageBoxIcon.Exclamation)
				Return False
			End If
		Next
	Next
	Return True
End Function

Friend Function OnBack() As Boolean Implements IWizStep.OnBack
	' Going back is never blocked.
	Return True
End Function

Public Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.LoadWizStepSettings
	_ignoreEvents = True
	If _curveSetAfterCut IsNot Nothing Then
		_curveSetAfterCut.Dispose()
		_curveSetAfterCut = Nothing
	End If
	' Throws if LoadWizStepData has not yet supplied the input set.
	_curveSetAfterCut = _curveSetAfterBlank.Copy(False)

	_subsetGb.Visible = (_curveSetAfterBlank.NoSubsets > 1)
	' The subset list and the subset column are only shown when there is more than one subset.
	_grid.Grid.HideCols(COL_SUBSET) = (_curveSetAfterBlank.NoSubsets = 1)

	_curveSetAfterCut.UpdateListBox(_subsetLb)
	' Selecting each index in turn leaves every subset selected when the list box allows multiple
	' selection; the handler stays suppressed while this runs.
	For n As Integer = 0 To _subsetLb.Items.Count - 1
		_subsetLb.SelectedIndex = n
	Next

	Dim subsetIndex As Integer = 0
	' Saved cuts are read for subset 0, 1, 2 and so on, stopping at the first index that has no
	' section, so any later sections are ignored.
	Do
		If Not wizardSettings.DoSubsetSectionExist(subsetIndex) Then Exit Do
		Dim subset As SampleSubSetItem = _curveSetAfterCut.GetSubset(subsetIndex)
		Dim cuts() As String = wizardSettings.GetCuts(subsetIndex)

		subset.SetCutsFromArray(cuts)
		subsetIndex += 1
	Loop

	' The grid, the chart and the undo button are refreshed once, after all cuts are applied.
	UpdateGrid()
	UpdateChart()
	UpdateUndoButton()
	_removeSelectionBtn.Enabled = False
	_ignoreEvents = False
End Sub

Public Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.SaveWizStepSettings
	Dim subset As SampleSubSetItem
	' Cuts are saved for every subset, selected or not, keyed by position so LoadWizStepSettings
	' can read them back.
	For n As Integer = 0 To _curveSetAfterCut.NoSubsets - 1
		subset = _curveSetAfterCut.GetSubset(n)
		wizardSettings.SetCuts(n, subset.GetCutsAsArray)
	Next
End Sub

Public Sub LoadWizStepData(ByRef curveSet As CurveSetItem)
	' Only the reference is stored; the working copy is made in LoadWizStepSettings.
	_curveSetAfterBlank = curveSet
End Sub

Public Sub GetWizStepResults(ByRef curveSet As CurveSetItem)
	' Exclusions made in this step are cleared before the set is passed on; the cuts remain.
	_curveSetAfterCut.IncludeAllCurves()
	curveSet = _curveSetAfterCut
End Sub

#End Region

End Class
