' A modal wizard that walks the user from choosing curves, through cutting the data and, for
' affinity, picking report points, to fitting a kinetics or affinity model. Init copies cloned
' settings and fits from the KineticsAffinity instance and builds the curve-selection control, so
' it must run before the form is shown. Each step puts one IWizStep control in _wizPanel. Next and
' Back let that control veto the move, save its settings into the shared _wizardSettings, change
' _currentWizStep and call ChangeWizStep, which loads data and settings into the next control.
' Curve sets pass from the selection step to the cut step and then to the fit, and after an OK
' result the caller reads them through GetWizardResults.
Imports Solrato.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.ExceptionManagement


Friend Class WizardForm
    Inherits CloseableBaseForm

    ''' <summary>
    ''' Passed only to the curve-selection control's Init.
    ''' </summary>
    Private _dataReader As DataReader

    ''' <summary>
    ''' Result of the curve-selection step, fetched when CutCurvesWizStep is reached going forward.
    ''' Going back keeps the last value, so the cut step reloads the same set.
    ''' </summary>
    Private _curveSetAfterBlank As CurveSetItem
    ''' <summary>
    ''' Cut curve set that the fit works on: taken from the cut control in kinetics mode, or from
    ''' the affinity report control in affinity mode. GetWizardResults hands it to the caller.
    ''' </summary>
    Private _curveSetAfterCut As CurveSetItem
    ''' <summary>
    ''' Starts as the instance's cloned fits, is cleared in FitWizStep when the settings have
    ''' changed, and is replaced by the fit control's list on Finish.
    ''' </summary>
    Private _fits As ArrayList

    ''' <summary>
    ''' Built eagerly in Init because it is the first step shown. The later step controls are built
    ''' lazily on their first visit and then reused. WithEvents lets the form follow its
    ''' injection-start and multiple-Rmax events.
    ''' </summary>
    Private WithEvents _selectCurves As SelectCurvesControl
    Private _cutCurves As CutCurvesControl
    Private _affinityRpt As AffinityRptControl
    ''' <summary>
    ''' WithEvents so the fit control can lock the form's buttons and toggle Finish while it works.
    ''' </summary>
    Private WithEvents _fitModel As FitModelControl

    ''' <summary>
    ''' Drives which control ChangeWizStep shows, where Next and Back lead, and which help topic
    ''' opens.
    ''' </summary>
    Private _currentWizStep As WizardStep

    ''' <summary>
    ''' One settings object shared by all steps: each control loads from it on entry and saves into
    ''' it before leaving.
    ''' </summary>
    Private _wizardSettings As WizardSettingsItem

    ' Used to check if the wizardsettings have changed (if selectcurve settings change - clear fit)
    Private _wizardSettingsAssociatedWithCurrentFits As WizardSettingsItem

    ''' <summary>
    ''' Restricts mode switching and multiple Rmax here, and is passed to the step controls.
    ''' </summary>
    Private _publishedMode As Boolean

    ' true if this is an existing evaluation
    Private _edit As Boolean

    Private Const _SECTION_WIZARDSETTINGS As String = "WizardSettings"
    Private Const _STRING_KINETICS As String = "Kinetics"
    Private Const _STRING_AFFINITY As String = "Affinity"
    Private Const _SELECT_EVALUATION As String = "Select evaluation"

    ''' <summary>
    ''' Joined with a step name and a mode suffix, e.g. "Kinetics / Affinity - Select Curves
    ''' [Edit]".
    ''' </summary>
    Private Const _TITLE As String = "Kinetics / Affinity "
    Private Const _TITLE_CREATE As String = "  [Create]"
    Private Const _TITLE_EDIT As String = "  [Edit]"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


    ''' <summary>
    ''' Returns False only when the curve-selection control fails to initialise, and the caller
    ''' should then not show the wizard. The edit flag only changes the title suffix and the cancel
    ''' prompt.
    ''' </summary>
    Friend Function Init(ByVal kineticsAffinityInstance As KineticsAffinity, _
                        ByVal publishedMode As Boolean, _
                        ByVal datareader As DataReader, _
                        ByVal parentSize As Size, _
                        ByVal edit As Boolean) _
                                        As Boolean

        _dataReader = datareader
        _publishedMode = publishedMode
        _edit = edit

        Icon = kineticsAffinityInstance.Icon
        StartPosition = FormStartPosition.CenterParent


        ' This is bullet proof as long as the stretch factor is
        ' not huge - preventing part(s) of the screen being cut off.
        ' Furthermore, if the form is slightly disporportional to the
        ' screen - this could look ugly
        If (parentSize.Width > 1100 And parentSize.Height > 800) Then
            Size = New Size(1024, 768)
        Else
            Size = New Size(800, 600)
        End If


        ' The fit snapshot starts as a clone of the settings, so fits loaded from the instance
        ' survive into the fit step unless a step changes the settings in a way Equals detects.
        _wizardSettings = kineticsAffinityInstance.GetClonedWizardSettings()
        _wizardSettingsAssociatedWithCurrentFits = _wizardSettings.Clone()
        _fits = kineticsAffinityInstance.GetClonedFits()

        ' In published mode only the button and picture for the current mode stay enabled, so the
        ' mode chosen at the cut step cannot change.
        If _publishedMode Then
            ' In published mode the user is not allowed to change to other mode 
            ' (kinetics <-> affinity).
            _affinityButton.Enabled = (_wizardSettings.Mode = EnumsAndHelp.KineticsAffinityMode.Affinity)
            _affinityPictureBox.Enabled = _affinityButton.Enabled

            _kineticsButton.Enabled = (_wizardSettings.Mode = EnumsAndHelp.KineticsAffinityMode.Kinetics)
            _kineticsPictureBox.Enabled = _kineticsButton.Enabled

            ' In published mode the usere is not allowed to select other Rmaxs
            '       - and accordingly not allowed to use multiple Rmax
            _multipleRmaxButton.Enabled = False
        End If

        _selectCurves = New SelectCurvesControl
        _selectCurves.Dock = DockStyle.Fill
        ' The handle is assigned before Init, but a failed Init leaves the wizard unusable.
        If Not _selectCurves.Init(_dataReader, _publishedMode) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Guards against a null list, unlike the direct _fits.Clear() in FitWizStep.
    ''' </summary>
    Private Sub ClearFits()
        If Not _fits Is Nothing Then
            _fits.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Every time the form becomes visible, the wizard restarts at curve selection. WizNext is
    ''' passed, but that step ignores the direction.
    ''' </summary>
    Private Sub WizardForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged

        If (Me.Visible) Then
            _currentWizStep = WizardStep.SelectCurves
            ChangeWizStep(WizardDirection.WizNext)
        End If

    End Sub

    Private Enum WizardDirection
        WizBack = 0
        WizNext = 1
    End Enum


    ''' <summary>
    ''' KineticsFit and AffinityFit share one control and FitWizStep. Only the help topic and the
    ''' Next/Back routing tell them apart.
    ''' </summary>
    Private Enum WizardStep
        SelectCurves = 0
        CutCurves = 1
        AffinityRpt = 2
        KineticsFit = 3
        AffinityFit = 4
    End Enum


    ''' <summary>
    ''' The panel is cleared first so it only ever holds the current step's control, which
    ''' CurrentWizStepControl depends on. The help topic is shown with False here, while the Help
    ''' button passes True.
    ''' </summary>
    Private Sub ChangeWizStep(ByVal direction As WizardDirection)
        _wizPanel.Controls.Clear()

        Select Case _currentWizStep
            Case WizardStep.SelectCurves
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.WizStepSelectCurves, False)
                SelectCurvesWizStep(direction)

            Case WizardStep.CutCurves
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.WizStepCutCurves, False)
                CutCurvesWizStep(direction)

            Case WizardStep.AffinityRpt
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.WizStepAffinityRpt, False)
                AffinityRptWizStep(direction)

            Case WizardStep.KineticsFit
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.WizStepKineticsFit, False)
                FitWizStep()

            Case WizardStep.AffinityFit
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.WizStepAffinityFit, False)
                FitWizStep()
        End Select
    End Sub

    ''' <summary>
    ''' Back is disabled because this is the first step. Next, ligand densities and injection-start
    ''' buttons are shown, and the kinetics/affinity choice is hidden.
    ''' </summary>
    Private Sub SelectCurvesWizStep(ByVal direction As WizardDirection)
        Text = _TITLE & "- Select Curves" _
                        & IIf(_edit, _TITLE_EDIT, _TITLE_CREATE)
        _backButton.Enabled = False

        _nextButtonPanel.Visible = True
        _finishButtonPanel.Visible = False
        _kinetcsAffinityButtonsPanel.Visible = False
        _ligandDensitiesButtonPanel.Visible = True
        _modifyInjectionStartPanel.Visible = True

        _nextButtonPanel.Visible = True
        _backButton.Enabled = False

        _wizPanel.Controls.Add(_selectCurves)
        _selectCurves.LoadWizStepSettings(_wizardSettings)
    End Sub

    ''' <summary>
    ''' The curve-selection result is fetched only when arriving forward. Coming back from a later
    ''' step reuses the stored _curveSetAfterBlank. In this step the kinetics and affinity buttons
    ''' replace Next.
    ''' </summary>
    Private Sub CutCurvesWizStep(ByVal direction As WizardDirection)

        Text = _TITLE & "- Select Data" _
                        & IIf(_edit, _TITLE_EDIT, _TITLE_CREATE)

        If direction = WizardDirection.WizNext Then
            _selectCurves.GetWizStepResults(_curveSetAfterBlank)
        End If

        If _cutCurves Is Nothing Then
            _cutCurves = New CutCurvesControl()
            _cutCurves.Dock = DockStyle.Fill
            _cutCurves.Init()
        End If

        _backButton.Enabled = True

        _kinetcsAffinityButtonsPanel.Visible = True

        _nextButtonPanel.Visible = False
        _finishButtonPanel.Visible = False
        _ligandDensitiesButtonPanel.Visible = False
        _modifyInjectionStartPanel.Visible = False

        _wizPanel.Controls.Add(_cutCurves)
        ' Data is loaded before settings on every entry, whether forward or back.
        _cutCurves.LoadWizStepData(_curveSetAfterBlank)
        _cutCurves.LoadWizStepSettings(_wizardSettings)
    End Sub

    ''' <summary>
    ''' Reached only in affinity mode. The cut result is fetched here going forward, and a return
    ''' from the fit step reuses the stored set.
    ''' </summary>
    Private Sub AffinityRptWizStep(ByVal direction As WizardDirection)

        Text = _TITLE & "- Select Affinity Data" _
                        & IIf(_edit, _TITLE_EDIT, _TITLE_CREATE)

        If direction = WizardDirection.WizNext Then
            _cutCurves.GetWizStepResults(_curveSetAfterCut)
        End If

        If _affinityRpt Is Nothing Then
            _affinityRpt = New AffinityRptControl
            _affinityRpt.Dock = DockStyle.Fill
            _affinityRpt.Init(_publishedMode)
        End If

        _backButton.Enabled = True

        _kinetcsAffinityButtonsPanel.Visible = False

        _nextButtonPanel.Visible = True
        _finishButtonPanel.Visible = False

        _wizPanel.Controls.Add(_affinityRpt)
        _affinityRpt.LoadWizStepData(_curveSetAfterCut)
        _affinityRpt.LoadWizStepSettings(_wizardSettings)
    End Sub

    ''' <summary>
    ''' Is fitting kinetics or affinity - depending on the WizardSettingsItem.Mode.
    ''' </summary>

    Private Sub FitWizStep()

        ' FitWizStep is reached only by Next, so it always pulls the latest curve set from the
        ' previous step: the cut control for kinetics or the affinity report control for affinity.
        Select Case _wizardSettings.Mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                Text = _TITLE & "- Fit Kinetics" _
                        & IIf(_edit, _TITLE_EDIT, _TITLE_CREATE)

            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                Text = _TITLE & "- Fit Affinity" _
                        & IIf(_edit, _TITLE_EDIT, _TITLE_CREATE)

        End Select



        Select Case _wizardSettings.Mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                _cutCurves.GetWizStepResults(_curveSetAfterCut)
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                _affinityRpt.GetWizStepResults(_curveSetAfterCut)
        End Select


        If _fitModel Is Nothing Then
            _fitModel = New FitModelControl
            _fitModel.Dock = DockStyle.Fill
            _fitModel.Init(_publishedMode)
        End If

        _backButton.Enabled = True
        _kinetcsAffinityButtonsPanel.Visible = False

        _nextButtonPanel.Visible = False
        _finishButtonPanel.Visible = True

        _wizPanel.Controls.Add(_fitModel)

        ' If the user went back and changed any step setting, Equals fails and the fits that go
        ' with the old settings are dropped. The snapshot is then retaken, so a later return with
        ' unchanged settings keeps the new fits.
        If Not _wizardSettings.Equals(_wizardSettingsAssociatedWithCurrentFits) Then
            _fits.Clear()
        End If
        _wizardSettingsAssociatedWithCurrentFits = _wizardSettings.Clone
        _fitModel.LoadWizStepData(_curveSetAfterCut, _fits)
        _fitModel.LoadWizStepSettings(_wizardSettings)
    End Sub

    ''' <summary>
    ''' Returns the first, and by ChangeWizStep's design only, control in the panel, cast to
    ''' IWizStep, or Nothing if the panel is empty. Callers use the result directly, so a step
    ''' control must be present when Next or Back fires.
    ''' </summary>
    Private Function CurrentWizStepControl() As IWizStep
        For Each ctrl As IWizStep In _wizPanel.Controls()
            Return ctrl
        Next

        Return Nothing
    End Function

    Private Sub SaveWizStepSettings()
        CurrentWizStepControl().SaveWizStepSettings(_wizardSettings)
    End Sub

    ''' <summary>
    ''' Hands back the form's own objects, the same ArrayList and settings instance, not copies. It
    ''' is meant to be read after the dialog ends with OK.
    ''' </summary>
    Friend Sub GetWizardResults(ByRef mode As EnumsAndHelp.KineticsAffinityMode, _
                                ByRef curveSet As CurveSetItem, _
                                ByRef fits As ArrayList, _
                                ByRef wizardSettings As WizardSettingsItem)
        mode = _wizardSettings.Mode
        curveSet = _curveSetAfterCut
        fits = _fits
        wizardSettings = _wizardSettings
    End Sub


    ''' <summary>
    ''' Handles Next, Finish and both mode buttons. The order matters: the step control may veto the
    ''' move, its settings are saved, the mode is set from the sender, and only then is the next
    ''' step chosen. For example, pressing the affinity button on the cut step sets Mode to
    ''' Affinity, so the Select below moves to AffinityRpt rather than KineticsFit.
    ''' </summary>
    Private Sub _nextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles _nextButton.Click, _kineticsButton.Click, _affinityButton.Click, _finishButton.Click
        Try

            If Not CurrentWizStepControl().OnNext() Then
                Return
            End If
            SaveWizStepSettings()

            ' Mode is kinetics/affinity - set as in screendesign as 
            ' either affinity or kinetcs button is pressed
            If sender Is _affinityButton Then
                _wizardSettings.Mode = EnumsAndHelp.KineticsAffinityMode.Affinity
            ElseIf sender Is _kineticsButton Then
                _wizardSettings.Mode = EnumsAndHelp.KineticsAffinityMode.Kinetics
            End If

            Select Case _currentWizStep
                Case WizardStep.SelectCurves
                    _currentWizStep = WizardStep.CutCurves
                Case WizardStep.CutCurves
                    Select Case _wizardSettings.Mode
                        Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                            _currentWizStep = WizardStep.KineticsFit
                        Case EnumsAndHelp.KineticsAffinityMode.Affinity
                            _currentWizStep = WizardStep.AffinityRpt
                    End Select

                Case WizardStep.AffinityRpt
                    _currentWizStep = WizardStep.AffinityFit

                ' Finishing copies the fit control's fits and sets DialogResult to OK, which
                ' closes the modal form. Return skips ChangeWizStep.
                Case WizardStep.KineticsFit, WizardStep.AffinityFit
                    _fits = _fitModel.Fits
                    DialogResult = DialogResult.OK
                    Return

            End Select

            ChangeWizStep(WizardDirection.WizNext)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the forward routing: both AffinityRpt and KineticsFit lead back to CutCurves, and
    ''' AffinityFit leads back to AffinityRpt. Back is disabled on SelectCurves, so that step has no
    ''' case and the step would stay unchanged.
    ''' </summary>
    Private Sub _backButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _backButton.Click
        Try
            If Not CurrentWizStepControl().OnBack() Then
                Return
            End If
            SaveWizStepSettings()
            Select Case _currentWizStep
                Case WizardStep.CutCurves
                    _currentWizStep = WizardStep.SelectCurves
                Case WizardStep.AffinityRpt, WizardStep.KineticsFit
                    _currentWizStep = WizardStep.CutCurves
                Case WizardStep.AffinityFit
                    _currentWizStep = WizardStep.AffinityRpt
            End Select
            ChangeWizStep(WizardDirection.WizBack)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub



    Private Sub _affinityPictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles _affinityPictureBox.Click
        Try
            ' Passing the button as sender makes the mode check in _nextButton_Click pick
            ' Affinity.
            _nextButton_Click(_affinityButton, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _kineticsPictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles _kineticsPictureBox.Click
        Try
            ' Same as above with the kinetics button, so the click selects Kinetics mode.
            _nextButton_Click(_kineticsButton, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _selectCurves_AdjustInjectionStartEnabled(ByVal enabled As Boolean) _
                        Handles _selectCurves.AdjustInjectionStartEnabled
        Try
            _modifyInjectionStartButton.Enabled = enabled
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _modifyInjectionStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles _modifyInjectionStartButton.Click
        Try
            _selectCurves.AdjustInjectionStart()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Published mode overrides the control's request and keeps multiple Rmax off, matching Init.
    ''' </summary>
    Private Sub _selectCurves_MultipleRmaxEnabled(ByVal enabled As Boolean) _
                Handles _selectCurves.MultipleRmaxEnabled
        Try
            If _publishedMode Then
                _multipleRmaxButton.Enabled = False
            Else
                _multipleRmaxButton.Enabled = enabled
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _multipleRmaxButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                       Handles _multipleRmaxButton.Click
        Try
            ' Disabled before the subsets are shown, so it cannot be pressed again. The
            ' curve-selection control can re-enable it through MultipleRmaxEnabled.
            _multipleRmaxButton.Enabled = False
            _selectCurves.ShowSubsets()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the fit control to block navigation and the window's close box. EnableWizardForm
    ''' below undoes both.
    ''' </summary>
    Private Sub _fitModel_DisableWizardForm() Handles _fitModel.DisableWizardForm
        Try
            _buttonPanel.Enabled = False
            ControlBox = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _fitModel_EnableWizardForm() Handles _fitModel.EnableWizardForm
        Try
            _buttonPanel.Enabled = True
            ControlBox = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _fitModel_EnableFinishButton() Handles _fitModel.EnableFinishButton
        Try
            _finishButton.Enabled = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _fitModel_DisableFinishButton() Handles _fitModel.DisableFinishButton
        Try
            _finishButton.Enabled = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the current step to the same topic that ChangeWizStep shows, but passes True instead of
    ''' False.
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            Dim helpTopic As EnumsAndHelp.HelpTopic
            Select Case _currentWizStep
                Case WizardStep.SelectCurves
                    helpTopic = EnumsAndHelp.HelpTopic.WizStepSelectCurves
                Case WizardStep.CutCurves
                    helpTopic = EnumsAndHelp.HelpTopic.WizStepCutCurves
                Case WizardStep.AffinityRpt
                    helpTopic = EnumsAndHelp.HelpTopic.WizStepAffinityRpt
                Case WizardStep.KineticsFit
                    helpTopic = EnumsAndHelp.HelpTopic.WizStepKineticsFit
                Case WizardStep.AffinityFit
                    helpTopic = EnumsAndHelp.HelpTopic.WizStepAffinityFit
            End Select

            KineticsAffinity.ShowHelpTopic(Me, helpTopic, True)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Setting DialogResult starts closing the form, so the confirmation in OnClosing still runs.
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing with OK, i.e. Finish, needs no confirmation. Any other close, whether from the
    ''' Cancel button or the close box, asks first, with wording that depends on edit or create.
    ''' Answering No sets e.Cancel and keeps the wizard open.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If DialogResult = DialogResult.OK Then
            e.Cancel = False
        Else
            Dim message As String
            If _edit Then
                message = "Do you really want to cancel? Any changes you have made will be lost."
            Else
                message = "Do you really want to cancel? The evaluation item will not be created."
            End If
            If Util.EvalMessageBox(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                DialogResult = DialogResult.Cancel
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End If

        MyBase.OnClosing(e)
    End Sub

End Class
