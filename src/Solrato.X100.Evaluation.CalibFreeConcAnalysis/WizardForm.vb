' Runs a two-step modal wizard that takes the user from choosing curves to a concentration fit for
' one CalibrationFreeConc instance. Init must run before the form is shown: it stores the
' instance, sizes the dialog from the parent, fetches the wizard settings and prepares the
' curve-selection control. Showing the form opens the selection step. Next and Back first ask the
' current step control to allow the move, then save its settings into _wizardSettings and rebuild
' the panel for the new step, so both steps share that one settings object. Finish on the fit step
' sets DialogResult to OK, after which the caller reads GetWizardSettings and GetFitResult.
Imports System.ComponentModel
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms
Imports Solrato.X100.Evaluation.Shared.Util

Friend Class WizardForm
    Inherits CloseableBaseForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Direction matters only on the selection step, where settings are loaded into the control
    ''' only when moving forward.
    ''' </summary>
    Private Enum WizardDirection
        WizBack
        WizNext
    End Enum
    Private Enum WizardStep
        SelectCurves
        ConcentrationFit
    End Enum

#Region " Events "

    ''' <summary>
    ''' The form raises these events and also handles them itself through Handles Me, so raising one
    ''' simply runs the matching handler below.
    ''' </summary>
    Friend Event DisableWizardForm()
    Friend Event EnableWizardForm()
    Friend Event EnableFinishButton()
    Friend Event DisableFinishButton()
    Friend Event OnBackButton()


    ''' <summary>
    ''' Declared WithEvents so that CurvesUpdated from the ranges dialog can refresh the selection
    ''' chart while that dialog is open.
    ''' </summary>
    Private WithEvents _evaluationRangesForm As EvaluationRangeForm
    Private WithEvents _selectCurves As SelectCurvesControl
    Private WithEvents _evaluationRange As EvaluationRangeControl
    Private WithEvents _concentrationFit As ConcentrationFitControl

#End Region

    Private _currentWizStep As WizardStep
    ''' <summary>
    ''' Shared by both step controls and by the ranges and blank dialogs; GetWizardSettings returns
    ''' this same reference.
    ''' </summary>
    Private _wizardSettings As WizardSettingsItem
    Private _noEdit As Boolean
    ''' <summary>
    ''' _edit chooses the "[Edit]" or "[Create]" title suffix and the cancel prompt, while _noEdit
    ''' is only passed on to the step controls.
    ''' </summary>
    Private _edit As Boolean

    Private _calibrationFreeConcInstance As CalibrationFreeConc

#Region " Constants "

    Private Const _SECTION_WIZARDSETTINGS As String = "WizardSettings"

    Private Const _SELECT_EVALUATION As String = "Select evaluation"

    Private Const _TITLE_CREATE As String = "  [Create]"
    Private Const _TITLE_EDIT As String = "  [Edit]"

#End Region

