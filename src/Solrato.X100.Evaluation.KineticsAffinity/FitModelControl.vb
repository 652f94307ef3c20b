Imports Solrato.XmlManagement
Imports Solrato.Data.EvaluationData
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules

''' <summary>
''' Wizard step that keeps the caller's fits list, not a copy. Adds and deletes made here are
''' therefore visible to whoever passed the list in.
''' </summary>
Public Class FitModelControl
	Inherits UserControl
	Implements IWizStep

    Friend Event DisableWizardForm()
    Friend Event EnableWizardForm()
    Friend Event EnableFinishButton()
    Friend Event DisableFinishButton()

    'Defines the modes of the Fit Model Control when configured as a wizard step. Specifically, determines what
    'buttons and controls are enabled as appropriate.
    Private Enum WizStepMode
        DefaultMode
        FitMode
    End Enum

    Private _wizMode As EnumsAndHelp.KineticsAffinityMode
    Private _curveSet As CurveSetItem
    Private _fits As ArrayList
    Private _currentModel As ModelBase
    Private _abortFit As Boolean
    Private _acceptFit As Boolean
    Private _ignoreEvents As Boolean
    Private _selectedFit As ModelBase
    Private _publishedMode As Boolean

    ''' <summary>
    ''' Only one mode's models are in the combo at a time, so matching either name picks that mode's
    ''' default.
    ''' </summary>
    Private Const _DEFAULT_KINETICS_MODEL As String = "1:1 Binding"
    Private Const _DEFAULT_AFFINITY_MODEL As String = "Steady State Affinity"
    Private Const _NO_FITS_PERFORMED As String = "[No fits performed]"

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    ''' <summary>
    ''' Must run once before the step is shown. The embedded bitmap must exist under this type's
    ''' namespace, since its stream is used directly.
    ''' </summary>
    Friend Overloads Sub Init(ByVal publishedMode As Boolean)
        _publishedMode = publishedMode

        _fitControl.Init()
        _abortFit = False
        _acceptFit = False

        _fitProgressPicBox.BackColor = Color.White
        _componentsButton.Visible = False

        Dim bMap As Bitmap = Nothing
        Dim curType As Type = Me.GetType
        Dim stream As System.IO.Stream = curType.Assembly.GetManifestResourceStream(curType.Namespace + ".LittleRedDot.bmp")
        bMap = New Bitmap(stream)

        _newFitCb.ImageList = New ImageList()
        _newFitCb.ImageList.Images.Add(bMap)

    End Sub

    ''' <summary>
    ''' In FitMode only abort, accept and the progress display are available. Published mode keeps
    ''' every editing control disabled in both modes.
    ''' </summary>
    Private Sub UpdateControls(ByVal mode As WizStepMode)
        Me.SuspendLayout()

        _currentFitsGroupBox.Enabled = (mode = WizStepMode.DefaultMode)
        _newFitCb.Enabled = ((mode = WizStepMode.DefaultMode) And Not _publishedMode)
        _parametersButton.Enabled = ((mode = WizStepMode.DefaultMode) And Not _publishedMode)
        _fitControl.Enabled = (mode = WizStepMode.DefaultMode)
        _fitProgressLabel.Visible = (mode = WizStepMode.FitMode)
        _newFitButtonPanel.Visible = (mode <> WizStepMode.FitMode)
        ' Comparison binds tighter than And, so this reads as (mode <> FitMode) And (Not
        ' _publishedMode).
        _newFitButtonPanel.Enabled = mode <> WizStepMode.FitMode And Not _publishedMode
        _fitModeButtonsPanel.Visible = (mode = WizStepMode.FitMode)
        _fitModeButtonsPanel.Enabled = ((mode = WizStepMode.FitMode) And Not _publishedMode)
        _fitProgressPicBox.Visible = (mode = WizStepMode.FitMode)
        _fitProgressAnimationTimer.Enabled = (mode = WizStepMode.FitMode)
        _deleteButton.Enabled = _fits.Count > 0 And Not _publishedMode

        _fitControl.ShowResidualsTab = (_wizMode = EnumsAndHelp.KineticsAffinityMode.Kinetics)

        If mode = WizStepMode.DefaultMode Then
            If _fits.Count = 0 Then
                _fitControl.TabControlVisible = False
            Else
                _fitControl.TabControlVisible = True
            End If
        Else
            ' The fit control's tabs are shown only in default mode with at least one fit.
            _fitControl.TabControlVisible = False
        End If

        Me.ResumeLayout()
    End Sub

    Private Sub UpdateCurrentFitsListBox()
        _ignoreEvents = True
        _currentFitsListBox.Items.Clear()
        _ignoreEvents = False
        ' UpdateControls may later override this group box state, so the list and description box
        ' are also set individually.
        _currentFitsGroupBox.Enabled = _fits.Count > 0
        _currentFitsListBox.Enabled = _fits.Count > 0
        _descriptionTextBox.Enabled = _fits.Count > 0
        If _fits.Count = 0 Then
            ' The placeholder is the only entry when empty, so no list index maps to a fit. The
            ' list is disabled to match.
            _currentFitsListBox.Items.Add(_NO_FITS_PERFORMED)
            _selectedFit = Nothing
            RaiseEvent DisableFinishButton()
        Else
            Dim fit As ModelBase
            For Each fit In _fits
                ' Labels are numbered from 1. Index 0 shows as "1:  " followed by the model name.
                _currentFitsListBox.Items.Add(CStr(fit.Index + 1) & ":  " & fit.ModelName)
            Next
            RaiseEvent EnableFinishButton()
        End If
    End Sub

    ''' <summary>
    ''' Index is taken before Add, so it equals the fit's position in _fits.
    ''' </summary>
    Private Sub AddNewFit(ByVal newFit As ModelBase)
        newFit.Index = _fits.Count
        _fits.Add(newFit)
        UpdateCurrentFitsListBox()
        _fitControl.SelectReportTab()
    End Sub

    ''' <summary>
    ''' Setting SelectedItem raises SelectedIndexChanged, which recreates _currentModel. If no item
    ''' matches, the selection is left unchanged.
    ''' </summary>
    Private Sub SelectDefaultModel()
        For Each mNew As Object In _newFitCb.Items
            If mNew.ToString() = _DEFAULT_AFFINITY_MODEL Or _
               mNew.ToString() = _DEFAULT_KINETICS_MODEL Then
                _newFitCb.SelectedItem = mNew
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Must run before LoadWizStepSettings or UpdateControls, which read _fits and _curveSet. Each
    ''' loaded fit is rebound to this curve set.
    ''' </summary>
    Friend Overloads Sub LoadWizStepData(ByRef curveSet As CurveSetItem, ByRef fits As ArrayList)
        _curveSet = curveSet
        _fits = fits

        For Each fit As ModelBase In _fits
            fit.CurveSet = _curveSet
        Next

    End Sub

    Friend Overloads Sub GetWizStepResults(ByRef fits As ArrayList)
        fits = _fits
    End Sub

    'Raised when the user presses the Fit button or if a certain number of seconds elapse.
    'The fit progress is displayed, and then from the model controller control, fit is called,
    'and a new fit is performed. 
    Private Sub _fitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fitButton.Click
        Dim msg As String = ""
        ' Exit Sub inside this Try still runs Finally, so a failed Prepare also resets
        ' _currentModel and restores the controls and wizard form.
        Try
            RaiseEvent DisableWizardForm()
            System.Windows.Forms.Application.DoEvents()
            If Not _currentModel.Prepare(True, Me.FindForm(), msg) Then
                'displays the error message. If the user selects the same parameter fit twice, this is a way 
                'to determine if the parameters form was cancelled.
                If msg <> "" Then
                    Util.EvalMessageBox(msg, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                'an error for now may only occur if required components are undefined or one of the parameters
                'has not been set when a pre-defined model was selected. Therefore, no perform a new fit or sanity checks
                Exit Sub
            End If

            ' Both flags are reset before each fit so a click from an earlier run does not end
            ' this one.
            _abortFit = False
            _acceptFit = False
            UpdateControls(WizStepMode.FitMode)
            ' The control itself is handed to Fit, and the abort and accept flags plus
            ' ProgressLabelText are exposed to it through the properties below.
            If _currentModel.Fit(Me, msg) Then
                AddNewFit(_currentModel)
                ' Setting SelectedIndex raises SelectedIndexChanged, which displays the new fit's
                ' results.
                _currentFitsListBox.SelectedIndex = _fits.Count - 1
            Else
                If msg <> "" Then
                    Util.EvalMessageBox(msg, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If _fits.Count > 0 Then
                    _currentFitsListBox_SelectedIndexChanged(Nothing, Nothing)
                End If
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        Finally
            ' The fitted model instance itself is now stored in _fits. Clearing it and re-running
            ' the combo handler gives the next fit a fresh model rather than altering the stored
            ' one.
            _currentModel = Nothing
            _newFitCb_SelectedIndexChanged(_newFitCb, Nothing)
            System.Windows.Forms.Application.DoEvents()
            UpdateControls(WizStepMode.DefaultMode)
            RaiseEvent EnableWizardForm()
            System.Windows.Forms.Application.DoEvents()
        End Try
    End Sub

    Private Sub _abortButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _abortButton.Click
        Try
            _abortFit = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _acceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _acceptButton.Click
        Try
            _acceptFit = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _currentFitsListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _currentFitsListBox.SelectedIndexChanged
        Try
            If _ignoreEvents Then
                Exit Sub
            End If
            ' The outgoing fit's description is saved before _selectedFit is replaced; otherwise
            ' edits in the text box would be lost.
            If Not _selectedFit Is Nothing Then
                _selectedFit.FitDescription = _descriptionTextBox.Text.Trim
            End If
            ' The list index maps straight onto _fits, which holds only while the list shows
            ' exactly one entry per fit in Index order.
            _selectedFit = CType(_fits.Item(_currentFitsListBox.SelectedIndex), ModelBase)
            Me.Cursor = Cursors.WaitCursor
            ' Only kinetics fits get the Components button, which is what lets its click handler
            ' cast _selectedFit to ModelKinetics.
            _componentsButton.Visible = TypeOf _selectedFit Is ModelKinetics
            _descriptionTextBox.Text = _selectedFit.FitDescription
            _selectedFit.DisplayResults(_fitControl)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        Finally
            ' The cursor is restored whether or not displaying the results succeeds.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub _deleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteButton.Click
        Try
            If Util.EvalMessageBox("Are you sure you want to delete this fit?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Exit Sub
            End If

            ' Removes by reference, then renumbers so each Index again equals its list position.
            ' Deleting the second of three fits gives the old third fit Index 1, shown as "2:".
            _fits.Remove(_selectedFit)

            Dim f As ModelBase
            Dim i As Integer = 0
            For Each f In _fits
                f.Index = i
                i += 1
            Next

            ' The list is rebuilt first. UpdateControls then re-enables the group box in default
            ' mode, which is why the list and text box are disabled separately when no fits
            ' remain.
            UpdateCurrentFitsListBox()
            UpdateControls(WizStepMode.DefaultMode)
            If _fits.Count > 0 Then
                _currentFitsListBox.SelectedIndex = 0
            Else
                ' BeginUpdate and EndUpdate bracket the redraw of the raw curve data once no fit
                ' remains.
                _fitControl.Chart.BeginUpdate()
                _fitControl.Clear()

                Select Case _wizMode
                    Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                        _curveSet.DisplayInChart(_fitControl.Chart, False)
                    Case EnumsAndHelp.KineticsAffinityMode.Affinity
                        _curveSet.DisplayRptResponseVsMolarConcentration(_fitControl.Chart)
                End Select
                _fitControl.Chart.EndUpdate()

            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Static counter survives across ticks and across fits. With 9 images the first tick shows
    ''' image 0, then the counter wraps to 8 and counts down 8, 7, ... 0 before wrapping again.
    ''' </summary>
    Private Sub _fitProgressAnimationTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fitProgressAnimationTimer.Tick
        Try
            Static i As Int32 = 0
            If i < 0 Then
                i = _imageList.Images.Count - 1
            End If
            _fitProgressPicBox.Image = _imageList.Images.Item(i)
            i -= 1
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    'Called when the Parameters button is clicked. If the currently selected fit method is pre-defined, the
    'parameters dialog is shown and allows users to set parameters prior to doing a fit. For pre-defined fits, 
    'there currently are no modifiable parameters, but some parameters are required such as Rmax. If the user 
    'selects a user-defined fit, the UserFit dialog is shown.
    Private Sub _parametersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _parametersButton.Click
        ' Pre-defined and user-defined checks are independent. The help topic is reset in Finally
        ' even when a dialog throws.
        Try
            If _currentModel.IsPreDefined() Then
                Dim paramFitDlg As New ParameterFitDialog
                paramFitDlg.DoModal(Me.ParentForm, _currentModel.ModelName, _currentModel.ParametersTemplate)
            End If

            If _currentModel.IsUserDefined() Then
                Dim dlg As New ParametersDialog(_currentModel)
                dlg.DoModal(Me.FindForm())
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        Finally
            Select Case _wizMode
                Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                    ShowHelpTopic(Me.FindForm(), EnumsAndHelp.HelpTopic.WizStepKineticsFit, False)
                Case EnumsAndHelp.KineticsAffinityMode.Affinity
                    ShowHelpTopic(Me.FindForm(), EnumsAndHelp.HelpTopic.WizStepAffinityFit, False)
            End Select
        End Try
    End Sub

    'Called when the model type combobox changes. This occurs only when the combobox is populated
    'or if the user selects a different model in the combobox. If the user selects a different model,
    'a new model item is created and the parameters template is set up accordingly. If the user selects
    'a pre-defined model, the user cannot modify any parameter values. However, all required parameters
    'are shown with a set of default values in the Parameters Dialog so the user can get the state 
    'transition coefficients (rs and mt). For kinetics models these values come directly from the
    'curve set template. For affinity models, these values are calculated based on amount injected
    'and diluted. In addition for affinity models, max response values are required per injection.
    'These values are estimated by the parameter.
    'This event also does error checking to validate that Rmax can be set for each curve in the curve set. 
    'Rmax can always be set if there is no blanking and two ligand levels present in the data set. Otherwise, 
    'with no blanking, an error message results and the equivalent surface slope (if MW and ligand immobilized values 
    'are present) must be used. Rmax can always be set if blanking is performed regardless of the number of ligand levels.
    'If the curve set contains data such that Rmax cannot be determined with the related parameter, the user is 
    'not allowed to do a fit. In primary evaluation mode, the user must select another model. 
    'In published (view) mode, this selection event is disabled altogether.
    Private Sub _newFitCb_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _newFitCb.SelectedIndexChanged
        ' Runs on every selection change, from SelectDefaultModel, and from the Finally of a fit.
        ' Each run builds a new model bound to the curve set.
        Dim msg As String = ""
        Try
            _currentModel = CreateModelFromDisplayName(_newFitCb.SelectedItem.ToString())
            'adds the curve set data to the model. This is done so we can set up the appropriate parameter template for
            'the user to set values prior to a fit. Also, this allows the model to check to make sure the Rmax 
            'parameter can be set.
            'If Rmax cannot be set, a message is displayed and a new model is selected.
            If Not _currentModel.AddCurveSet(_curveSet, msg) Then
                Util.EvalMessageBox(msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                SelectDefaultModel()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    'performs a new fit automatically when a previous fit is loaded. If there is an error
    'during the fit, the timer gets disabled so we do not do repeated fits.
    Private Sub _autoFitTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _autoFitTimer.Tick
        Try
            ' Disabled before the fit starts, so the timer fires at most once even if the fit
            ' fails or throws.
            _autoFitTimer.Enabled = False
            _fitButton_Click(_fitButton, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Friend ReadOnly Property FitControl() As FitControl
        Get
            Return _fitControl
        End Get
    End Property

#Region "IWizStep Implementation Methods"

    ''' <summary>
    ''' Refresh repaints at once because Fit runs synchronously on the UI thread from the click
    ''' handler, and a normal invalidate would wait.
    ''' </summary>
    Friend Property ProgressLabelText() As String
        Get
            Return _fitProgressLabel.Text
        End Get
        Set(ByVal Value As String)
            _fitProgressLabel.Text = Value
            _fitProgressLabel.Refresh()
        End Set
    End Property

    Friend ReadOnly Property AbortFit() As Boolean
        Get
            Return _abortFit
        End Get
    End Property

    Friend ReadOnly Property AcceptFit() As Boolean
        Get
            Return _acceptFit
        End Get
    End Property

    Friend ReadOnly Property Fits() As ArrayList
        Get
            Return _fits
        End Get
    End Property

    ''' <summary>
    ''' With fits present, _selectedFit is expected to be set. The description box is written back
    ''' before leaving.
    ''' </summary>
    Friend Overloads Function OnNext() As Boolean Implements IWizStep.OnNext
        'If there are no fits returns false.
        If _fits.Count = 0 Then
            Util.EvalMessageBox("At least one fit must be performed.", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Else
            _selectedFit.FitDescription = _descriptionTextBox.Text.Trim
            Return True
        End If

    End Function

    ''' <summary>
    ''' The description is saved first, and confirmation is asked only when there are fits that
    ''' could be lost.
    ''' </summary>
    Friend Overloads Function OnBack() As Boolean Implements IWizStep.OnBack
        If Not _selectedFit Is Nothing Then
            _selectedFit.FitDescription = _descriptionTextBox.Text.Trim
        End If

        If _fits.Count = 0 Then
            Return True
        End If

        If Util.EvalMessageBox("If you make any changes to the data set or switch between" & ControlChars.CrLf & "kinetics and affinity evaluation, your current fits will be deleted." & ControlChars.CrLf & "Go back?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' _wizMode is set before UpdateControls, because the residuals tab and the model list both
    ''' depend on it.
    ''' </summary>
    Friend Overloads Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.LoadWizStepSettings
        _wizMode = wizardSettings.Mode
        _fitControl.SetChartMode(_wizMode)
        UpdateControls(WizStepMode.DefaultMode) 'enables/disables text boxes if there are no fits

        _newFitCb.Items.Clear()
        Dim mc As ModelCreatorItem
        For Each mc In ModelCreators
            If mc.ModelType = _wizMode Then
                If mc.IsPreDefined() Then
                    ' Pre-defined models get image 0 of the combo's image list, the bitmap loaded
                    ' in Init. User-defined models are plain strings.
                    _newFitCb.Items.Add(New ImageComboBoxItem(mc.DisplayName, 0))
                Else
                    _newFitCb.Items.Add(mc.DisplayName)
                End If
            End If
        Next
        SelectDefaultModel()
        UpdateCurrentFitsListBox()
        _fitControl.Clear()

        If _fits.Count > 0 Then
            _currentFitsListBox.SelectedIndex = 0
        Else
            _fitControl.Chart.BeginUpdate()
            _fitControl.Clear()

            Select Case _wizMode
                Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                    _curveSet.DisplayInChart(_fitControl.Chart, False)
                Case EnumsAndHelp.KineticsAffinityMode.Affinity
                    _curveSet.DisplayRptResponseVsMolarConcentration(_fitControl.Chart)
            End Select
            _fitControl.Chart.EndUpdate()
            _componentsButton.Visible = False
        End If

        ' A legacy model is only refitted when no fits were loaded. For any other Version value,
        ' _currentModel stays as created by SelectDefaultModel.
        If wizardSettings.HasModel And _fits.Count = 0 Then
            'this part is executed if an old saved fit is being loaded that has not yet been saved in XML format.
            'create a new model based on the model save pref and then test Rmax. We do not do this for XML-style
            'saved fits. for those, we just call LoadWizStepSettings to display the fit (if a fit is present).
            Dim msg As String = ""
            Select Case wizardSettings.Version 'we must handle the case that a previous fit is loaded that was 
                'saved in an older serialization version. Only the most recent version can be serialized from
                'evaluation, but published runs may not be saving a fit, or a previously evaluated file may 
                'not have ever been re-evaluated after saving with the latest fit version.
                Case 1 'models previously saved using XBinary
                    Dim modelStr As String = ""
                    Dim model As XmlSection = Nothing
                    wizardSettings.GetModel(modelStr, model)
                    _currentModel = CreateModelFromDisplayName(modelStr)
                    If _currentModel Is Nothing Then msg = "Model '" & modelStr & "' not found" Else _currentModel.ParametersTemplate.Open(model)
                Case 2 'models previously saved using ModelSection
                    _currentModel = CreateModelFromModelSection(wizardSettings.GetModel())
                    If _currentModel Is Nothing Then msg = "Model '" & wizardSettings.GetModel().GetAttribute("Name").Value & "' not found"
            End Select
            If _currentModel IsNot Nothing AndAlso _currentModel.AddCurveSet(_curveSet, msg) Then
                ' A 1 ms Windows Forms timer only ticks once the message loop runs, so the
                ' automatic refit starts after loading has finished rather than inside this call.
                _autoFitTimer.Interval = 1
                _autoFitTimer.Enabled = True
            Else
                Util.EvalMessageBox(msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                _newFitCb_SelectedIndexChanged(_newFitCb, Nothing)
            End If
        End If
    End Sub

    Friend Overloads Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem) Implements IWizStep.SaveWizStepSettings
    End Sub

#End Region

    Private Sub _componentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _componentsButton.Click
        Try
            Dim dlg As New ComponentsDialog
            dlg.DoModal(Me.FindForm(), CType(_selectedFit, ModelKinetics))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        Finally
            ShowHelpTopic(Me.FindForm(), EnumsAndHelp.HelpTopic.WizStepKineticsFit, False)
        End Try
    End Sub


End Class
