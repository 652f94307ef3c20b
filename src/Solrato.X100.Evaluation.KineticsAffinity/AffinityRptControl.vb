' Wizard step that shows the curve set's sensorgrams beside a chart of report-point response
' versus molar concentration. The report point is defined by a position and a window in seconds,
' taken relative to injection start or stop. LoadWizStepData must supply the curve set before
' LoadWizStepSettings runs, because loading settings recomputes the report points on that curve
' set and redraws both charts. The settings button edits the same three values through a dialog
' and repeats the recompute and redraw on OK. OnNext blocks advancing while any subset has no
' valid report points.
Imports System.ComponentModel
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules


''' <summary>
''' Wizard Step for Affinity - Report point, Report Point vs Concentration
''' </summary>
Partial Friend Class AffinityRptControl
    Implements Evaluation.KineticsAffinity.IWizStep

    Private _curveSet As CurveSetItem
    Private _window As Integer
    Private _position As Integer
    Private _relative As EnumsAndHelp.RelativeToInjection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' In published mode the settings button is disabled, so the stored report-point definition
    ''' cannot be changed.
    ''' </summary>
    Friend Sub Init(ByVal publishedMode As Boolean)

        _chart.Init("Time", "s", "Response", "RU", False)
        _chart.ZoomLockVisible = False

        _rptChart.Init("Concentration", "M", "Response", "RU", False)
        _rptChart.ZoomLockVisible = False
        _settingsButton.Enabled = Not publishedMode
    End Sub
    ''' <summary>
    ''' Each chart is cleared before redrawing so that earlier curves and points do not accumulate.
    ''' </summary>
    Private Sub UpdateWizStep()
        UpdateSettingsLabel()

        _chart.BeginUpdate()
        _chart.Clear()
        _curveSet.DisplayInChart(_chart, True)
        _chart.EndUpdate()

        _rptChart.BeginUpdate()
        _rptChart.Clear()
        _curveSet.DisplayRptResponseVsMolarConcentration(_rptChart)
        _rptChart.EndUpdate()
    End Sub

    ''' <summary>
    ''' With position 5, window 2 and BeforeInjectionStop, the label reads "Calculate response at
    ''' position 5 seconds before injection stop with window 2 seconds."
    ''' </summary>
    Private Sub UpdateSettingsLabel()
        Dim n As String = "Calculate response at position " & _position.ToString & " seconds "
        Select Case _relative
            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStart
                n = n & "after injection start"
            Case EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
                n = n & "before injection stop"
            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStop
                n = n & "after injection stop"
        End Select
        n = n & " with window " & _window & " seconds."
        _settingsLabel.Text = n
    End Sub

    ''' <summary>
    ''' Subsets are checked in order with a 1-based counter, and the first one without valid report
    ''' points stops the step. A failing third subset gives "No valid report points exist in subset
    ''' 3.", while a single-subset set omits the number. An empty curve set passes.
    ''' </summary>
    Friend Function OnNext() As Boolean

        Dim i As Integer = 1
        For Each s As SampleSubSetItem In _curveSet
            If s.NumberOfValidReportPoints = 0 Then
                Dim str As String
                If _curveSet.NoSubsets = 1 Then
                    str = "No valid report points exist<VAR>".Replace("<VAR>", ".")
                Else
                    str = "No valid report points exist<VAR>".Replace("<VAR>", " in subset " & i.ToString & ".")
                End If
                Evaluation.[Shared].Util.EvalMessageBox(str, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            i += 1
        Next

        Return True
    End Function

    Private Function OnNext1() As Boolean Implements Evaluation.KineticsAffinity.IWizStep.OnNext
        Return OnNext()
    End Function

    Friend Function OnBack() As Boolean
        Return True
    End Function

    Private Function OnBack1() As Boolean Implements Evaluation.KineticsAffinity.IWizStep.OnBack
        Return OnBack()
    End Function


    Public Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements Evaluation.KineticsAffinity.IWizStep.LoadWizStepSettings
        ' Without stored settings, the AFFINITY_RPT constants are used, measured before injection
        ' stop.
        If Not wizardSettings.DoRptSettingsExist() Then
            _window = AFFINITY_RPT_WINDOW
            _position = AFFINITY_RPT_POSITION
            _relative = EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
        Else
            wizardSettings.GetAffinityRpt(_window, _position, _relative)
        End If
        ' Report points must be recomputed before UpdateWizStep, because the report-point chart
        ' plots them.
        _curveSet.UpdateReportPoint(_window, _position, _relative)

        UpdateWizStep()

    End Sub

    Public Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements Evaluation.KineticsAffinity.IWizStep.SaveWizStepSettings
        'update
        wizardSettings.SetAffinityRpt(_window, _position, _relative)
    End Sub

    Public Sub GetWizStepResults(ByRef curveSet As CurveSetItem)
        curveSet = _curveSet
    End Sub

    ''' <summary>
    ''' Only the reference is stored here, and drawing waits for LoadWizStepSettings.
    ''' </summary>
    Public Sub LoadWizStepData(ByRef curveSet As CurveSetItem)
        _curveSet = curveSet
        'do not fix up scan lines here...
    End Sub


    Private Sub _settingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _settingsButton.Click
        Try
            Using dlg As New AffinityRptSettingsDialog
                Dim res As DialogResult = dlg.DoModal(ParentForm, _position, _relative, _window)
                ' Report points are recomputed and redrawn only when the dialog returns OK.
                If res = DialogResult.OK Then
                    _curveSet.UpdateReportPoint(_window, _position, _relative)
                    UpdateWizStep()
                End If
            End Using
        Catch ex As System.Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        Finally
            ' The step's help topic is shown again after the dialog closes, whether or not an
            ' error occurred.
            KineticsAffinity.ShowHelpTopic(FindForm, EnumsAndHelp.HelpTopic.WizStepAffinityRpt, False)
        End Try
    End Sub
End Class
