' Lets the user choose a sample, a temperature and a curve name, and builds one or more subsets of
' curves from the cycles that match, shown in a chart and a grid. Init groups the sample cycles by
' sample name and temperature into a hashtable and fills the sample combo. Selecting a sample
' fills the temperatures, selecting a temperature fills the curve names, and selecting a curve
' initialises the active subset. _ignoreEvents stops that chain while the code sets the combos
' itself. LoadWizStepSettings and SaveWizStepSettings move the subsets to and from the wizard
' settings, and OnNext makes a blank-subtracted copy that GetWizStepResults hands on.
Imports Solrato.X100.Evaluation.[Shared]
Imports Solrato.Data.EvaluationDataManagement
Imports System.Drawing
Imports Solrato.Data.DataManagementBase
Imports System.Collections.Specialized
Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports Solrato.X100.SharedModules.Splitter

''' <summary>
''' Implements IWizStep, so the wizard drives it through LoadWizStepSettings, OnNext and
''' SaveWizStepSettings, after Init has filled the sample combo.
''' </summary>
Friend Class SelectCurvesControl
  Implements IWizStep

#Region " Constructor "
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub
#End Region

#Region "Private declarations"

#Region "Public Events"

  ''' <summary>
  ''' Raised from LoadWizStepSettings with True only when the curve set has at most one subset.
  ''' </summary>
  Friend Event MultipleRmaxEnabled(ByVal enabled As Boolean)
  ''' <summary>
  ''' True when the subset concerned has a MaxNoInjections of 1, the only case where
  ''' AdjustInjectionStart is meant to be offered.
  ''' </summary>
  Friend Event AdjustInjectionStartEnabled(ByVal enabled As Boolean)

#End Region

#Region "Private Constants"

  Private Const _SECTION_SUBSET As String = "Subset"
  Private Const _NODE_SAMPLE As String = "Sample"
  Private Const _NODE_TEMPERATURE As String = "Temperature"
  Private Const _NODE_CURVE_NAME As String = "CurveName"
  Private Const _NODE_CYCLES As String = "Cycles"

  ''' <summary>
  ''' Marks where the sample part of a cycles-hash key starts. For sample "A" at 25,
  ''' GenerateCyclesHashKey gives "&lt;SAMPLE&gt;A&lt;TEMP&gt;25".
  ''' </summary>
  Private Const _SAMPLE As String = "<SAMPLE>"

  ''' <summary>
  ''' Separates the sample name from the temperature in a cycles-hash key. The parse functions split
  ''' at its first occurrence.
  ''' </summary>
  Private Const _TEMP As String = "<TEMP>"

#End Region

#Region "Private Variables"

  Private _dataReader As Solrato.Data.EvaluationDataManagement.DataReader
  ''' <summary>
  ''' Maps a composite sample/temperature key to an ArrayList of CycleItem. It is filled once by
  ''' InitCyclesHash and only read afterwards.
  ''' </summary>
  Private _cyclesHash As Hashtable
  ''' <summary>
  ''' Holds the subsets the user edits, with the raw curves. _curveSetAfterBlank is rebuilt from it
  ''' on each OnNext and returned by GetWizStepResults.
  ''' </summary>
  Private _curveSetBeforeBlank As CurveSetItem
  Private _curveSetAfterBlank As CurveSetItem

  ''' <summary>
  ''' Used to pick the subset's chart colour and, plus one, as the subset number passed to the grid.
  ''' </summary>
  Private _activeSubSetIndex As Integer
  Private _activeSubSet As SampleSubSetItem
  ''' <summary>
  ''' True while the code changes combos, list box or check boxes itself, so the handlers do not
  ''' re-initialise the active subset or redraw.
  ''' </summary>
  Private _ignoreEvents As Boolean
  ''' <summary>
  ''' Set by user changes to sample, curve or subsets. When it is True at save time, the settings of
  ''' later wizard steps are cleared and re-initialised.
  ''' </summary>
  Private _clearFollowingWizSteps As Boolean
  Private _message As String

