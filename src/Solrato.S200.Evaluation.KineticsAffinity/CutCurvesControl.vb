' Lets the user cut time ranges out of the curves of a wizard step and hands the trimmed curves
' on. LoadWizStepData must store the incoming curve set before LoadSettings runs, because
' LoadSettings builds the working copy from it and restores saved cuts into it. Chart selections
' are cut from the selected subsets and recorded on per-subset cut stacks, and undo rebuilds a
' subset from a fresh clone of the input. The grid and chart are redrawn from whichever subsets
' the list box selects. OnNext validates the working copy, GetWizStepResults returns it, and
' SaveSettings writes its cuts back.
Imports System.Collections.Specialized
Imports Solrato.X100.SharedModules.Splitter
Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.ExceptionManagement
Imports Syncfusion.Grid.Windows

Friend Partial Class CutCurvesControl
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

    ''' <summary>
    ''' Input curve set from the previous step. It is the source for the working copy and for the
    ''' clean subset clones that undo starts from.
    ''' </summary>
    Private _curveSetAfterBlank As CurveSetItem
    ''' <summary>
    ''' Working copy that receives all cuts and include-state changes; it is disposed and rebuilt on
    ''' every LoadSettings call.
    ''' </summary>
    Private _curveSetAfterCut As CurveSetItem
    ''' <summary>
    ''' Set during LoadSettings so that the list box handler does not redraw the grid and chart for
    ''' each item selected there.
    ''' </summary>
    Private _ignoreEvents As Boolean
    Private Const _SECTION_SUBSET As String = "Subset"
    ''' <summary>
    ''' Cut type used by save, undo and the undo button; LoadSettings and RemoveSelection name
    ''' Detail directly, which is the same value.
    ''' </summary>
    Private Const _CUT_TYPE As EnumsAndHelp.CutType = EnumsAndHelp.CutType.Detail

#End Region

#Region "Properties"

    Friend Property ZoomLockChecked() As Boolean
        Get
            Return _chart.ZoomLockChecked
        End Get
        Set(ByVal value As Boolean)
            _chart.ZoomLockChecked = value
        End Set
    End Property

#End Region