#Region " Init "

    ''' <summary>
    ''' Returns False only when the selection control fails to initialise, and the form should then
    ''' not be shown. The size test needs both dimensions above its limits: a 1200x900 parent gives
    ''' 1024x768, but a 1100x900 parent fails the width test and gives 800x600.
    ''' </summary>
    Friend Function Init(ByVal calibrationFreeConcInstance As CalibrationFreeConc, ByVal noEdit As Boolean, ByVal datareader As DataReader, ByVal parentSize As Drawing.Size, ByVal edit As Boolean, ByVal requestedReferenceSubtracted As Boolean, ByVal loadedReferenceSubtracted As Boolean) As Boolean
        _calibrationFreeConcInstance = calibrationFreeConcInstance
        _noEdit = noEdit
        _edit = edit

        MyBase.Icon = calibrationFreeConcInstance.Icon
        MyBase.StartPosition = FormStartPosition.CenterParent

        'Determine the parent size, and set the wizard's size
        If parentSize.Width > 1100 And parentSize.Height > 800 Then
            Me.Size = New Size(1024, 768)
        Else
            Me.Size = New Size(800, 600)
        End If

        _wizardSettings = calibrationFreeConcInstance.GetClonedWizardSettings

        'One instance of each wizstep control
        _selectCurves = New SelectCurvesControl
        _selectCurves.Dock = DockStyle.Fill

        If Not _selectCurves.Init(calibrationFreeConcInstance, _noEdit, requestedReferenceSubtracted, loadedReferenceSubtracted, edit) Then Return False

        Return True
    End Function

#End Region

    Friend Sub GetWizardSettings(ByRef wizardSettings As WizardSettingsItem)
        wizardSettings = _wizardSettings
    End Sub

    ''' <summary>
    ''' Valid only once the fit step has been entered, because _concentrationFit is created there
    ''' and is Nothing before that.
    ''' </summary>
    Friend Sub GetFitResult(ByRef fits As ArrayList)
        _concentrationFit.GetFitResult(fits)
    End Sub

    ' Windows keeps a dialog centred on a narrower owner on the screen; Mono puts its left part (the Include column) off the screen.
    Private Sub WizardForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The top-left corner is clamped to the screen's working area, so a Left of -100 on a
        ' screen whose area starts at 0 becomes 0, while Top is kept if it is already inside.
        Location = New Point(System.Math.Max(Left, Screen.FromControl(Me).WorkingArea.Left), System.Math.Max(Top, Screen.FromControl(Me).WorkingArea.Top))
    End Sub

    'Wiz control is shown in the beginning
    Private Sub WizardForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires when the form hides, which must not restart the wizard.
        If Not Visible Then Exit Sub

        Try
            _currentWizStep = WizardStep.SelectCurves
            ' WizNext is passed so that the saved settings are loaded into the selection control
            ' on first display.
            ChangeWizStep(WizardDirection.WizNext)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

#Region " Wizard Flow Handling "

    Private Sub ChangeWizStep(ByVal direction As WizardDirection)
        ' Clearing first leaves exactly one control in the panel, which CurrentWizStepControl
        ' relies on to find the active step.
        _wizPanel.Controls.Clear()

        Select Case _currentWizStep
            Case WizardStep.SelectCurves
                SelectCurvesWizStep(direction)

            Case WizardStep.ConcentrationFit
                ConcentrationFitWizStep()

        End Select
    End Sub

    Private Sub SelectCurvesWizStep(ByVal direction As WizardDirection)
        Text = My.Resources.WINDOW_TITLE & " - " & My.Resources.WIZARD_STEP1_TITLE & CStr(IIf(_edit, _TITLE_EDIT, _TITLE_CREATE))

        _backButton.Enabled = False
        _nextButtonPanel.Visible = True
        _finishButtonPanel.Visible = False
        _includedBlanksButton.Visible = True
        _advancedButton.Visible = True

        _nextButtonPanel.Visible = True
        _backButton.Enabled = False

        _wizPanel.Controls.Add(_selectCurves)
        ' After Back the settings were just saved from the fit step, and the selection control
        ' keeps its own state, so it is not reloaded.
        If direction = WizardDirection.WizNext Then
            _selectCurves.LoadWizStepSettings(_wizardSettings)
        End If
    End Sub

    Private Sub ConcentrationFitWizStep()
        Try
            Text = My.Resources.WINDOW_TITLE & " - " & My.Resources.WIZARD_STEP3_TITLE & CStr(IIf(_edit, _TITLE_EDIT, _TITLE_CREATE))

            ' The fit control is kept after the first visit, so moving back and forward reuses it
            ' and only reloads settings.
            If _concentrationFit Is Nothing Then
                _concentrationFit = New ConcentrationFitControl
                _concentrationFit.Dock = DockStyle.Fill
                _concentrationFit.Init(_calibrationFreeConcInstance, _noEdit)
            End If

            _concentrationFit.LoadWizStepSettings(_wizardSettings)

            _backButton.Enabled = True
            _nextButtonPanel.Visible = False
            _finishButtonPanel.Visible = True
            _finishButtonPanel.Enabled = True
            _cancelButtonPanel.Visible = True
            _includedBlanksButton.Visible = False
            _advancedButton.Visible = False

            _wizPanel.Controls.Add(_concentrationFit)

            ' Button panel and close box stay disabled while the fit runs; DoEvents lets the new
            ' step paint before Fit occupies the UI thread.
            RaiseEvent DisableWizardForm()

            Application.DoEvents()

            Dim fitCalculated As Boolean
            ' Fit reports through fitCalculated whether a fit was produced, and Finish is enabled
            ' only in that case.
            _concentrationFit.Fit(False, fitCalculated)

            _finishButton.Enabled = fitCalculated

            _concentrationFit.SetSelectedSeries()

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.FindForm, ex)
            ' After a failed fit step the whole Finish panel is disabled, so the wizard cannot be
            ' finished from this state.
            _finishButtonPanel.Enabled = False
        Finally
            ' Runs on success and on error, so the buttons and close box are always restored.
            RaiseEvent EnableWizardForm()
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' The loop returns the first panel control cast to IWizStep, or Nothing when the panel is
    ''' empty; a control that does not implement IWizStep would make the cast throw.
    ''' </summary>
    Private Function CurrentWizStepControl() As IWizStep
        For Each ctrl As IWizStep In _wizPanel.Controls
            Return ctrl
        Next
        Return Nothing
    End Function

    Private Sub SaveWizStepSettings()
        CurrentWizStepControl.SaveWizStepSettings(_wizardSettings)
    End Sub

    ''' <summary>
    ''' Handles both Next and Finish. The order is veto check, save, advance, then rebuild. On the
    ''' fit step, setting OK ends the modal dialog, and OnClosing then lets it close without asking.
    ''' </summary>
    Private Sub _nextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _nextButton.Click, _finishButton.Click
        Try
            If Not (CurrentWizStepControl.OnNext()) Then Return

            SaveWizStepSettings()
            Select Case _currentWizStep
                Case WizardStep.SelectCurves
                    _currentWizStep = WizardStep.ConcentrationFit
                    CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Fit, False)
                Case WizardStep.ConcentrationFit
                    DialogResult = DialogResult.OK
                    Exit Sub
            End Select

            ChangeWizStep(WizardDirection.WizNext)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _advancedButtonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _advancedButton.Click
        Try
            ' A new ranges dialog is made on each click and edits _wizardSettings directly.
            ' Afterwards the grid is rebuilt, the show-original box is cleared and the selection
            ' help topic is restored.
            _evaluationRangesForm = New EvaluationRangeForm(Me, _calibrationFreeConcInstance)
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Advanced, False)
            _evaluationRangesForm.Domodal(_wizardSettings)
            _selectCurves.UpdateGrid()
            _selectCurves._showOriginalCheckBox.Checked = False
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.SelectCurves, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _backButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _backButton.Click

        Try
            ' The step may refuse to go back; otherwise its settings are saved before OnBackButton
            ' is raised and the step changes.
            If Not CurrentWizStepControl.OnBack() Then Exit Sub

            SaveWizStepSettings()
            RaiseEvent OnBackButton()
            Select Case _currentWizStep
                Case WizardStep.ConcentrationFit
                    CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.SelectCurves, False)
                    _currentWizStep = WizardStep.SelectCurves
                Case WizardStep.SelectCurves
            End Select

            ' Passing WizBack keeps the selection control from reloading settings over its current
            ' state.
            ChangeWizStep(WizardDirection.WizBack)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Despite the prefix, this handles the form's own DisableWizardForm event raised around the
    ''' fit.
    ''' </summary>
    Private Sub _concentrationFit_DisableWizardForm() Handles Me.DisableWizardForm
        Try
            _buttonPanel.Enabled = False
            Me.ControlBox = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try

    End Sub

    Private Sub _concentrationFit_EnableWizardForm() Handles Me.EnableWizardForm
        Try
            _buttonPanel.Enabled = True
            Me.ControlBox = True

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _concentrationFit_EnableFinishButton() Handles Me.EnableFinishButton
        Try
            _finishButton.Enabled = True

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try

    End Sub

    Private Sub _concentrationFit_DisableFinishButton() Handles Me.DisableFinishButton
        Try
            _finishButton.Enabled = False

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            ' Setting DialogResult starts closing, and OnClosing then asks the user to confirm the
            ' cancel.
            DialogResult = DialogResult.Cancel

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any close without OK, whether from Cancel or the close box, needs a Yes answer; No sets
    ''' e.Cancel so the form stays open.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            If DialogResult = DialogResult.OK Then
                e.Cancel = False
            Else
                Dim messageText As String
                If _edit Then
                    messageText = "Do you really want to cancel? Any changes you have made will be lost."
                Else
                    messageText = "Do you really want to cancel? The evaluation item will not be created."
                End If

                If EvalMessageBox(messageText, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    DialogResult = DialogResult.Cancel
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If

            ' Called after e.Cancel is decided, so base-class handlers see the final choice.
            MyBase.OnClosing(e)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.ParentForm, ex)
        End Try

    End Sub