#End Region

#End Region '  Private declarations

#Region "Private Methods"

#Region "Dropdowns"

  ''' <summary>
  ''' Reads only the sample cycles and files each one under its sample name and temperature. Cycles
  ''' without a non-blank Sample keyword on their first sample injection are skipped. Returns False
  ''' after a message when there are no sample cycles or none has a sample name.
  ''' </summary>
  Private Function InitCyclesHash() As Boolean

    Dim datasel As New DataSelection
    datasel.AddCycleASP(CycleASP.Sample)
    Dim cycles As List(Of CycleItem) = _dataReader.GetCycles(datasel)
    If cycles.Count = 0 Then
      Call [Shared].Util.EvalMessageBox("No sample cycles found.", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Return False
    End If

    Dim curve As CurveItem
    Dim keyItem As KeywordItem
    Dim sample As String
    Dim temperature As Integer
    Dim cyclesHashKey As String

    Dim cyclesForThisSample As ArrayList

    For Each cycle As CycleItem In cycles
      ' The sample name and temperature of the whole cycle are read from a single curve of that
      ' cycle.
      curve = cycle.Curves.AnyCurve
      keyItem = curve.GetKeyword(KeywordType.Sample, curve.FirstSampleInjectionName)

      If Not keyItem Is Nothing AndAlso keyItem.Value.Trim <> "" Then
        sample = keyItem.Value
        temperature = curve.Temperature
        cyclesHashKey = GenerateCyclesHashKey(sample, temperature)

        ' Cycles with the same sample and temperature share one list, so one key can hold several
        ' cycles.
        If _cyclesHash.ContainsKey(cyclesHashKey) Then
          cyclesForThisSample = CType(_cyclesHash(cyclesHashKey), ArrayList)
          cyclesForThisSample.Add(cycle)
        Else
          cyclesForThisSample = New ArrayList
          cyclesForThisSample.Add(cycle)
          _cyclesHash.Add(cyclesHashKey, cyclesForThisSample)
        End If
      End If
    Next

    If _cyclesHash.Count = 0 Then
      Call [Shared].Util.EvalMessageBox("No sample names found.", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Return False
    End If

    Return True
  End Function

  Private Function GenerateCyclesHashKey(ByVal sampleName As String, ByVal temperature As Integer) As String
    Return _SAMPLE & sampleName & _TEMP & temperature
  End Function

  Private Function GetSampleNameFromCyclesHashKey(ByVal key As String) As String
    ' For "<SAMPLE>A<TEMP>25" the start is 8 and the length is 9 - 8 = 1, giving "A".
    Return key.Substring(_SAMPLE.Length, key.IndexOf(_TEMP) - _SAMPLE.Length)
  End Function

  Private Function GetTemperatureFromCyclesHashKey(ByVal key As String) As String
    ' For "<SAMPLE>A<TEMP>25" this starts at 9 + 6 = 15 and gives "25".
    Return key.Substring(key.IndexOf(_TEMP) + _TEMP.Length)
  End Function

  ''' <summary>
  ''' Collects every temperature stored for the selected sample across all hash keys and rebuilds
  ''' the temperature combo. It does not select an item, so callers set the selection afterwards. A
  ''' sample must be selected.
  ''' </summary>
  Private Sub UpdateTempCombo()

    Dim sample As String = _sampleCb.SelectedItem.ToString

    Dim temps As ArrayList = New ArrayList

    Dim temperature As Integer
    'find temperatures for selected sample
    For Each key As String In _cyclesHash.Keys
      If GetSampleNameFromCyclesHashKey(key) = sample Then
        temperature = Integer.Parse(GetTemperatureFromCyclesHashKey(key), System.Globalization.NumberStyles.Integer)
        temps.Add(temperature)
      End If
    Next

    ' The list holds Integers, so the sort is numeric: 5, 25, 37 rather than text order.
    temps.Sort()

    _temperatureCb.Items.Clear()
    For Each temp As Integer In temps
      _temperatureCb.Items.Add(temp)
    Next

  End Sub

  ''' <summary>
  ''' Needs both a sample and a temperature selected. Gathers curve names from every cycle of that
  ''' group, drops case-only duplicates, and orders them by curve type.
  ''' </summary>
  Private Sub UpdateCurveCombo()

    Dim sample As String = _sampleCb.SelectedItem.ToString
    Dim temp As String = _temperatureCb.SelectedItem.ToString

    Dim key As String = GenerateCyclesHashKey(sample, Integer.Parse(temp))

    Dim cycles As ArrayList = CType(_cyclesHash(key), ArrayList)

    Dim curveNames As New Hashtable
    'If a curve name exists both uppercase and lowercase we remove 1 of them since they are the same
    For Each cycle As CycleItem In cycles
      For Each curve As CurveItem In cycle.Curves
        ' The uppercase name is the key, so of "Fc1" and "FC1" only the spelling met first is
        ' kept.
        If Not curveNames.ContainsKey(curve.Name.ToUpper) Then
          curveNames.Add(curve.Name.ToUpper, curve.Name)
        End If
      Next
    Next

    Dim uniqueCurveNames As New ArrayList
    For Each uniquekey As String In curveNames.Keys
      uniqueCurveNames.Add(curveNames(uniquekey))
    Next

    ' Only KineticsSingle, Concentration and Affinity names reach the combo, each group sorted
    ' alphabetically. Names of any other type are left out.
    Dim sortedCurveNames As New ArrayList
    Dim curveTypeSpecificNames As ArrayList
    'First all the kinetics names in sorted order, then concentration, then affinity
    curveTypeSpecificNames = New ArrayList
    For Each curveName As String In uniqueCurveNames
      If _dataReader.GetCurveTypeFromCurveName(curveName) = CurveType.KineticsSingle Then
        curveTypeSpecificNames.Add(curveName)
      End If
    Next
    If curveTypeSpecificNames.Count > 0 Then
      curveTypeSpecificNames.Sort()
      sortedCurveNames.AddRange(curveTypeSpecificNames)
    End If
    ' AddRange copied the elements into sortedCurveNames, so clearing the scratch list for the
    ' next type keeps them.
    curveTypeSpecificNames.Clear()
    For Each curveName As String In uniqueCurveNames
      If _dataReader.GetCurveTypeFromCurveName(curveName) = CurveType.Concentration Then
        curveTypeSpecificNames.Add(curveName)
      End If
    Next
    If curveTypeSpecificNames.Count > 0 Then
      curveTypeSpecificNames.Sort()
      sortedCurveNames.AddRange(curveTypeSpecificNames)
    End If
    curveTypeSpecificNames.Clear()
    For Each curveName As String In uniqueCurveNames
      If _dataReader.GetCurveTypeFromCurveName(curveName) = CurveType.Affinity Then
        curveTypeSpecificNames.Add(curveName)
      End If
    Next
    If curveTypeSpecificNames.Count > 0 Then
      curveTypeSpecificNames.Sort()
      sortedCurveNames.AddRange(curveTypeSpecificNames)
    End If

    _curveCb.Items.Clear()
    _curveCb.Items.AddRange(sortedCurveNames.ToArray)
  End Sub