#Region "Methods"

    ' Public Methods 

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Returns False only when the user cancels, so the caller can stay on this step; Yes cuts the
    ''' pending selection first, and with no selection it returns True without asking.
    ''' </summary>
    Friend Function CheckSelection() As Boolean
        Dim dlgRes As DialogResult

        Dim tmpMin As Double = 0
        Dim tmpMax As Double = 0

        Dim selected As Boolean = _chart.Selection(tmpMin, tmpMax)
        If selected Then
            dlgRes = Util.EvalMessageBox("Remove selected data from the curves before closing?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Select Case dlgRes
                Case DialogResult.Yes
                    RemoveSelection()
                    Return True
                Case DialogResult.No
                    Return True
                Case DialogResult.Cancel
                    Return False
            End Select
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' IncludeAllCurves is applied before the working set is returned, and the caller receives the
    ''' same instance this control keeps, not a copy.
    ''' </summary>
    Public Sub GetWizStepResults(ByRef curveSet As CurveSetItem)

        _curveSetAfterCut.IncludeAllCurves()
        curveSet = _curveSetAfterCut
    End Sub

    ''' <summary>
    ''' Call before LoadSettings. In read-only mode the chart gets False as its last argument and
    ''' the cut and undo buttons are hidden.
    ''' </summary>
    Friend Sub Init(Optional ByVal readOnlyMode As Boolean = False)

        _chart.Init("Time", "s", "Response", "RU", Not readOnlyMode)
        _grid.Init(EnumsAndHelp.WizardGridMode.CutCurves)

        If readOnlyMode Then
            _removeSelectionBtn.Visible = False
            _undoBtn.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Needs LoadWizStepData first: with _curveSetAfterBlank still Nothing, the Copy call throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub LoadSettings(ByVal cutSettings As ICutSettings)

        _ignoreEvents = True

        If _curveSetAfterCut IsNot Nothing Then
            _curveSetAfterCut.Dispose()
            _curveSetAfterCut = Nothing
        End If
        ' Starting again from a copy of the input keeps reloaded cuts from being applied on top of
        ' cuts from an earlier load.
        _curveSetAfterCut = _curveSetAfterBlank.Copy(False)

        ' The subset box and grid column 2 appear only with several subsets; with one subset both
        ' are hidden.
        _subsetGb.Visible = _curveSetAfterBlank.NoSubsets > 1
_grid.Grid.HideCols(2) = _curveSetAfterBlank.NoSubsets = 1

With _labelControl
.Curve = _curveSetAfterCut.CurveNameForUI
.Ligand = _curveSetAfterCut.LigandName
' An empty ligand name is shown as N/A.
If .Ligand.Length = 0 Then .Ligand = "N/A"
.Sample = _curveSetAfterCut.SampleName
.Temperature = _curveSetAfterCut.Temperature.ToString & " (°C)"
End With

        _curveSetAfterCut.UpdateListBox(_subsetLb)

        ' Walks SelectedIndex over every item while events are ignored, avoiding one grid and
        ' chart redraw per item.
        For i As Integer = 0 To _subsetLb.Items.Count - 1
            _subsetLb.SelectedIndex = i
        Next

Dim subsetIndex As Integer = 0
        Dim ss As SampleSubSetItem

        ' Reads consecutive subset sections from index 0 and stops at the first missing one, so
        ' sections 0, 1 and 3 restore only 0 and 1.
        Do While cutSettings.DoSubsetSectionExist(subsetIndex)
            ss = _curveSetAfterCut.GetSubset(subsetIndex)

            Dim cutNames As String() = cutSettings.GetCuts(subsetIndex)
            ss.GetCutHandler(EnumsAndHelp.CutType.Detail).SetCutsFromArray(cutNames)
            subsetIndex += 1
        Loop

        ' One redraw after all cuts are restored; the remove button starts disabled because a
        ' fresh chart has no selection.
        UpdateGrid()
        UpdateChart()
        UpdateUndoButton()
        _removeSelectionBtn.Enabled = False

        _ignoreEvents = False
    End Sub

    Public Sub LoadWizStepData(ByRef curveSet As CurveSetItem)

        _curveSetAfterBlank = curveSet
    End Sub

    Friend Function OnBack() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Checks every curve of every subset, not only the selected ones; the first curve whose
    ''' GetXMinMax fails is named by its tooltip and blocks moving on.
    ''' </summary>
    Friend Function OnNext() As Boolean
        Dim dumx0 As Double = 0
        Dim dumx1 As Double = 0

        For Each ss As SampleSubSetItem In _curveSetAfterCut
            For Each kc As KinCurveItem In ss
                If Not kc.GetXMinMax(dumx0, dumx1) Then
                    Util.EvalMessageBox("The curve '<VAR>' does not contain enough data points.".Replace("<VAR>", kc.ToolTip), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Writes one cut array per subset index from 0 to NoSubsets - 1, matching the index-based read
    ''' in LoadSettings.
    ''' </summary>
    Public Sub SaveSettings(ByVal cutSettings As ICutSettings)

        With _curveSetAfterCut

            Dim ss As SampleSubSetItem
            For i As Integer = 0 To .NoSubsets - 1
                ss = .GetSubset(i)
                cutSettings.SetCuts(i, ss.GetCutHandler(_CUT_TYPE).GetCutsAsArray())
            Next

        End With
    End Sub

    ' Private Methods 

    Private Sub _chart_SelectionChanged(ByVal Sender As Object, ByVal selection As Boolean) Handles _chart.SelectionChanged
        ' Each handler shows any exception in a dialog on the parent form instead of letting it
        ' escape the event.
        Try
            _removeSelectionBtn.Enabled = selection
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the chart is redrawn, because the change came from the grid itself.
    ''' </summary>
    Private Sub _grid_CurveIncludeStateChanged(ByVal subsetIndex As Integer, ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal includeState As Boolean) Handles _grid.CurveIncludeStateChanged
        Try
            _curveSetAfterCut.GetSubset(subsetIndex).SetCurveIncludeState(fileIndex, cycleNumber, includeState)
            UpdateChart()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each key has the form subset:file-cycle with a 1-based subset number, so "2:3-5" gives n1 =
    ''' 2 (subset index 1), n2 = 3 and n3 = 5. A malformed key throws and reaches the dialog, but
    ''' keys before it have already been applied.
    ''' </summary>
    Private Sub _grid_MultipleCurvesIncludeStateChanged(ByVal selectedCurves As StringCollection, ByVal includeState As Boolean) Handles _grid.MultipleCurvesIncludeStateChanged
        Try
            Dim n1, n2, n3 As Integer
            For Each s As String In selectedCurves
                n1 = Integer.Parse(s.Substring(0, s.IndexOf(":")))
                n2 = Integer.Parse(s.Substring(s.IndexOf(":") + 1, s.IndexOf("-") - s.IndexOf(":") - 1))
                n3 = Integer.Parse(s.Substring(s.IndexOf("-") + 1))
                _curveSetAfterCut.GetSubset(n1 - 1).SetCurveIncludeState(n2, n3, includeState)
            Next
            ' Unlike the single-curve handler, the grid is redrawn too, so every changed row shows
            ' its new state.
            UpdateGrid()
            UpdateChart()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _removeSelectionBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _removeSelectionBtn.Click
        Try
            RemoveSelection()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _subsetLb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _subsetLb.SelectedIndexChanged
        Try
            If Not _ignoreEvents Then
                UpdateGrid()
                UpdateChart()
                UpdateUndoButton()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _undoBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _undoBtn.Click
        Try
            UndoRemove()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a cut string of the included cycle names, then the selection bounds with two decimals
    ''' in invariant culture; a selection from 12.3 to 80 appends ":12.30:80.00". Subsets with no
    ''' included curves get no cut.
    ''' </summary>
    Private Sub RemoveSelection()

        Dim minX, maxX As Double
        If _chart.Selection(minX, maxX) Then

            For Each ss As SampleSubSetItem In _curveSetAfterCut.GetSelectedSubsets(_subsetLb)
                If ss.NumberOfIncludedCurves > 0 Then
                    Dim s As String = ss.AllIncludedCycleNames & ":" & _
                                        minX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo) & _
                                        ":" & maxX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo)

                    ss.GetCutHandler(EnumsAndHelp.CutType.Detail).CutAndPush(s)
                End If
            Next
            _undoBtn.Enabled = True
            _chart.DeleteSelection()

            UpdateChart()
        End If
    End Sub

    ''' <summary>
    ''' Undo replays instead of reversing. For each selected subset with a non-empty stack, the
    ''' newest cut is popped, the subset is recloned from the input set, the remaining stack is
    ''' reapplied with Cut, and the working set takes the new subset. Each click removes one cut
    ''' from each such subset.
    ''' </summary>
    Private Sub UndoRemove()

        Dim subsetIndices As Integer() = Nothing
        Dim tmpSubsets As ArrayList = _curveSetAfterCut.GetSelectedSubsets(_subsetLb, subsetIndices)

        Dim index As Integer
        Dim ss As SampleSubSetItem
        Dim stack As Stack(Of String)

        ' subsetIndices runs parallel to tmpSubsets and gives each subset's position in the full
        ' set, which GetClonedSubset and SetSubset need.
        For i As Integer = 0 To tmpSubsets.Count - 1
            index = subsetIndices(i)
            ss = CType(tmpSubsets(i), SampleSubSetItem)

            stack = ss.GetCutHandler(_CUT_TYPE).CutStack
            If stack.Count > 0 Then
                stack.Pop()
                'Need to create new ss and add standard cuts
                ss = _curveSetAfterBlank.GetClonedSubset(index)
                ss.GetCutHandler(_CUT_TYPE).CutStack = stack
                ss.GetCutHandler(_CUT_TYPE).Cut()
                _curveSetAfterCut.SetSubset(index, ss)
            End If
        Next

        UpdateUndoButton()
        UpdateGrid()
        UpdateChart()
    End Sub

    ''' <summary>
    ''' Two passes draw all excluded curves before any included ones, so included curves are drawn
    ''' last. Colours come from the subset's index in the full set, so a subset keeps its colour
    ''' whichever others are selected.
    ''' </summary>
    Private Sub UpdateChart()

        Dim selectedSubsetIndices As Integer() = Nothing
        Dim selectedSubsets As ArrayList = _curveSetAfterCut.GetSelectedSubsets(_subsetLb, selectedSubsetIndices)

        Dim selectedSubset As SampleSubSetItem = Nothing
        Dim dataFormatIndex As Integer
        Dim multipleSamples As Boolean = (_curveSetAfterBlank.NoSubsets > 1)

        _chart.BeginUpdate()
        _chart.Clear()
        Dim color As Color

        For i As Integer = 0 To selectedSubsets.Count - 1
            selectedSubset = CType(selectedSubsets(i), SampleSubSetItem)
            dataFormatIndex = selectedSubsetIndices(i)
            If Not multipleSamples Then color = Color.Empty Else color = KineticsAffinity.GetColor(dataFormatIndex)
            selectedSubset.DisplayExcludedInChart(_chart, color, multipleSamples)
        Next
        For i As Integer = 0 To selectedSubsets.Count - 1
            selectedSubset = CType(selectedSubsets(i), SampleSubSetItem)
            dataFormatIndex = selectedSubsetIndices(i)
            If Not multipleSamples Then color = Color.Empty Else color = KineticsAffinity.GetColor(dataFormatIndex)
            selectedSubset.DisplayIncludedInChart(_chart, color, multipleSamples, False)
        Next


        'Let's check if it is blank subtracted or not
        Dim blankSubtracted As Boolean = True
        For Each ss As SampleSubSetItem In selectedSubsets
            blankSubtracted = blankSubtracted And ss.BlankSubtracted
        Next
        If blankSubtracted Then
            _chart.Title = "Blank Subtracted Sensorgrams"
        Else
            _chart.Title = ""
        End If

        _chart.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sizes the grid to the summed GridRows of the selected subsets before filling it from row 1,
    ''' with each subset labelled by its 1-based index.
    ''' </summary>
    Private Sub UpdateGrid()

        Dim subsetIndices As Integer() = Nothing
        Dim selectedSubsets As ArrayList = _curveSetAfterCut.GetSelectedSubsets(_subsetLb, subsetIndices)

        Dim index As Integer
        Dim ss As SampleSubSetItem
        Dim totalRowCount As Integer

        For Each ss In selectedSubsets
            totalRowCount += ss.GridRows
        Next

        _grid.BeginUpdate()
        _grid.Grid.RowCount = totalRowCount

        Dim rowIndex As Integer = 1
        For i As Integer = 0 To selectedSubsets.Count - 1
            ss = CType(selectedSubsets(i), SampleSubSetItem)
            index = subsetIndices(i)
            ss.DisplayInGrid(EnumsAndHelp.WizardGridMode.CutCurves, _grid, rowIndex, index + 1, False, False, False, False)
        Next

        _grid.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sets the include state of all curves in every selected subset, then redraws both views.
    ''' </summary>
    Private Sub UpdateIncludeState(ByVal newIncludeState As Boolean)

        For Each ss As SampleSubSetItem In _curveSetAfterCut.GetSelectedSubsets(_subsetLb)
            ss.SetAllCurvesIncludeState(newIncludeState)
        Next

        UpdateGrid()
        UpdateChart()
    End Sub

    ''' <summary>
    ''' Considers only the selected subsets, the same ones UndoRemove acts on; any one with cuts
    ''' enables undo.
    ''' </summary>
    Private Sub UpdateUndoButton()

        For Each ss As SampleSubSetItem In _curveSetAfterCut.GetSelectedSubsets(_subsetLb)
            If ss.GetCutHandler(_CUT_TYPE).CutsExist Then
                _undoBtn.Enabled = True
                Return
            End If
        Next
        _undoBtn.Enabled = False

    End Sub

#End Region


End Class