#End Region

    Private Sub _includedBlanksButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _includedBlanksButton.Click
        Dim blankSettings As New BlankSettings
        Try
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.IncludedBlanks, False)
            ' Only an OK result changes anything: the selection control is told first, then the
            ' excluded blank cycles are copied into the shared settings.
            If blankSettings.DoModal(MyBase.FindForm, _calibrationFreeConcInstance) = System.Windows.Forms.DialogResult.OK Then

                Me.Cursor = Cursors.WaitCursor

                _selectCurves.BlankSettingsChanged()

                Dim exludedBlankCycles As New List(Of ConcCurveItem)
                blankSettings.GetExludedBlankCycles(exludedBlankCycles)
                _wizardSettings.SetExcludedBlankCycles(exludedBlankCycles)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(MyBase.FindForm, ex)
        Finally
            ' Runs even when the blank dialog is cancelled or throws, so the cursor and selection
            ' help topic are always reset.
            Me.Cursor = Cursors.Default
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.SelectCurves, False)
        End Try
    End Sub

    Private Sub _evaluationRangesForm_CurvesUpdated() Handles _evaluationRangesForm.CurvesUpdated
        Try
            ' Raised by the open ranges dialog, so the selection chart follows range edits before
            ' that dialog closes.
            _selectCurves.UpdateChart()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Shows the help topic for the current step, passing True where the automatic topic
            ' switches elsewhere pass False.
            Select Case _currentWizStep
                Case WizardStep.SelectCurves
                    CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.SelectCurves, True)
                Case WizardStep.ConcentrationFit
                    CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Fit, True)
            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

End Class