#End Region

  ''' <summary>
  ''' Redraws only the active subset. With a single subset it passes Color.Empty; otherwise the
  ''' colour comes from the subset index, so a subset keeps the same colour across redraws.
  ''' </summary>
  Private Sub UpdateChart()

    _chart.BeginUpdate()

    _chart.Clear()
    Dim curveColor As Color
    If _curveSetBeforeBlank.NoSubsets = 1 Then
      curveColor = Color.Empty
    Else
      curveColor = KineticsAffinity.GetColor(_activeSubSetIndex)
    End If
    _activeSubSet.DisplayInChart(_chart, curveColor, _concentrationSeriesCheckBox.Checked, _blanksCheckBox.Checked, _averageBlanksCheckBox.Checked)

    _chart.EndUpdate()

  End Sub

  ''' <summary>
  ''' Rebuilds the grid for the active subset and scrolls back to cell (1, 1), since the content may
  ''' have changed length.
  ''' </summary>
  Private Sub UpdateGrid()

    _grid.Clear()
    _activeSubSet.DisplayInGrid(EnumsAndHelp.WizardGridMode.SelectCurves, _grid, 1, _activeSubSetIndex + 1, True, True)
    _grid.Grid.ScrollCellInView(1, 1)

  End Sub

#End Region '  Private Methods

