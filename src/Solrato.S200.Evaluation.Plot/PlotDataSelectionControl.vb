' Hosts three drop-down selectors for curve names, cycle types and variable values, which read
' from and write back into the PlotSettings of the Plot passed to Init. Init runs
' UpdateCurveSelectionBox, InitializePreviousNextDialogs and UpdateGridsAndChart in that order.
' The first refreshes the available curves and prunes stale selections, the second fills and
' preselects all three select boxes, and the third pushes the chosen curves into the settings and
' writes the captions. When a drop-down closes with a changed selection, the click handler reruns
' UpdateGridsAndChart and raises ControlUpdateTriggered. The hide flags are reapplied after each
' of these steps.
Imports System
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared
Imports System.Windows.Forms

Public Class PlotDataSelectionControl
    Inherits UserControl
    ''' <summary>
    ''' Raised only from the drop-down click handler, after a changed selection has been written
    ''' back and the captions refreshed; the event args are Nothing.
    ''' </summary>
    Public Event ControlUpdateTriggered As EventHandler

    ''' <summary>
    ''' Set by Init; the populate, update and click methods all dereference it, so none of them may
    ''' run before Init.
    ''' </summary>
    Private _plotInstance As Plot
    ''' <summary>
    ''' Pop-up lists opened by the drop-down clicks; InitializePreviousNextDialogs clears and
    ''' refills each one, and UpdateCurveSelectionBox also refills the curve list.
    ''' </summary>
    Private _curveNameSelectBox As ItemPreviousNextSelectBox = New ItemPreviousNextSelectBox(1, 0)
    Private _cycleTypeSelectBox As ItemPreviousNextSelectBox = New ItemPreviousNextSelectBox(1, 0)
    Private _variableValuesSelectBox As ItemPreviousNextSelectBox = New ItemPreviousNextSelectBox(1, 0)
    ''' <summary>
    ''' Baselines of the last applied selection for each drop-down, compared after a drop-down
    ''' closes to detect a change; they start empty.
    ''' </summary>
    Private _selectedVariablesValues As ArrayList = New ArrayList
    Private _selectedCurves As ArrayList = New ArrayList
    Private _selectedCycles As ArrayList = New ArrayList
    ''' <summary>
    ''' Keyword whose display name labels both the cycle-type column and the cycle-type caption.
    ''' </summary>
    Public Const KEYWORD_ASSAY_STEP_PURPOSE As String = "AssayStepPurpose"

    ''' <summary>
    ''' All three hide flags start True; setting one through its property applies it at once, and
    ''' the methods below reapply them after each refresh.
    ''' </summary>
    Private _hidePreviousNextButtonsCycleTypeAndVariableValue As Boolean = True
    Private _hideCycleTypeAndVariableValue As Boolean = True
    Private _hidePreviousNextButtonsCurveNames As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property HidePreviousNextButtonsCycleTypeAndVariableValue() As Boolean
        Get
            Return _hidePreviousNextButtonsCycleTypeAndVariableValue
        End Get
        Set(ByVal value As Boolean)
            _hidePreviousNextButtonsCycleTypeAndVariableValue = value
            ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        End Set
    End Property

    Public Property HidePreviousNextButtonsCurveNames() As Boolean
        Get
            Return _hidePreviousNextButtonsCurveNames
        End Get
        Set(ByVal value As Boolean)
            _hidePreviousNextButtonsCurveNames = value
            ApplyHidePreviousNextButtonsCurveNames()
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides the cycle-type and variable-value selectors together;
    ''' InitializePreviousNextDialogs calls it last, so it decides their final visibility after the
    ''' plot-type check made there.
    ''' </summary>
    Public Sub ApplyHideCycleTypeAndVariableValue()
        _cycleTypesItemPreviousNext.Visible = Not (HideCycleTypeAndVariableValue)
        _variableValuesItemPreviousNext.Visible = Not (HideCycleTypeAndVariableValue)

    End Sub

    Public Property HideCycleTypeAndVariableValue() As Boolean
        Get
            Return _hideCycleTypeAndVariableValue
        End Get
        Set(ByVal value As Boolean)
            _hideCycleTypeAndVariableValue = value
            ApplyHideCycleTypeAndVariableValue()
        End Set
    End Property
    ''' <summary>
    ''' Binds the control to a plot and fills it; it must be called before any drop-down is used.
    ''' </summary>
    Friend Sub Init(ByVal plotInstance As Plot)
        'Init variables
        Me._plotInstance = plotInstance

        ' initially we are in auto mode
        Dim inManualMode As Boolean = False
        ' inManualMode is fixed at False, so the boxes and their previous/next buttons always end
        ' up enabled here.
        _curveNameSelectBox.Enabled = Not inManualMode
        _cycleTypeSelectBox.Enabled = Not inManualMode
        _variableValuesSelectBox.Enabled = Not inManualMode
        ' Give the spinbuttons the same capability in auto/manual mode
        _curveNamesItemPreviousNext.EnablePreviousNextButtons(Not inManualMode)
        _cycleTypesItemPreviousNext.EnablePreviousNextButtons(Not inManualMode)
        _variableValuesItemPreviousNext.EnablePreviousNextButtons(Not inManualMode)
        ' Runs first so stale names are pruned from SelectedCurveNames before the boxes are filled
        ' and preselected.
        UpdateCurveSelectionBox()

        InitializePreviousNextDialogs()
        'Init Result Grid And Report Chart
        UpdateGridsAndChart()
        ' set collapsing selectionfields in spinbutton
        ApplyHidePreviousNextButtonsCurveNames()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
    End Sub

    ''' <summary>
    ''' Rebuilds all three select boxes from scratch, both columns and items, and preselects each
    ''' one from the settings.
    ''' </summary>
    Friend Sub InitializePreviousNextDialogs()
        ' Variable For Populating Selection Dialogs
        Dim cycleTypes As ArrayList = New ArrayList
        Dim curveName As Object
        Dim variableValue As Object
        Dim inserted As Boolean
        Dim aDictionary As Dictionary(Of String, Object)
        Dim columnName As String = ""

        'INITIALIZE SELECT BOXES -------------------------------------
        'CURVE NAME
        _curveNameSelectBox.ClearColumns()
        _curveNameSelectBox.ClearItems()
        _curveNameSelectBox.AllowMultiSelect = True
        _curveNameSelectBox.AddColumn("Curve Name", False)
        For Each curveName In _plotInstance.PlotSettings.AvailableCurveNames
            ' An empty FilteredCurveTypes means no filter; otherwise the curve's type, as its enum
            ' name string, must appear in the filter.
            If _plotInstance.PlotSettings.FilteredCurveTypes.Count = 0 OrElse _
            _plotInstance.PlotSettings.FilteredCurveTypes.Contains(_plotInstance.DataReader.GetCurveTypeFromCurveName(CStr(curveName)).ToString) Then
                aDictionary = New Dictionary(Of String, Object)
                aDictionary.Add("Curve Name", curveName)
                _curveNameSelectBox.AddItem(aDictionary)
            End If
        Next
        _curveNameSelectBox.SortCol(1, False)
        ' if is nothing selected, select the first report point 
        Try
            ' With nothing selected, this picks the available curve with the highest CurveType
            ' value, and ties go to the first in dictionary order. For example, if A has a lower
            ' type than B and C, which share one type, B is added to the settings.
            If _plotInstance.PlotSettings.SelectedCurveNames.Count <= 0 Then
                Dim availableCurves As Dictionary(Of String, CurveType) = _plotInstance.PlotSettings.AvailableCurveNamesAndTypes
                If Not availableCurves Is Nothing AndAlso availableCurves.Any Then
                    Dim highestCurveType As CurveType
                    highestCurveType = availableCurves.Max(Function(p) p.Value)
                    Dim curveNameAndType As KeyValuePair(Of String, CurveType) = availableCurves.First(Function(p) p.Value = highestCurveType)
                    Dim curve As String = curveNameAndType.Key
                    _plotInstance.PlotSettings.SelectedCurveNames.Add(curve)
                End If
            End If

            If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 Then
                _curveNameSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedCurveNames)
            Else
                _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
            End If
        Catch ex As Exception
            ' Any failure while choosing or applying a default falls back to the box's first item.
            _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End Try

        'CYCLE TYPE
        _cycleTypeSelectBox.ClearColumns()
        _cycleTypeSelectBox.ClearItems()
        _cycleTypeSelectBox.AllowMultiSelect = True
        columnName = PlotConfigSettings.GetDisplayName(KEYWORD_ASSAY_STEP_PURPOSE)
        _cycleTypeSelectBox.AddColumn(columnName, False)
        For Each cycleType As String In _plotInstance.PlotSettings.AvailableCycleASPs
            aDictionary = New Dictionary(Of String, Object)
            aDictionary.Add(columnName, cycleType)
            _cycleTypeSelectBox.AddItem(aDictionary)
        Next
        ' The preselection comes from the plot's current cycle types rather than from the box; an
        ' empty list falls back to the first item.
        cycleTypes = _plotInstance.GetCycleTypesAsArraylist()
        _cycleTypeSelectBox.SortCol(1, False)
        If cycleTypes.Count > 0 Then
            _cycleTypeSelectBox.SetSelection(cycleTypes)
        Else
            _cycleTypeSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End If
        'END -CYCLE TYPE
        ' VARIABLE VALUES
        'check if need to show sv or not
        If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsVariable Then
            ' Only a ReportPointVsVariable plot gets a variable-value list.
            _variableValuesItemPreviousNext.Visible = True
            _variableValuesSelectBox.ClearColumns()
            _variableValuesSelectBox.ClearItems()
            _variableValuesSelectBox.AllowMultiSelect = True
            'check if x axis is cycle or variable
            If _plotInstance.DataReader.NumericalKeywordNames IsNot Nothing Then
                ' inserted becomes True if the X axis is named Cycle or matches the trimmed
                ' display name of some numerical keyword. With no keywords it stays False, even
                ' for Cycle. It is passed as the second AddColumn argument.
                For Each kwName As String In _plotInstance.DataReader.NumericalKeywordNames
                    If (_plotInstance.PlotSettings.XAxisVariableName.Trim = "Cycle" Or _
                    _plotInstance.RetrieveKeyWordDisplayName(kwName).Trim = _plotInstance.PlotSettings.XAxisVariableName) Then
                        inserted = True
                    End If
                Next
            End If
            columnName = PlotConfigSettings.GetDisplayName(_plotInstance.PlotSettings.XAxisVariableName)
            _variableValuesSelectBox.AddColumn(columnName, inserted)
            For Each variableValue In _plotInstance.PlotSettings.AvailableVariableValues
                aDictionary = New Dictionary(Of String, Object)
                aDictionary.Add(columnName, variableValue)
                _variableValuesSelectBox.AddItem(aDictionary)
            Next
            _variableValuesSelectBox.SortCol(1, False)
            ' Unlike the other two boxes, this one has no select-first fallback when
            ' SelectedVariableValues is empty.
            _variableValuesSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedVariableValues)

        Else
            _variableValuesItemPreviousNext.Visible = False
        End If
        'END -VARIABLE VALUES
        'END -INITIALIZE SELECT BOXES -------------------------------------
        ApplyHidePreviousNextButtonsCurveNames()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        ' This overrides the visibility set above: both selectors follow
        ' HideCycleTypeAndVariableValue, whatever the plot type.
        ApplyHideCycleTypeAndVariableValue()
    End Sub

    Private Sub ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        _cycleTypesItemPreviousNext.HidePreviousNextButtons(HidePreviousNextButtonsCycleTypeAndVariableValue)
        _variableValuesItemPreviousNext.HidePreviousNextButtons(HidePreviousNextButtonsCycleTypeAndVariableValue)
    End Sub

    Private Sub ApplyHidePreviousNextButtonsCurveNames()
        _curveNamesItemPreviousNext.HidePreviousNextButtons(HidePreviousNextButtonsCurveNames)
    End Sub
    ''' <summary>
    ''' Re-syncs the curve box with the settings, writes the box's curve selection back unless
    ''' ResultMode is set, and refreshes the captions.
    ''' </summary>
    Public Sub UpdateGridsAndChart()
        ' Variable For Populating Result Grid
        Dim theCurveNames As ArrayList = New ArrayList
        Dim theCycleTypes As ArrayList = New ArrayList
        ' if is nothing selected, select the first report point 
        Try
            ' An empty selection, or any exception while reading it, selects the box's first item.
            If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 Then
                _curveNameSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedCurveNames)
            Else
                _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
            End If
        Catch ex As Exception
            _curveNameSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
        End Try

        ' ResultMode skips the write-back for exactly one call, since it is cleared here.
        If Not _plotInstance.PlotSettings.ResultMode Then
            theCurveNames = _curveNameSelectBox.GetSelection()
            theCycleTypes = _cycleTypeSelectBox.GetSelection()

            ' Reset Cycle & Curvenames Selection And Set Again
            _plotInstance.PlotSettings.SelectedCycleTypes = CycleASP.all
            ' The settings are reset to all cycle types and no curves before the default cycle
            ' types and the box's curve list are assigned.
            _plotInstance.PlotSettings.SelectedCurveNames.Clear()

            _plotInstance.PlotSettings.SelectedCycleTypes = _plotInstance.GetDefaultSelectedCycleTypes
            ' theCurveNames is the list returned by GetSelection, taken before the clear above.
            _plotInstance.PlotSettings.SelectedCurveNames = theCurveNames
        Else
            _plotInstance.PlotSettings.ResultMode = False
        End If

        ' The captions use the plot's cycle types, so the cycle-box selection read above does not
        ' reach them.
        theCycleTypes = _plotInstance.GetCycleTypesAsArraylist()

        SetSpinSelectCaptions(_plotInstance.PlotSettings.SelectedCurveNames, theCycleTypes, _plotInstance.PlotSettings.XAxisVariableName, _
        _plotInstance.PlotSettings.SelectedVariableValues)
        ApplyHidePreviousNextButtonsCurveNames()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
    End Sub
    ''' <summary>
    ''' Refreshes the available curves for the current X and Y report points and refills the curve
    ''' box items while keeping its columns; it does not sort the box or set its selection.
    ''' </summary>
    Public Sub UpdateCurveSelectionBox()
        Dim aCurveName As String
        Dim aDictionary As Dictionary(Of String, Object)

        'UPDATE CURVE NAME
        Dim ds As DataSelection = New DataSelection
        ds.AddReportPoint(_plotInstance.PlotSettings.YAxisReportPointName)
        'y value depends on x value, thus cannot be selected without selecting x axis as well
        ds.AddReportPoint(_plotInstance.PlotSettings.XAxisReportPointName)
        _plotInstance.PlotSettings.PopulateAvaliableCurvesAndReportPointsAndVariables(_plotInstance, ds, False)
        _curveNameSelectBox.ClearItems()
        'clean up the selected names (remove the invalid one)
        Dim selectedCurveNameNotExist As New StringCollection
        ' Invalid names are collected first and removed afterwards, because removing from the
        ' ArrayList while a For Each enumerates it throws.
        For Each curveName As String In _plotInstance.PlotSettings.SelectedCurveNames
            If Not _plotInstance.PlotSettings.AvailableCurveNames.Contains(curveName) Then
                selectedCurveNameNotExist.Add(curveName)
            End If
        Next
        If selectedCurveNameNotExist.Count > 0 Then
            For Each curveName As String In selectedCurveNameNotExist
                _plotInstance.PlotSettings.SelectedCurveNames.Remove(curveName)
            Next
        End If
        For Each aCurveName In _plotInstance.PlotSettings.AvailableCurveNames
            ' Same filter rule as in InitializePreviousNextDialogs: an empty FilteredCurveTypes
            ' admits every curve.
            If _plotInstance.PlotSettings.FilteredCurveTypes.Count > 0 Then
                Dim theCurveType As CurveType = _plotInstance.DataReader.GetCurveTypeFromCurveName(aCurveName)
                If _plotInstance.PlotSettings.FilteredCurveTypes.Contains(theCurveType.ToString) Then
                    'only add the matched curve type
                    aDictionary = New Dictionary(Of String, Object)
                    aDictionary.Add("Curve Name", aCurveName)
                    _curveNameSelectBox.AddItem(aDictionary)
                End If
            Else
                'add all
                aDictionary = New Dictionary(Of String, Object)
                aDictionary.Add("Curve Name", aCurveName)
                _curveNameSelectBox.AddItem(aDictionary)
            End If
        Next
        ApplyHidePreviousNextButtonsCurveNames()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
    End Sub

    ''' <summary>
    ''' Builds each caption from its list: exactly one entry shows that entry, while zero or several
    ''' show &lt;Overlay&gt;. For example, curves {A} give "Curve Name: A", while {A, B} or {} give
    ''' "Curve Names: &lt;Overlay&gt;".
    ''' </summary>
    Private Sub SetSpinSelectCaptions(ByVal theCurveNames As ArrayList, ByVal theCycleTypes As ArrayList, ByVal variableName As String, _
    ByVal theVariableValues As ArrayList)
        Dim cycleType As String = PlotConfigSettings.GetDisplayName(KEYWORD_ASSAY_STEP_PURPOSE)
        Dim noOfCurveNames As Integer = theCurveNames.Count
        If noOfCurveNames = 1 Then
            _curveNamesItemPreviousNext.Text = "Curve Name: " & theCurveNames.Item(0)
        Else
            _curveNamesItemPreviousNext.Text = "Curve Names: <Overlay>"
        End If

        Dim noOfCycleTypes As Integer = theCycleTypes.Count
        If noOfCycleTypes = 1 Then
            _cycleTypesItemPreviousNext.Text = cycleType & ": " & theCycleTypes.Item(0)
        Else
            _cycleTypesItemPreviousNext.Text = cycleType & ": <Overlay>"
        End If

        ' The variable caption is always written, even when its selector is hidden.
        Dim columnName As String = PlotConfigSettings.GetDisplayName(variableName)
        Dim noOfVariableValues As Integer = theVariableValues.Count
        If noOfVariableValues = 1 Then
            _variableValuesItemPreviousNext.Text = columnName & ": " & theVariableValues.Item(0)
        Else
            _variableValuesItemPreviousNext.Text = columnName & ": <Overlay>"
        End If
        ApplyHidePreviousNextButtonsCurveNames()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
    End Sub

    ''' <summary>
    ''' Shared handler for the three selectors' Click events; only DropDownClick acts, and any other
    ''' click type just reapplies the hide flags.
    ''' </summary>
    Public Sub HandleItemPreviousNext_Click(ByVal caller As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType) Handles _cycleTypesItemPreviousNext.Click, _variableValuesItemPreviousNext.Click, _curveNamesItemPreviousNext.Click
        Try
            Select Case clickType
                Case ItemPreviousNextClickType.DropDownClick
                    If caller Is _curveNamesItemPreviousNext Then
                        ' The settings' curve list is passed in and compared against the baseline
                        ' once DoModeless returns.
                        _curveNameSelectBox.DoModeless(caller.AlignmentControl, _plotInstance.PlotSettings.SelectedCurveNames, caller.MinWidth)

                        ' Only a change against the baseline refreshes the captions and raises the
                        ' event; the new baseline is whatever PlotWindow.CopyArraylist returns.
                        If Not (PlotWindow.CompareArrayList(_plotInstance.PlotSettings.SelectedCurveNames, _selectedCurves)) Then
                            _selectedCurves = PlotWindow.CopyArraylist(_plotInstance.PlotSettings.SelectedCurveNames)
                            UpdateGridsAndChart()
                            RaiseEvent ControlUpdateTriggered(Me, Nothing)
                        End If
                    ElseIf caller Is _cycleTypesItemPreviousNext Then
                        Dim theCycleTypes As ArrayList
                        ' theCycleTypes starts as Nothing and is compared with the baseline after
                        ' DoModeless returns. This handler keeps the result only in
                        ' _selectedCycles and does not write it into the settings.
                        theCycleTypes = Nothing
                        _cycleTypeSelectBox.DoModeless(caller.AlignmentControl, theCycleTypes, caller.MinWidth)
                        If Not (PlotWindow.CompareArrayList(theCycleTypes, _selectedCycles)) Then
                            _selectedCycles = PlotWindow.CopyArraylist(theCycleTypes)
                            UpdateGridsAndChart()
                            RaiseEvent ControlUpdateTriggered(Me, Nothing)
                        End If
                    ElseIf caller Is _variableValuesItemPreviousNext Then
                        _variableValuesSelectBox.DoModeless(caller.AlignmentControl, _plotInstance.PlotSettings.SelectedVariableValues, caller.MinWidth)
                        If Not (PlotWindow.CompareArrayList(_plotInstance.PlotSettings.SelectedVariableValues, _selectedVariablesValues)) Then
                            _selectedVariablesValues = PlotWindow.CopyArraylist(_plotInstance.PlotSettings.SelectedVariableValues)
                            UpdateGridsAndChart()
                            RaiseEvent ControlUpdateTriggered(Me, Nothing)
                        End If
                    End If
            End Select
            ApplyHidePreviousNextButtonsCurveNames()
            ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
            ApplyHidePreviousNextButtonsCycleTypeAndVariableValue()
        Catch ex As Exception
            ' Any exception in the handler is shown in a dialog owned by the parent form instead
            ' of propagating.
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub


End Class
