Imports Solrato.ExceptionManagement
Imports System.Windows.Forms
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared
Imports System.Collections.Specialized

Friend Class SelectCurvesControl
    Inherits UserControl
    Implements IWizStep


    Friend Event ShowBlankSubtracedDataChanged(ByVal useBlankSubtraction As Boolean)

    ' Variables
    Private _calibrationFreeConcInstance As CalibrationFreeConc
    Private _selectedSampleSeriesIndex As Integer
    Private _selectedSampleSeriesKey As String
    Private _cyclesExpanded As Boolean
    Private _newData As Boolean
    Private _noEdit As Boolean
    Private _useReferenceSubtractedData As Boolean
    Private _editMode As Boolean
    Private _initializing As Boolean = True
    Private _reloadData As Boolean = False
    Private _ignoreCheckOnce As Boolean = False

    '  Tags in the XML part
    Private Const _NODE_SAMPLE As String = "Sample"
    Private Const _NODE_TEMPERATURE As String = "Temperature"
    Private Const _SECTION_SUBSET As String = "Subset"
    Private Const _NODE_CURVE_NAME As String = "CurveName"
    Private Const _NODE_CYCLES As String = "Cycles"


#Region "Constructors/Destructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


#Region "Methods/Properties"

    Friend Property NewData() As Boolean
        Get
            Return _newData
        End Get
        Set(ByVal value As Boolean)
            _newData = value
        End Set
    End Property

    Friend Function Init(ByVal calibrationFreeConcInstance As CalibrationFreeConc, _
                           ByVal noEdit As Boolean, ByVal requestedReferenceSubtracted As Boolean, _
                           ByVal loadedReferenceSubtracted As Boolean, ByVal editMode As Boolean) As Boolean
        _noEdit = noEdit
        _editMode = editMode
        ' When the requested and loaded kinds differ only one kind of data exists, so
        ' switching is disabled.
        If requestedReferenceSubtracted <> loadedReferenceSubtracted Then
            _referenceSubtractedDataCheckBox.Enabled = False ' only one type of data exist
        End If
        _useReferenceSubtractedData = loadedReferenceSubtracted
        _newData = True
        _calibrationFreeConcInstance = calibrationFreeConcInstance
        _selectedSampleSeriesKey = ""
        _cyclesExpanded = False

        _chart.Init(My.Resources.CHART_X_AXIS_HEADER, My.Resources.CHART_X_AXIS_UNIT, My.Resources.CHART_Y_AXIS_HEADER, My.Resources.CHART_Y_AXIS_UNIT, False, True)
        _grid.Init(EnumsAndHelp.WizardGridMode.SelectCurves, noEdit)
        If noEdit Then
            _referenceSubtractedDataCheckBox.Enabled = False
        End If
        ' Until this point the show-original handler does nothing, because the designer sets
        ' that checkbox while no CalibrationFreeConc instance is set yet.
        _initializing = False
        Return True
    End Function

    ''' <summary>
    ''' Three checks in order, each showing its own message; returning False keeps the wizard on
    ''' this step.
    ''' </summary>
    Friend Function OnNext() As Boolean Implements IWizStep.OnNext
        Dim msg As String = String.Empty
        Dim lessThanTwoFlowRatesList As ArrayList = Nothing
        ' AtLeastTwoFlows must fill the list whenever it returns True, otherwise the Count
        ' check below throws.
        If Not (_calibrationFreeConcInstance.CurveSet.AtLeastTwoFlows(lessThanTwoFlowRatesList)) Then
            msg = My.Resources.MESSAGE_CFC_PRECONDITION
            Util.EvalMessageBox(msg, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Else
            ' Check if at least two different flow rates are present or else show error message
            If lessThanTwoFlowRatesList.Count > 0 Then
                msg = My.Resources.MESSAGE_FOLLOWING_SAMPLE_SERIES_MISSING_FLOWRATE & ControlChars.CrLf
                For Each sampleSeries As SampleSeriesItem In lessThanTwoFlowRatesList
                    ' Produces one line per series, e.g. "Sample: S1 Curve: C2 Ligand:L3".
                    Dim seriesLine As String = My.Resources.HEADER_COL_SAMPLE & ": " & sampleSeries.SampleSeriesInfo.Sample & " " & _
                    My.Resources.HEADER_COL_CURVE & ": " & sampleSeries.SampleSeriesInfo.Curve & " " & _
                    My.Resources.HEADER_COL_LIGAND & ":" & sampleSeries.SampleSeriesInfo.Ligand & ControlChars.CrLf
                    msg += seriesLine
                Next
                Util.EvalMessageBox(msg, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            Else ' verify curves
                If Not (VerifyCurves()) Then
                    ' Error message already shown
                    Return False
                Else
                    Return True
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Has no body, so it always returns False.
    ''' </summary>
    Friend Function OnBack() As Boolean Implements IWizStep.OnBack
    End Function

    Public Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.LoadWizStepSettings
        Dim onlyOneSeriesIncluded As Boolean
        ' Initialize default curve set
        _calibrationFreeConcInstance.CreateModel(My.Resources.MODEL_DEFAULT)

        If wizardSettings.SettingsExist Then
            'setting exist: get info from existing settings block and sets the includes cycle and curves
            For seriesIndex As Integer = 0 To (_calibrationFreeConcInstance.CurveSet.NumberOfSeries - 1)
                Dim sampleSeries As SampleSeriesItem = _calibrationFreeConcInstance.CurveSet.GetSeries(seriesIndex)
                ' A series absent from the settings is excluded, matching Save, which writes
                ' only included series.
                onlyOneSeriesIncluded = wizardSettings.SampleSeriesExist(sampleSeries.SampleSeriesInfo.XMLKey)
                _calibrationFreeConcInstance.SetSampleSeriesIncludedState(seriesIndex, onlyOneSeriesIncluded, True)
                If onlyOneSeriesIncluded Then
                    Dim cyclesIncluded As ArrayList = New ArrayList
                    ' Cycles are stored by CycleNumber but addressed by position in the curves
                    ' before the cut, so this counter supplies the sub-series index.
                    Dim cycleIndex As Integer = 0
                    If wizardSettings.GetIncludedCycles(sampleSeries.SampleSeriesInfo.XMLKey, cyclesIncluded) Then
                        Dim cycleBeforeCut As ArrayList = sampleSeries.GetCurvesBeforeCut
                        Dim cyclesIncludedCount As Integer = 0
                        For Each cycle As ConcCurveItem In cycleBeforeCut
                            If cyclesIncluded.Contains(cycle.CycleNumber) Then
                                cyclesIncludedCount += 1
                            Else
                                _calibrationFreeConcInstance.SetSampleSubSeriesIncludedState(seriesIndex, cycleIndex, False)
                            End If
                            cycleIndex += 1
                        Next

                        ' A stored series of which none of the cycles still exists ends up
                        ' excluded.
                        If cyclesIncludedCount = 0 Then
                            sampleSeries.SetIncludeState(False)
                        End If

                    End If

                End If
            Next

            Dim excludedBlankCycles As ArrayList = New ArrayList

            wizardSettings.GetExcludedBlankCycles(excludedBlankCycles)
            ' Each entry is "seriesIndex:cycleIndex:parameterString", e.g. "1:4:p" gives
            ' series 1, cycle 4, string "p"; entries that do not split into exactly three
            ' parts are skipped, and a non-numeric index throws out of this method.
            For Each cycleInfo As String In excludedBlankCycles ' Structure is (SeriesIndex) & ":" & (CurveIndex) - cycle param string
                Dim seriesIndex As Integer ' series index
                Dim cycleIndex As Integer ' cycle index
                Dim cycleParameterString As String ' cycle parameter string
                Dim cycleInfoArray As String() = cycleInfo.Split(":"c)

                If (cycleInfoArray.Length = 3) Then
                    seriesIndex = Integer.Parse(cycleInfoArray(0))
                    cycleIndex = Integer.Parse(cycleInfoArray(1))
                    cycleParameterString = cycleInfoArray(2)

                    _calibrationFreeConcInstance.SetBlankCurveIncludedState(seriesIndex, cycleIndex, cycleParameterString, False)
                End If

            Next

            ' Runs after the blank exclusions above so the subtraction uses them.
            _calibrationFreeConcInstance.PerformBlankSubtraction()
            ' Cleared so that the forced CheckedChanged call below keeps the data just
            ' blank-subtracted instead of disposing and reloading it.
            _reloadData = False

            'Set the type of curve to be shown
            _blankSubtractedCheckbox.Checked = wizardSettings.ShowBlankSubtractedData

            ' Setting Checked to the value it already has raises no CheckedChanged, so the
            ' handler is called directly in that case; either way the series box, grid and
            ' chart get filled exactly once.
            If _referenceSubtractedDataCheckBox.Checked <> wizardSettings.ReferenceSubtractedData Then
                _referenceSubtractedDataCheckBox.Checked = wizardSettings.ReferenceSubtractedData
            Else
                _referenceSubtractedDataCheckBox_CheckedChanged(_referenceSubtractedDataCheckBox, New System.EventArgs)
            End If
            'If we are loading data in edit mode always expand curves
            If _editMode Then
                _cyclesExpanded = True
                _expandAllCyclesCheckBox.Checked = True
            End If
        Else

            ' No settings stored
            _blankSubtractedCheckbox.Checked = True
            If _referenceSubtractedDataCheckBox.Checked <> _useReferenceSubtractedData Then
                _referenceSubtractedDataCheckBox.Checked = _useReferenceSubtractedData
            Else
                _referenceSubtractedDataCheckBox_CheckedChanged(_referenceSubtractedDataCheckBox, New System.EventArgs)
            End If

            _cyclesExpanded = True
            _expandAllCyclesCheckBox.Checked = True

        End If

        ' Cuts are applied last, after inclusion states were matched against the curves before
        ' the cut; Nothing or an empty array keeps the current cuts.
        Dim cutArray As String() = wizardSettings.GetCuts()
        'CutString loaded from setting

        If Not IsNothing(cutArray) Then
            If cutArray.Length > 0 Then
                _calibrationFreeConcInstance.CurveSet.SetCutsFromArray(cutArray)
            End If
        End If


    End Sub

    Public Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.SaveWizStepSettings
        ' Save control settings
        wizardSettings.SelectedSampleSeriesKey = _selectedSampleSeriesKey

        ' Save general settings

        wizardSettings.ReferenceSubtractedData = _referenceSubtractedDataCheckBox.Checked
        wizardSettings.ShowBlankSubtractedData = _blankSubtractedCheckbox.Checked

        ' Makes the next LoadWizStepSettings take the stored-settings branch.
        wizardSettings.SettingsExist = True

        'Save included series in Xml settings block
        wizardSettings.ClearSampleSeries()
        For SerieIndex As Integer = 0 To _calibrationFreeConcInstance.CurveSet.NumberOfSeries - 1
            Dim sampleSeriesItem As SampleSeriesItem = _calibrationFreeConcInstance.CurveSet.GetSeries(SerieIndex)
            If sampleSeriesItem.Included Then
                Dim cuvesBeforeCutList As ArrayList = sampleSeriesItem.GetCurvesBeforeCut
                Dim includedCycle As ArrayList = New ArrayList
                For Each cKey As ConcCurveItem In cuvesBeforeCutList
                    If cKey.Included Then
                        ' Save included cycles to setting block
                        includedCycle.Add(cKey.CycleNumber)
                    End If
                Next

                wizardSettings.SetIncludedCycles(sampleSeriesItem.SampleSeriesInfo.XMLKey, includedCycle)
            End If
        Next

    End Sub

    Private Sub ClearChart()
        _chart.BeginUpdate()
        _chart.Clear()
        _chart.Title = ""
        _chart.EndUpdate()
    End Sub

    ''' <summary>
    ''' Updates the chart.
    ''' </summary>
    Friend Sub UpdateChart()
        ' Both flags are the inverse of their checkboxes; originalCurves is True when the
        ' show-original box is unchecked, and only then are fit range lines drawn.
        Dim useReferenceSubtraction As Boolean = Not (_blankSubtractedCheckbox.Checked)
        Dim originalCurves As Boolean = Not (_showOriginalCheckBox.Checked)

        _chart.BeginUpdate()
        _chart.Clear()

        ' A negative index means no series is selected; the chart is then left empty.
        If _selectedSampleSeriesIndex >= 0 Then
            _calibrationFreeConcInstance.DisplayInChart(_chart, _selectedSampleSeriesIndex, originalCurves, useReferenceSubtraction)
            'Add fit range lines if original curves are shown
            If originalCurves Then
                Dim fitStartAdjusted As Double = _calibrationFreeConcInstance.CurveSet.GetSeries(_selectedSampleSeriesIndex).FitStartAdjusted
                Dim fitStopAdjusted As Double = _calibrationFreeConcInstance.CurveSet.GetSeries(_selectedSampleSeriesIndex).FitStopAdjusted

                ' CInt rounds half to even, e.g. 12.5 gives 12 and 13.5 gives 14.
                _chart.AddFitRangeLines(CInt(fitStartAdjusted), CInt(fitStopAdjusted), False)
            End If
        End If


        _chart.EndUpdate()
    End Sub

    ''' <summary>
    ''' Updates the grid.
    ''' </summary>
    Friend Sub UpdateGrid()
        _calibrationFreeConcInstance.DisplayInGrid(EnumsAndHelp.WizardGridMode.SelectCurves, _grid, True, _cyclesExpanded)
    End Sub


#End Region

#Region "Eventhandlers"

    ''' <summary>
    ''' Eventhandler for updates when new selection is made in the Sample\Curve select box
    ''' Updates chart and grid with correct ligands
    ''' </summary>
    ''' <param name="selectedSampleSeriesKey">The selected sample series key.</param>
    ''' <param name="selectedSampleSeriesIndex">The index of the selected sample series.</param>
    Private Sub _seriesSelectBox_SelectionChanged(ByVal selectedSampleSeriesKey As String, ByVal selectedSampleSeriesIndex As String) Handles _seriesSelectBox.SelectionChanged
        Try
            _selectedSampleSeriesKey = selectedSampleSeriesKey
            ' CInt on the string throws for non-numeric text, which is caught below.
            _selectedSampleSeriesIndex = CInt(selectedSampleSeriesIndex)

            UpdateChart()
        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the _referenceSubtractedDataCheckBox control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub _referenceSubtractedDataCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _referenceSubtractedDataCheckBox.CheckedChanged
        Try
            ' While this flag is set, the next CheckedChanged call does nothing and clears it;
            ' it is set only where this handler assigns Checked itself.
            If _ignoreCheckOnce Then  ' change not ok
                _ignoreCheckOnce = False
            Else
                ParentForm.Cursor = Cursors.WaitCursor
                _useReferenceSubtractedData = _referenceSubtractedDataCheckBox.Checked
                ' False on the first call after loading settings, so that call uses the data
                ' already loaded; every later toggle disposes the data and reloads it in the
                ' newly chosen form.
                If _reloadData Then
                    'Dispose Data
                    If (_calibrationFreeConcInstance.DisposeAndReInitData(_useReferenceSubtractedData)) Then
                        If Not _noEdit Then
                            _referenceSubtractedDataCheckBox.Enabled = True
                        End If
                    Else
                        _referenceSubtractedDataCheckBox.Enabled = False
                        _useReferenceSubtractedData = Not _referenceSubtractedDataCheckBox.Checked
                        _ignoreCheckOnce = True
                        _referenceSubtractedDataCheckBox.Checked = _useReferenceSubtractedData
                        Util.EvalMessageBox(My.Resources.MESSAGE_NO_REF_SUB_DATA_EXIST, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                    _newData = True

                Else
                    'No need to reload the first time this is called
                    _reloadData = True
                End If


                _seriesSelectBox.Initialize(_calibrationFreeConcInstance, "", True)
                _selectedSampleSeriesKey = _seriesSelectBox.SelectedSampleSeriesKey
                _selectedSampleSeriesIndex = _seriesSelectBox.SelectedSampleSeriesIndex

                UpdateGrid()
                UpdateChart()
            End If


        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        Finally
            ' Runs on the early Return as well, so the wait cursor is always reset; ParentForm
            ' must not be Nothing here or in the WaitCursor line above.
            ParentForm.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the _blankSubtractedCheckbox control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub _blankSubtractedCheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _blankSubtractedCheckbox.CheckedChanged
        Try
            ParentForm.Cursor = Cursors.WaitCursor
            UpdateChart()
            ' The event argument is the blank-subtracted checkbox state, raised after the
            ' chart is redrawn.
            RaiseEvent ShowBlankSubtracedDataChanged(_blankSubtractedCheckbox.Checked)

        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        Finally
            ParentForm.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub _grid_CycleExpandChanged(ByVal expanded As Boolean) Handles _grid.CycleExpandChanged
        Try
            ' Raises the checkbox's own handler only when the value changes, which keeps
            ' checkbox and grid expansion in step.
            _expandAllCyclesCheckBox.Checked = expanded
        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try

    End Sub


    Private Sub _grid_SampleSeriesRowChanged(ByVal seriesIndex As Integer, ByVal includeState As Boolean, ByVal gridRowIndex As Integer, ByVal userClick As Boolean) Handles _grid.SampleSeriesRowIncludeStateChanged
        Dim selectedSeriesKey As String = ""
        Dim updateChartNeeded As Boolean = False
        Try
            'Change state in Calibration free conc object 
            _calibrationFreeConcInstance.SetSampleSeriesIncludedState(seriesIndex, includeState, False)
            selectedSeriesKey = _selectedSampleSeriesKey

            ' Clearing the key lets the select box pick another included series in place of
            ' the one just excluded.
            If Not (includeState) And seriesIndex = _selectedSampleSeriesIndex Then
                ' Deactivate item which was deselected and just pick another one
                selectedSeriesKey = ""
            End If
            ' The chart is redrawn only if the changed series is the one shown or nothing is
            ' shown.
            If (seriesIndex = _selectedSampleSeriesIndex Or _selectedSampleSeriesIndex < 0) Then
                updateChartNeeded = True
            End If
            _seriesSelectBox.Initialize(_calibrationFreeConcInstance, selectedSeriesKey, True)
            _selectedSampleSeriesIndex = _seriesSelectBox.SelectedSampleSeriesIndex
            _selectedSampleSeriesKey = _seriesSelectBox.SelectedSampleSeriesKey
            ' Only a user click cascades to the child rows and clears the tristate; calls from
            ' the child handler pass False so partial child selections survive.
            If userClick Then
                SetChildRowsIncludeStates(gridRowIndex, includeState)
                ' Remove tristate if userclick
                _grid.Grid(gridRowIndex, GRID_COL_CHECK).TriState = False
            End If

            If updateChartNeeded Then
                If _selectedSampleSeriesIndex >= 0 Then
                    UpdateChart()
                Else
                    ClearChart()
                End If

            End If
        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try

    End Sub

    Private Sub _grid_SampleSeriesChildRowChanged(ByVal seriesIndex As Integer, ByVal subSeriesIndex As Integer, ByVal includeState As Boolean, ByVal gridRowIndex As Integer) Handles _grid.SampleSeriesChildRowIncludeStateChanged
        Try
            _calibrationFreeConcInstance.SetSampleSubSeriesIncludedState(seriesIndex, subSeriesIndex, includeState)
            Dim seriesGridRowIndex As Integer
            Dim synchRowIndex As Integer = gridRowIndex
            'First Get seriesRowIndex
            While synchRowIndex >= 0 AndAlso _grid.Grid(synchRowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SUB_ROW 'level is subSeries
                synchRowIndex -= 1
            End While

            'SynchRowIndex should now refer to the SeriesRow

            seriesGridRowIndex = synchRowIndex

            'Count children in state and SeriesIndex
            synchRowIndex = seriesGridRowIndex + 1
            Dim numberOfChildrenSelected As Integer = 0
            Dim numberOfChildren As Integer = 0
            ' The bound is inclusive because the last grid row has index RowCount; the loop
            ' stops at the first row that is not a child, i.e. the next series row.
            While synchRowIndex <= _grid.Grid.RowCount AndAlso _grid.Grid(synchRowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SUB_ROW 'level is subSeries
                ' Column 6 holds a child's include state, column 2 the series checkbox, and
                ' columns 3 and 4 the series and sub-series indices.
                If CBool(_grid.Grid(synchRowIndex, GRID_COL_CYCLE).CellValue) Then
                    numberOfChildrenSelected += 1
                End If
                numberOfChildren += 1
                synchRowIndex += 1
            End While

            'Adjust the tristate & include state for series row depending on number of children
            If includeState Then
                If numberOfChildrenSelected = numberOfChildren Then
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).CellValue = True
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).TriState = False
                    If numberOfChildrenSelected = 1 Then
                        _grid_SampleSeriesRowChanged(seriesIndex, includeState, seriesGridRowIndex, False)
                        Return
                    End If

                Else
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).TriState = True
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).CellValue = "Indeterminate"
                    ' After an include, exactly one selected child means the series had none
                    ' before, so the series row itself must become included; userClick False
                    ' keeps its other children as they are.
                    If numberOfChildrenSelected = 1 Then
                        'Change state of series row item
                        'If One of the children are selected and one of the children changed state to true  
                        ' then set state of the series index item to true
                        _grid_SampleSeriesRowChanged(seriesIndex, includeState, seriesGridRowIndex, False)
                        ' The recursive call has already handled select box and chart, so
                        ' UpdateChart and UpdateGrid below are skipped on this path.
                        Return
                    End If
                End If
                UpdateChart()
            Else
                ' Excluding the last selected child excludes the whole series row as well.
                If numberOfChildrenSelected = 0 Then
                    'Change state of series row item
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).CellValue = False
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).TriState = False
                    _grid_SampleSeriesRowChanged(seriesIndex, includeState, seriesGridRowIndex, False)
                Else
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).TriState = True
                    _grid.Grid(seriesGridRowIndex, GRID_COL_CHECK).CellValue = "Indeterminate"
                    UpdateChart()
                End If
            End If

            UpdateGrid()
        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try

    End Sub

    Private Sub _grid_SampleSeriesRowChanged(ByVal selectedCurves As StringCollection, ByVal includeState As Boolean) Handles _grid.MultipleSeriesIncludeStateChanged
        Dim selectedSeriesKey As String = ""
        Dim updateChartNeeded As Boolean = False

        Dim seriesIndex As String
        Dim gridRowIndex As String

        'Change state in Calibration free conc object
        Try
            selectedSeriesKey = _selectedSampleSeriesKey
            ' Optimization to do prevent drawing until all changes are done
            _grid.Grid.BeginUpdate()
            For Each selectedCurve As String In selectedCurves
                'selectedCurveString contains seriesIndex + "|" + rowIndex
                seriesIndex = Int32.Parse(selectedCurve.Substring(0, selectedCurve.IndexOf("|"))).ToString
                gridRowIndex = Int32.Parse(selectedCurve.Substring(selectedCurve.IndexOf("|") + 1)).ToString

                _calibrationFreeConcInstance.SetSampleSeriesIncludedState(CInt(seriesIndex), includeState, False)

                If Not (includeState) And CDbl(seriesIndex) = _selectedSampleSeriesIndex Then
                    ' Deactivate item which was deselected and just pick another one
                    selectedSeriesKey = ""
                End If
                If (CDbl(seriesIndex) = _selectedSampleSeriesIndex Or _selectedSampleSeriesIndex < 0) Then
                    updateChartNeeded = True
                End If

                ' Remove tristate if userclick
                _grid.Grid(CInt(gridRowIndex), 2).TriState = False

                _grid.Grid(CInt(gridRowIndex), 2).CellValue = includeState

                SetChildRowsIncludeStates(CInt(gridRowIndex), includeState)

            Next
            _grid.Grid.EndUpdate()
            _grid.Grid.Refresh()

            ' The select box is rebuilt once after all series changed; its choice becomes the
            ' selected index and key, which may be negative when no series is left included.
            _seriesSelectBox.Initialize(_calibrationFreeConcInstance, selectedSeriesKey, True)
            _selectedSampleSeriesIndex = _seriesSelectBox.SelectedSampleSeriesIndex
            _selectedSampleSeriesKey = _seriesSelectBox.SelectedSampleSeriesKey

            If updateChartNeeded Then
                If _selectedSampleSeriesIndex >= 0 Then
                    UpdateChart()
                Else
                    ClearChart()
                End If

            End If
        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Expands all cycles in grid 
    ''' </summary>
    Private Sub _expandAllCyclesCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _expandAllCyclesCheckBox.CheckedChanged
        Try
            ChangeCycleExpand(_expandAllCyclesCheckBox.Checked)
        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub


    ''' <summary>
    ''' when showOriginalCheck box unchecked, disable blank subtraction check box and check it.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _showOriginalCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _showOriginalCheckBox.CheckedChanged
        Try
            If Not (_initializing) Then

                If (_showOriginalCheckBox.Checked = True) Then
                    _blankSubtractedCheckbox.Enabled = True
                Else
                    ' Checking the box here fires its own handler, which redraws the chart
                    ' before the redraw below.
                    _blankSubtractedCheckbox.Checked = True
                    _blankSubtractedCheckbox.Enabled = False
                End If

                UpdateChart()
            End If
        Catch ex As Exception
            ' Catch, log and show common dialog 
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try


    End Sub

#End Region

#Region "Private/Friend functions"


    Private Shared Function GetSampleSeriesName(ByVal sampleSeries As SampleSeriesInformation) As String
        ' Five spaces separate the sample and curve parts.
        Return My.Resources.HEADER_COL_SAMPLE & ": " & sampleSeries.Sample & _
          "     " & My.Resources.HEADER_COL_CURVE & ": " & sampleSeries.Curve

    End Function


    Friend Sub ChangeCycleExpand(ByVal expanded As Boolean)
        ' Kept so UpdateGrid rebuilds the grid with the same expansion.
        _cyclesExpanded = expanded
        _grid.Grid.BeginUpdate()
        _grid.ChangeExpandState(expanded)
        _grid.Grid.EndUpdate()
        _grid.Grid.Refresh()

    End Sub

    Friend Sub BlankSettingsChanged()
        ' This occurs when the values in the blank tab has been changed.
        _calibrationFreeConcInstance.PerformBlankSubtraction()
        UpdateGrid()
        UpdateChart()
    End Sub

    ''' <summary>
    ''' verifies that there are at least there points in both fit and cut range. if not an error message box will be show and the funciton returns false
    ''' if everything is fine the funciton will returns true
    ''' </summary>
    Private Function VerifyCurves() As Boolean
        Dim MissingPointsCycles As New List(Of String)
        Dim cyclesMissingPoints As String = String.Empty

        'init all curves
        Dim seriesList As List(Of SampleSeriesItem) = _calibrationFreeConcInstance.CurveSet.GetSeriesList
        Dim series As SampleSeriesItem
        For Each series In seriesList
            If series.Included Then
                ' adjust the fit range, this will make sure the the cut range is within the fit range
                series.AdjustFitRange()
                ' check all curves in series with flexible fit disabled
                Dim curvesAfterCut As ArrayList = series.GetCurvesAfterCut
                For Each curve As ConcCurveItem In curvesAfterCut
                    If curve.Included Then
                        If curve.VerifyCurve = False Then
                            ' All failing curves are collected so one message lists every one
                            ' of them by tooltip text.
                            MissingPointsCycles.Add(curve.ToolTip)
                        End If
                    End If
                Next

            End If
        Next

        If MissingPointsCycles.Count > 0 Then
            cyclesMissingPoints = My.Resources.MESSAGE_NOT_ENOUGH_POINTS + ControlChars.CrLf
            For Each cycleName As String In MissingPointsCycles
                cyclesMissingPoints = cyclesMissingPoints & cycleName & ControlChars.CrLf
            Next

            Util.EvalMessageBox(cyclesMissingPoints, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes both the grid cell and the model for every child row under the series row; a
    ''' non-numeric index cell throws.
    ''' </summary>
    Private Sub SetChildRowsIncludeStates(ByVal seriesGridRowIndex As Integer, ByVal includeState As Boolean)
        Dim synchRowIndex As Integer = seriesGridRowIndex + 1
        While synchRowIndex <= _grid.Grid.RowCount AndAlso _grid.Grid(synchRowIndex, GRID_COL_ROW_TYPE).Text = ROW_TYPE_SUB_ROW 'level is subSeries
            _grid.Grid(synchRowIndex, GRID_COL_CYCLE).CellValue = includeState
            Dim seriesIndex As Integer = Int32.Parse(_grid.Grid(synchRowIndex, GRID_COL_SERIES_INDEX).Text)
            Dim subSeriesIndex As Integer = Int32.Parse(_grid.Grid(synchRowIndex, GRID_COL_SUB_SERIES_INDEX).Text)
            _calibrationFreeConcInstance.SetSampleSubSeriesIncludedState(seriesIndex, subSeriesIndex, includeState)

            synchRowIndex += 1

        End While
    End Sub


#End Region

End Class