#Region "Friend Methods"

  ''' <summary>
  ''' Must run before LoadWizStepSettings, which selects the first sample. Returns False, with the
  ''' combos still empty, when InitCyclesHash finds no usable cycles. In published mode the filter
  ''' panel is disabled.
  ''' </summary>
  Friend Function Init(ByVal datareader As Solrato.Data.EvaluationDataManagement.DataReader, ByVal publishedMode As Boolean) As Boolean

    _dataReader = datareader

    _cyclesHash = New Hashtable()
    If Not InitCyclesHash() Then
      Return False
    End If

    _filterPanel.Enabled = Not publishedMode

    ' The hashtable has one key per sample and temperature, so the Contains check adds each sample
    ' name once. Sorted keeps the names alphabetical.
    _sampleCb.Sorted = True
    _sampleCb.BeginUpdate()
    For Each key As String In _cyclesHash.Keys

      Dim sampleName As String = GetSampleNameFromCyclesHashKey(key)

      If Not _sampleCb.Items.Contains(sampleName) Then _sampleCb.Items.Add(sampleName)
    Next
    _sampleCb.EndUpdate()

    _chart.Init("Time", "s", "Response", "RU", False)
    _grid.Init(EnumsAndHelp.WizardGridMode.SelectCurves)

    _msgBoxTimer.Enabled = False

    Return True
  End Function

  ''' <summary>
  ''' Hands back the blank-subtracted set from the last successful OnNext. Before any OnNext it is
  ''' Nothing.
  ''' </summary>
  Friend Sub GetWizStepResults(ByRef curveSet As CurveSetItem)
    curveSet = _curveSetAfterBlank
  End Sub

  Friend Sub ShowSubsets()
    _subsetGb.Visible = True
  End Sub

  ''' <summary>
  ''' The dialog gets a copy with zero adjustment, so it works from the unadjusted curves, and it
  ''' starts from the current adjustment. Only OK writes the new value to the active subset and
  ''' redraws; Cancel leaves everything unchanged. The help topic is shown again in either case.
  ''' </summary>
  Friend Sub AdjustInjectionStart()
    Dim adjustInjectionStartPart As New AdjustInjectionStartDialog
    Dim injectionStartAdjustment As Double

    Dim subsetCopy As SampleSubSetItem = _activeSubSet.Copy(False)
    subsetCopy.UpdateInjectionStartAdjustment(0)

    injectionStartAdjustment = _activeSubSet.InjectionStartAdjustment
    If adjustInjectionStartPart.DoModal(FindForm(), subsetCopy, injectionStartAdjustment) = System.Windows.Forms.DialogResult.OK Then

      _activeSubSet.UpdateInjectionStartAdjustment(injectionStartAdjustment)

      'display curves according to adjustment
      UpdateGrid()
      UpdateChart()
    End If
    ShowHelpTopic(FindForm(), EnumsAndHelp.HelpTopic.WizStepSelectCurves, False)
  End Sub

#End Region ' Friend Methods

