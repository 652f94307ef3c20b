' A user control that shows sample series curves in a chart and lets the user cut x ranges out of
' them, undo those cuts, and drag the fit range limits, either for all included series together or
' for one chosen series. Init must run first to bind the CalibrationFreeConc instance whose curve
' set every handler reads and changes. LoadSettings then restores the mode and the selected series
' and draws the chart, and SaveSettings writes the mode, the selected key and the cut list back to
' the same settings object. Cuts, undo, and changes of mode or series redraw through UpdateChart,
' while undo and chart range updates raise CurvesUpdated for the host.
Imports Solrato.X100.Common
Imports SolratoX100Common
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.CurveFitting
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Common.EvaluationRawDataAndModels
Imports Solrato.X100.Common.EvaluationRawDataAndModels.CalibrationFreeConcentration

Public Class EvaluationRangeControl
    Inherits System.Windows.Forms.UserControl

    ' Private attributes
    Private _calibrationFreeConcInstance As CalibrationFreeConc
    ''' <summary>
    ''' Decides whether UpdateChart draws all series or one, and is what SaveSettings stores; a
    ''' NotSet value from the settings is turned into AllSamples by LoadSettings.
    ''' </summary>
    Private _selectionMode As EnumsAndHelp.CutSelectionType
    ''' <summary>
    ''' Index into CurveSet of the series shown in single-series mode; UpdateChart treats -1 as
    ''' having no included series to show.
    ''' </summary>
    Private _selectedSampleSeriesIndex As Integer
    ''' <summary>
    ''' Key of the chosen series, written back to the settings only in individual mode; Init resets
    ''' it to empty.
    ''' </summary>
    Private _selectedSampleSeriesKey As String
    Private _wizardSettings As WizardSettingsItem
    Private Const _NODE_SAMPLE As String = "Sample"
    Private Const _NODE_TEMPERATURE As String = "Temperature"
    Private Const _SECTION_SUBSET As String = "Subset"
    Private Const _NODE_CURVE_NAME As String = "CurveName"
    Private Const _NODE_CYCLES As String = "Cycles"

    ''' <summary>
    ''' Raised after an undo and whenever the chart reports updated ranges, so listeners can react
    ''' to the changed curve set.
    ''' </summary>
    Friend Event CurvesUpdated()

    Public Sub New()
        InitializeComponent()
        ' Init later replaces these texts with other resource strings.
        Me._allSamplesRadioButton.Text = My.Resources.EVAL_RANGE_TEXT_SAME_RANGE
        Me._singleSampleSeriesRadioButton.Text = My.Resources.EVAL_RANGE_TEXT_INDIVIDUAL_RANGE
    End Sub


    ''' <summary>
    ''' Must be called before LoadSettings or any handler, since they all use
    ''' _calibrationFreeConcInstance; it starts on the first included series and always returns
    ''' True.
    ''' </summary>
    Friend Function Init(ByVal calibrationFreeConcInstance As CalibrationFreeConc) As Boolean

        _calibrationFreeConcInstance = calibrationFreeConcInstance
        _selectedSampleSeriesKey = ""

        ' Initialize
        ' Sample series
        _viewSampleSeriesGroupBox.Text = My.Resources.WIZARD_VIEW_SETTINGS
        _allSamplesRadioButton.Text = My.Resources.WIZARD_ALL_SAMPLE_SERIES
        _singleSampleSeriesRadioButton.Text = My.Resources.WIZARD_SINGLE_SAMPLE_SERIES

        ' Chart
        _chart.Init(My.Resources.CHART_X_AXIS_HEADER, My.Resources.CHART_X_AXIS_UNIT, _
            My.Resources.CHART_Y_AXIS_HEADER, My.Resources.CHART_Y_AXIS_UNIT, True, False)

        Me._selectedSampleSeriesIndex = _calibrationFreeConcInstance.CurveSet.FirstIncludedSeriesIndex

        Return True

    End Function


    ''' <summary>
    ''' Turns the chart's current x selection into a cut string "prefix:from:to" with two decimals
    ''' in the invariant culture, so the numbers do not depend on the user's locale. Selecting 12.3
    ''' to 20 on a series with key K gives "K:12.30:20.00"; in all-samples mode the prefix is
    ''' AllIncludedSeriesNames instead. Nothing happens when Selection returns False.
    ''' </summary>
    Private Sub RemoveSelection()

        Dim fromX As Double
        Dim toX As Double
        Dim cutRange As String

        If _chart.Selection(fromX, toX) Then
            If _singleSampleSeriesRadioButton.Checked Then
                Dim sampleseries As SampleSeriesItem
                sampleseries = _calibrationFreeConcInstance.CurveSet.GetSeries(Me._selectedSampleSeriesIndex)
                cutRange = sampleseries.SampleSeriesInfo.XMLKey & ":" & _
                    fromX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo) & ":" & _
                    toX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo)
            Else
                cutRange = _calibrationFreeConcInstance.CurveSet.AllIncludedSeriesNames() & ":" & _
                    fromX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo) & ":" & _
                    toX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo)
            End If

            ' The undo button is enabled after this because UndoRemove works from CutStack.
            _calibrationFreeConcInstance.CurveSet.CutAndPush(cutRange)

            _undoBtn.Enabled = True
            _chart.DeleteSelection()
            UpdateChart()
        End If

    End Sub

    ''' <summary>
    ''' Returns early when CutStack is empty. Checking the all-samples button can uncheck the
    ''' single-series button, and its CheckedChanged handler then sets AllSamples mode and redraws
    ''' before the calls below run.
    ''' </summary>
    Private Sub UndoRemove()
        If _calibrationFreeConcInstance.CurveSet.CutStack.Count = 0 Then Return
        _calibrationFreeConcInstance.CurveSet.UndoCut()
        _allSamplesRadioButton.Checked = True
        UpdateUndoButton()
        UpdateChart()
    End Sub

    ''' <summary>
    ''' Keeps the settings object for SaveSettings, so SaveSettings must not run before this.
    ''' Setting a radio button here can fire the CheckedChanged handler before the series box is
    ''' initialized below with the stored key; index and key are then taken from the box.
    ''' </summary>
    Public Sub LoadSettings(ByVal wizardSettings As WizardSettingsItem)
        Dim individual As Boolean

        Me._wizardSettings = wizardSettings
        individual = False

        Me._selectionMode = wizardSettings.CutSelection
        If Me._selectionMode = EnumsAndHelp.CutSelectionType.NotSet Then
            Me._allSamplesRadioButton.Checked = True
            Me._seriesSelectBox.SelectionEnabled = False
            Me._selectionMode = EnumsAndHelp.CutSelectionType.AllSamples
        ElseIf Me._selectionMode = EnumsAndHelp.CutSelectionType.AllSamples Then
            Me._allSamplesRadioButton.Checked = True
            Me._seriesSelectBox.SelectionEnabled = False
        Else
            Me._singleSampleSeriesRadioButton.Checked = True
            Me._seriesSelectBox.SelectionEnabled = True
            individual = True
        End If

        Me._seriesSelectBox.Initialize(Me._calibrationFreeConcInstance, wizardSettings.SelectedSampleSeriesKeyRange, individual)
        Me._selectedSampleSeriesIndex = Me._seriesSelectBox.SelectedSampleSeriesIndex
        Me._selectedSampleSeriesKey = Me._seriesSelectBox.SelectedSampleSeriesKey
        ClearChart()
        UpdateChart()
        UpdateUndoButton()
    End Sub

    ''' <summary>
    ''' Enabled only when a cut exists and the remove button is enabled; UpdateChart sets that
    ''' button, so callers run UpdateChart first.
    ''' </summary>
    Private Sub UpdateUndoButton()
        If (_calibrationFreeConcInstance.CurveSet.CutStack.Count > 0 And _
            Me._removeSelectionBtn.Enabled = True) Then
            Me._undoBtn.Enabled = True
        Else
            Me._undoBtn.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The key is stored only in individual mode, so an all-samples session leaves any earlier
    ''' stored key unchanged; cuts and mode are always written.
    ''' </summary>
    Public Sub SaveSettings()


        If _selectionMode = EnumsAndHelp.CutSelectionType.IndividualSamples Then
            ' Store selected sample series
            Me._wizardSettings.SelectedSampleSeriesKeyRange = Me._selectedSampleSeriesKey
        End If

        ' Resulting cuts in sample series
        Me._wizardSettings.SetCuts(Me._calibrationFreeConcInstance.CurveSet.GetCutsAsArray)

        ' Store selection mode
        Me._wizardSettings.CutSelection = Me._selectionMode

    End Sub

    ''' <summary>
    ''' Empties the chart and its title inside one BeginUpdate/EndUpdate pair.
    ''' </summary>
    Private Sub ClearChart()
        _chart.BeginUpdate()
        _chart.Clear()
        _chart.Title = ""
        _chart.EndUpdate()
    End Sub

    ''' <summary>
    ''' Redraws for the current mode and enables the remove button only when something is shown. In
    ''' all-samples mode fit range lines are drawn only if every included series has start and stop
    ''' within 0.2 of the first included series. For example, starts 10.0, 10.15 and 10.3 give 0.15
    ''' (kept) then 0.3 (too far), so the loop exits and no lines are drawn.
    ''' </summary>
    Private Sub UpdateChart()

        Dim fitStartAdjusted As Double = Double.NaN
        Dim fitStopAdjusted As Double = Double.NaN
        Dim equalRange As Boolean = True
        Dim hasIncluded As Boolean = False
        Dim series As SampleSeriesItem
        Dim fitstart As Integer
        Dim fitstop As Integer
        Dim fitstartDouble As Double
        Dim fitstopDouble As Double
        Dim showStdDevResidual As Boolean
        Dim percent As Boolean

        showStdDevResidual = False
        percent = True

        _chart.BeginUpdate()
        _chart.Clear()

        ' Add sample series to chart
        If _selectionMode = EnumsAndHelp.CutSelectionType.AllSamples Then
            _calibrationFreeConcInstance.DisplayAllInChart(_chart, percent, showStdDevResidual)

            For Each series In _calibrationFreeConcInstance.CurveSet.SeriesList
                If series.Included Then
                    hasIncluded = True
                    ' Traverse all samples to check if they have identical
                    ' fit interval start and stop
                    If Double.IsNaN(fitStartAdjusted) Then
                        fitStartAdjusted = series.FitStartAdjusted
                    Else
                        ' Each series is compared with the first included one, not with its
                        ' neighbour, so small steps cannot add up past the tolerance.
                        If System.Math.Abs(fitStartAdjusted - series.FitStartAdjusted) > 0.2 Then equalRange = False : Exit For
                    End If
                    If Double.IsNaN(fitStopAdjusted) Then
                        fitStopAdjusted = series.FitStopAdjusted
                    Else
                        If System.Math.Abs(fitStopAdjusted - series.FitStopAdjusted) > 0.2 Then equalRange = False : Exit For
                    End If
                End If
            Next

            If hasIncluded Then
                If equalRange Then
                    fitstartDouble = fitStartAdjusted
                    fitstopDouble = fitStopAdjusted
                    ' CInt rounds half to even, so 10.5 becomes 10 and 11.5 becomes 12 for the
                    ' drawn lines.
                    fitstart = CInt(fitstartDouble)
                    fitstop = CInt(fitstopDouble)
                    _chart.AddFitRangeLines(fitstart, fitstop, True)
                End If
                Me._removeSelectionBtn.Enabled = True
            Else
                Me._removeSelectionBtn.Enabled = False
            End If
        Else
            ' Single-series mode draws only the selected series and its own fit range lines.
            If _selectedSampleSeriesIndex > -1 Then 'will be -1 if no included sample series
                _calibrationFreeConcInstance.DisplayInChart(_chart, _selectedSampleSeriesIndex, percent, showStdDevResidual)

                fitStartAdjusted = _calibrationFreeConcInstance.CurveSet.GetSeries(Me._selectedSampleSeriesIndex).FitStartAdjusted
                fitStopAdjusted = _calibrationFreeConcInstance.CurveSet.GetSeries(Me._selectedSampleSeriesIndex).FitStopAdjusted
                fitstart = CInt(fitStartAdjusted)
                fitstop = CInt(fitStopAdjusted)
                _chart.AddFitRangeLines(fitstart, fitstop, True)
                Me._removeSelectionBtn.Enabled = True
            Else
                Me._removeSelectionBtn.Enabled = False
            End If

        End If

        _chart.EndUpdate()

    End Sub

    ''' <summary>
    ''' The index arrives as a string; CInt throws on non-numeric text, which the catch shows in a
    ''' dialog.
    ''' </summary>
    Private Sub _seriesSelectBox_SelectionChanged(ByVal selectedSampleSeriesKey As String, _
        ByVal selectedSampleSeriesIndex As String) Handles _seriesSelectBox.SelectionChanged

        Try
            _selectedSampleSeriesKey = selectedSampleSeriesKey
            _selectedSampleSeriesIndex = CInt(selectedSampleSeriesIndex)
            ClearChart()
            UpdateChart()

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Switching to single mode re-initializes the series box with the last key so the earlier
    ''' choice comes back; switching away only disables the box and keeps index and key.
    ''' </summary>
    Private Sub _individualEvalRangeRadioButton_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _singleSampleSeriesRadioButton.CheckedChanged
        Try
            If _singleSampleSeriesRadioButton.Checked Then
                _selectionMode = EnumsAndHelp.CutSelectionType.IndividualSamples
                _seriesSelectBox.SelectionEnabled = True
                _seriesSelectBox.Initialize(_calibrationFreeConcInstance, _selectedSampleSeriesKey, True)

                _selectedSampleSeriesIndex = _seriesSelectBox.SelectedSampleSeriesIndex
                _selectedSampleSeriesKey = _seriesSelectBox.SelectedSampleSeriesKey
            Else
                _selectionMode = EnumsAndHelp.CutSelectionType.AllSamples
                _seriesSelectBox.SelectionEnabled = False
            End If
            ClearChart()
            UpdateChart()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(CType(Me.Parent, Form), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Errors are shown in a dialog instead of leaving the event handler.
    ''' </summary>
    Private Sub _removeSelectionBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _removeSelectionBtn.Click
        Try
            RemoveSelection()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' CurvesUpdated is raised even when UndoRemove returned early because there was nothing to
    ''' undo.
    ''' </summary>
    Private Sub _undoBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _undoBtn.Click
        Try
            UndoRemove()
            RaiseEvent CurvesUpdated()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' In all-samples mode this sets the start on every series in SeriesList, including ones not
    ''' included; in single mode only the selected series changes. It neither redraws nor raises an
    ''' event.
    ''' </summary>
    Private Sub _chart_ChangedLeftFitRange(ByVal fitStart As Double) Handles _chart.ChangedLeftFitRange
        Try
            If (_allSamplesRadioButton.Checked) Then
                ' Change all samples
                Dim seriesItem As SampleSeriesItem
                For Each seriesItem In _calibrationFreeConcInstance.CurveSet.SeriesList
                    seriesItem.FitStartAdjusted = fitStart
                Next seriesItem
            Else
                _calibrationFreeConcInstance.CurveSet.GetSeries(_selectedSampleSeriesIndex).FitStartAdjusted = fitStart
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the left-range handler for the fit stop value.
    ''' </summary>
    Private Sub _chart_ChangedRightFitRange(ByVal fitEnd As Double) Handles _chart.ChangedRightFitRange
        Try
            If (_allSamplesRadioButton.Checked) Then
                ' Change all samples
                Dim seriesItem As SampleSeriesItem
                For Each seriesItem In _calibrationFreeConcInstance.CurveSet.SeriesList
                    seriesItem.FitStopAdjusted = fitEnd
                Next seriesItem
            Else
                _calibrationFreeConcInstance.CurveSet.GetSeries(_selectedSampleSeriesIndex).FitStopAdjusted = fitEnd
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes chart range updates on to CurvesUpdated listeners.
    ''' </summary>
    Private Sub _chart_RangesUpdated() Handles _chart.RangesUpdated
        Try
            RaiseEvent CurvesUpdated()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub


End Class