#Region "Event Handlers"

  ''' <summary>
  ''' Choosing index 0 fires the temperature handler, which fills the curves and selects the first,
  ''' which initialises the active subset. Every listed sample came from a key, so it has at least
  ''' one temperature.
  ''' </summary>
  Private Sub _sampleCb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _sampleCb.SelectedIndexChanged
    Try
      If _ignoreEvents Then Exit Sub

      _clearFollowingWizSteps = True

      UpdateTempCombo()
      _temperatureCb.SelectedIndex = 0

    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(ParentForm, ex)
    End Try
  End Sub

  Private Sub _temperatureCb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _temperatureCb.SelectedIndexChanged
    Try
      If _ignoreEvents Then Exit Sub

      ' Selecting the first curve fires the curve handler, which initialises the active subset for
      ' the new sample and temperature.
      UpdateCurveCombo()

      'select first curve
      _curveCb.SelectedIndex = 0

    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(ParentForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Re-initialises the active subset from the three combos, then refreshes the grid and chart.
  ''' </summary>
  Private Sub _curveCb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _curveCb.SelectedIndexChanged
    If _ignoreEvents Then Exit Sub

    Try
      _clearFollowingWizSteps = True
      Dim message As String = ""
      _activeSubSet.Init(_sampleCb.SelectedItem.ToString, Integer.Parse(_temperatureCb.SelectedItem.ToString), _curveCb.SelectedItem.ToString, _dataReader, message)

      ' The injection-start adjustment is offered only for single-injection subsets.
      RaiseEvent AdjustInjectionStartEnabled(_activeSubSet.MaxNoInjections = 1)

      UpdateGrid()
      UpdateChart()

      If message <> "" Then
        _message = message
        ' A 1 ms timer shows the message box once the selection-change handling has returned,
        ' rather than in the middle of it.
        _msgBoxTimer.Interval = 1
        _msgBoxTimer.Enabled = True
      End If

    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm, ex)
    End Try

  End Sub

  ''' <summary>
  ''' The grid already shows the toggled state, so only the chart is redrawn.
  ''' </summary>
  Private Sub _grid_CurveIncludeStateChanged(ByVal subsetIndex As Integer, ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal includeState As Boolean) Handles _grid.CurveIncludeStateChanged
    Try
      _activeSubSet.SetCurveIncludeState(fileIndex, cycleNumber, includeState)
      UpdateChart()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(ParentForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Each entry is parsed around ":" and "-". For "S:2-5" the numbers are 2 and 5, passed in the
  ''' file-index and cycle-number positions of SetCurveIncludeState. The grid is rebuilt too, since
  ''' several rows change.
  ''' </summary>
  Private Sub _grid_MultipleCurvesIncludeStateChanged(ByVal selectedCurves As System.Collections.Specialized.StringCollection, ByVal includeState As Boolean) Handles _grid.MultipleCurvesIncludeStateChanged
    Try
      Dim start, stop_ As Integer
      For Each curve As String In selectedCurves
        start = Integer.Parse(curve.Substring(curve.IndexOf(":") + 1, curve.IndexOf("-") - curve.IndexOf(":") - 1))
        stop_ = Integer.Parse(curve.Substring(curve.IndexOf("-") + 1))
        _activeSubSet.SetCurveIncludeState(start, stop_, includeState)
      Next
      UpdateGrid()
      UpdateChart()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(ParentForm, ex)
    End Try

  End Sub

  ''' <summary>
  ''' Switches the active subset. If it has no curve name yet, as for a subset just added, it
  ''' returns before touching the views. Otherwise the curve combo is set with events suppressed, so
  ''' the subset keeps its data and is not re-initialised.
  ''' </summary>
  Private Sub _subsetLb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _subsetLb.SelectedIndexChanged
    Try
      If _ignoreEvents Then Exit Sub

      _activeSubSet = _curveSetBeforeBlank.GetSelectedSubSet(_subsetLb, _activeSubSetIndex)
      If _activeSubSet.CurveName Is Nothing Then Exit Sub

      _ignoreEvents = True
      _curveCb.SelectedItem = _activeSubSet.CurveName

      UpdateGrid()
      UpdateChart()

      _ignoreEvents = False

    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(ParentForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Adding appends an empty subset and selects it, which makes it the active subset through the
  ''' list box handler. A curve is then chosen for it.
  ''' </summary>
  Private Sub SubSetButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _addButton.Click, _deleteButton.Click
    Try

      _clearFollowingWizSteps = True

      If sender Is _addButton Then
        Dim newSubSet As SampleSubSetItem = New SampleSubSetItem
        _curveSetBeforeBlank.AddSampleSubSet(newSubSet)
        _curveSetBeforeBlank.UpdateListBox(_subsetLb)
        _subsetLb.SelectedIndex = _subsetLb.Items.Count - 1

        'try to to select the same curve type as in previous subset
        Dim previousSubSet As SampleSubSetItem = _curveSetBeforeBlank.GetSubset(_curveSetBeforeBlank.NoSubsets - 2)
        ' Prefers the curve after the previous subset's curve when it has the same type, else the
        ' same curve. With [K1, K2, C1], after K1 it picks K2; after K2, C1 differs in type, so K2
        ' is picked again. Min clamps at the last item.
        Dim indexOfSamePosition As Integer = _curveCb.Items.IndexOf(previousSubSet.CurveName)
        Dim indexOfNextPosition As Integer = System.Math.Min(indexOfSamePosition + 1, _curveCb.Items.Count - 1)
        If _dataReader.GetCurveTypeFromCurveName(previousSubSet.CurveName) = _dataReader.GetCurveTypeFromCurveName(CStr(_curveCb.Items(indexOfNextPosition))) Then
          ' Setting the index already selected raises no event, so the handler is called directly
          ' to initialise the new subset.
          If _curveCb.SelectedIndex = indexOfNextPosition Then
            _curveCb_SelectedIndexChanged(Nothing, Nothing)
          Else
            _curveCb.SelectedIndex = indexOfNextPosition
          End If
        Else
          If _curveCb.SelectedIndex = indexOfSamePosition Then
            _curveCb_SelectedIndexChanged(Nothing, Nothing)
          Else
            _curveCb.SelectedIndex = indexOfSamePosition
          End If
        End If
      End If

      ' Removes the subset selected in the list box and makes the first subset selected, which
      ' updates the active subset and views through the list box handler.
      If sender Is _deleteButton Then
        _curveSetBeforeBlank.DeleteSampleSubSet(_subsetLb)
        _curveSetBeforeBlank.UpdateListBox(_subsetLb)
        _subsetLb.SelectedIndex = 0
      End If

      ' Allows up to MAX_SUBSETS and always keeps one. Sample and temperature are locked once
      ' there is more than one subset, so all subsets share the values OnNext writes to the set.
      _addButton.Enabled = _curveSetBeforeBlank.NoSubsets < MAX_SUBSETS
      _deleteButton.Enabled = _curveSetBeforeBlank.NoSubsets > 1
      _sampleCb.Enabled = _curveSetBeforeBlank.NoSubsets = 1
      _temperatureCb.Enabled = _sampleCb.Enabled

    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(ParentForm, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Redraws only, since the check boxes just change which series the chart shows.
  ''' </summary>
  Private Sub ChartCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _concentrationSeriesCheckBox.CheckedChanged, _blanksCheckBox.CheckedChanged, _averageBlanksCheckBox.CheckedChanged
    Try
      If _ignoreEvents Then Exit Sub
      UpdateChart()
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(FindForm(), ex)
    End Try
  End Sub

  Private Sub _msgBoxTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _msgBoxTimer.Tick
    ' Disabled first, so each message is shown once per tick.
    _msgBoxTimer.Enabled = False
    [Shared].Util.EvalMessageBox(_message, MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub

#End Region

#Region "Implemented Wizard Step Interface"

  ''' <summary>
  ''' Refuses to proceed while any subset has no included curves. Otherwise it disposes the previous
  ''' result and runs blank subtraction on a copy, so the editable set keeps its raw curves for
  ''' going back. Returning False keeps the wizard on this step.
  ''' </summary>
  Friend Function OnNext() As Boolean Implements IWizStep.OnNext
    'check that there are included curves
    For Each subset As SampleSubSetItem In _curveSetBeforeBlank
      If subset.NumberOfIncludedCurves = 0 Then
        If _curveSetBeforeBlank.NoSubsets = 1 Then
          [Shared].Util.EvalMessageBox("The data set does not contain any curves with non-zero sample concentration.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
          [Shared].Util.EvalMessageBox("One or more data sets do not contain any curves with non-zero sample concentration.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return False
      End If
    Next

    _curveSetBeforeBlank.SetSampleName(_sampleCb.SelectedItem.ToString)
    _curveSetBeforeBlank.SetTemperature(CInt(_temperatureCb.SelectedItem))

    If Not _curveSetAfterBlank Is Nothing Then
      _curveSetAfterBlank.Dispose()
      _curveSetAfterBlank = Nothing
    End If

    _curveSetAfterBlank = _curveSetBeforeBlank.Copy(True)

    Dim message As String = ""
    _curveSetAfterBlank.PerformBlankSubtraction(message)

    ' A non-empty message lists the curves without matching blanks. Cancel returns False and keeps
    ' the user here.
    If message <> "" Then
      'ask the user if he wants to continue anyway
      If [Shared].Util.EvalMessageBox(("Blank subtraction was not performed for the follwing curves:" & vbCrLf & vbCrLf & "<VAR>No matching blanks were found." & vbCrLf & vbCrLf & "Proceed anyway?").Replace("<VAR>", message), MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Cancel Then Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' The function has no statements, so it returns the Boolean default, False.
  ''' </summary>
  Friend Function OnBack() As Boolean Implements IWizStep.OnBack

  End Function

  ''' <summary>
  ''' Replaces any previous curve set. With no saved sample name it starts fresh with one hidden
  ''' subset. Otherwise it rebuilds the saved subsets with events suppressed. In both cases the
  ''' following wizard steps are not marked for clearing.
  ''' </summary>
  Public Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.LoadWizStepSettings

    Dim message As String = ""

    ' The check boxes are reset without a redraw, since there may be no active subset yet.
    _ignoreEvents = True
    'check both checkboxes by default
    _concentrationSeriesCheckBox.Checked = True
    _blanksCheckBox.Checked = True
    _ignoreEvents = False

    If Not _curveSetBeforeBlank Is Nothing Then
      _curveSetBeforeBlank.Dispose()
      _curveSetBeforeBlank = Nothing
    End If

    _curveSetBeforeBlank = New CurveSetItem()

    If wizardSettings.SampleName = "" Then

      _subsetGb.Visible = False

      Dim subsetItem As New SampleSubSetItem
      _curveSetBeforeBlank.AddSampleSubSet(subsetItem)
      _curveSetBeforeBlank.UpdateListBox(_subsetLb)
      ' This sets _activeSubSet before the sample selection below reaches the curve handler, which
      ' initialises that subset.
      _subsetLb.SelectedIndex = 0

      ' Starts the sample, temperature and curve chain, which relies on Init having filled the
      ' sample combo.
      _sampleCb.SelectedIndex = 0

    Else

      _ignoreEvents = True

      'retrieve sample name from wizardSettings
      Dim sampleName As String = wizardSettings.SampleName

      'must be set before _temperatureCb
      _sampleCb.SelectedItem = sampleName
      'update _temperatureCb with all available temperatures for sample
      UpdateTempCombo()

      'retrieve temperature from wizardSettings
      Dim temperature As Integer = Integer.Parse(wizardSettings.Temperature)
      ' The combo holds Integers, so the parsed Integer is needed for the item to match.
      _temperatureCb.SelectedItem = temperature

      Dim i As Integer = 0
      Dim curveName As String
      Dim sampleCycles As String
      Dim blankCycles As String

      Dim newSubSet As SampleSubSetItem

      ' Saved subset sections are read in order from 0 until the first missing one.
      While wizardSettings.DoSubsetSectionExist(i)
        curveName = wizardSettings.GetCurveName(i)
        newSubSet = New SampleSubSetItem
        newSubSet.Init(sampleName, temperature, curveName, _dataReader, message)
        newSubSet.UpdateInjectionStartAdjustment(wizardSettings.GetAdjustment(i))
        ' Everything is excluded first, so only the saved sample and blank cycles end up included.
        newSubSet.SetAllCurvesIncludeState(False)
        sampleCycles = wizardSettings.GetSampleCycles(i)
        newSubSet.SetCurveIncludeState(sampleCycles, True)
        blankCycles = wizardSettings.GetBlankCycles(i)
        newSubSet.SetCurveIncludeState(blankCycles, True)
        _curveSetBeforeBlank.AddSampleSubSet(newSubSet)

        i += 1
      End While

      _subsetGb.Visible = _curveSetBeforeBlank.NoSubsets > 1
      _curveSetBeforeBlank.UpdateListBox(_subsetLb)
      _subsetLb.SelectedIndex = 0
      _activeSubSet = _curveSetBeforeBlank.GetSelectedSubSet(_subsetLb, _activeSubSetIndex)

      ' With events suppressed, the curve combo has to be filled here before the saved curve name
      ' can be selected.
      UpdateCurveCombo()
      _curveCb.SelectedItem = _activeSubSet.CurveName

      _sampleCb.Enabled = _curveSetBeforeBlank.NoSubsets = 1
      _temperatureCb.Enabled = _sampleCb.Enabled

      UpdateGrid()

      UpdateChart()

      _ignoreEvents = False

    End If
    _deleteButton.Enabled = _curveSetBeforeBlank.NoSubsets > 1
    RaiseEvent MultipleRmaxEnabled(_curveSetBeforeBlank.NoSubsets <= 1)
    RaiseEvent AdjustInjectionStartEnabled(_curveSetBeforeBlank.MaxNoInjections = 1)

    _clearFollowingWizSteps = False
  End Sub

  ''' <summary>
  ''' Writes the sample, temperature and, for each subset, the curve name, adjustment and included
  ''' cycles. Saved cuts for a subset are cleared only when its included blank cycles differ from
  ''' those already stored.
  ''' </summary>
  Public Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.SaveWizStepSettings

    If _clearFollowingWizSteps Then
      wizardSettings.ClearAndReInit()
    End If

    wizardSettings.SampleName = _sampleCb.SelectedItem.ToString
    wizardSettings.Temperature = _temperatureCb.SelectedItem.ToString
    Dim subset As SampleSubSetItem
    Dim blank As String
    For n As Integer = 0 To _curveSetBeforeBlank.NoSubsets - 1
      subset = _curveSetBeforeBlank.GetSubset(n)
      wizardSettings.SetCurveName(n, subset.CurveName)
      wizardSettings.SetAdjustment(n, subset.InjectionStartAdjustment)
      wizardSettings.SetSampleCycles(n, subset.AllIncludedCycleNames())
      Dim storedBlank As String = wizardSettings.GetBlankCycles(n)
      blank = subset.AllIncludedBlankCycleNames()
      If storedBlank <> blank Then wizardSettings.ClearCuts(n)
      wizardSettings.SetBlankCycles(n, blank)
    Next
  End Sub

#End Region

End Class
