' A three-step modal wizard (Import, Overview, Result) for creating or editing a Thermodynamics
' evaluation item. DoModal stores the item and the edit flag, opens on the Import step and blocks
' until the dialog closes. Next and Back clicks move between steps through SetActiveWizardStep,
' which swaps the visible child control, sets the buttons and retitles the form. The form does no
' evaluation itself: it raises UpdateEvaluation and VerifyNonLinearFitting for a subscriber to act
' on. Any close other than OK goes through a confirmation prompt in OnClosing.
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.[Shared]

Partial Friend Class ThermodynamicsForm

    Private _thermodynamicInstance As Thermodynamics 'Evaluation item we are currently working with
    ''' <summary>
    ''' Written only by SetActiveWizardStep; the Next, Back and Help handlers and the title all
    ''' branch on it.
    ''' </summary>
    Private _currentWizardStep As WizardStep ' Zero based value for current wizard step
    Private _editMode As Boolean ' Denotes whether we are in create or edit mode

    Private Const _TITLE As String = "Thermodynamics"
    Private Const _TITLE_CREATE As String = "  [Create]"
    Private Const _TITLE_EDIT As String = "  [Edit]"
    Private Const _NEXT As String = "&Next >"
    Private Const _FINISH As String = "&Finish"
    ' Error message displayed if all the data imported are of the same temperature.
    Private Const _ALL_TEMPERATURES_ARE_SAME As String = "To import data, all analyses cannot be run at the same temperature."

    ' Events
    Friend Event UpdateEvaluation(ByVal updateImportedData As Boolean, ByRef dataIsValid As Boolean)
    ''' <summary>
    ''' Raised only when entering the Result step while the fitting combo box has index 1 selected.
    ''' </summary>
    Friend Event VerifyNonLinearFitting()

#Region "Properties"

    Friend Property ImportEvaluationsUserCtrl() As ImportEvaluationsUserControl
        Get
            Return _importEvaluationsUserControl
        End Get
        Set(ByVal value As ImportEvaluationsUserControl)
            _importEvaluationsUserControl = value
        End Set
    End Property

    Friend Property ThermodynamicsUserCtrl() As ThermodynamicsUserControl
        Get
            Return _thermodynamicsUserControl
        End Get
        Set(ByVal value As ThermodynamicsUserControl)
            _thermodynamicsUserControl = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Creates a new instance of the Thermodynamics Form.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Dialogs"

    ''' <summary>
    ''' Opens this form as a modal dialog and returns the DialogResult.
    ''' </summary>
    ''' <returns></returns>
    Friend Overloads Function DoModal(ByVal parent As Form, ByVal thermodynamicInstance As Thermodynamics, ByRef thermodynamicsName As String, ByVal editMode As Boolean) As DialogResult
        ' These must be set before SetActiveWizardStep runs, because UpdateWindowName reads both
        ' and leaves the title unchanged while the instance is Nothing.
        _thermodynamicInstance = thermodynamicInstance
        _editMode = editMode

        Icon = thermodynamicInstance.Icon
        StartPosition = FormStartPosition.CenterParent
        MinimumSize = New Size(800, 600)

        SetActiveWizardStep(WizardStep.Import)
        ' ShowDialog blocks until the form closes, so the returned result is whatever Next on the
        ' Result step (OK) or the cancel path (Cancel) left behind.
        Me.ShowDialog(parent)
        Return MyBase.DialogResult
    End Function

#End Region

#Region "Navigation"

    Private Sub _nextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nextButton.Click
        Try
            Select Case _currentWizardStep
                Case WizardStep.Import
                    Dim dataIsValid As Boolean
                    ' dataIsValid starts as False and is passed ByRef, so the step only advances
                    ' if a handler sets it to True; with no subscriber the message is always
                    ' shown.
                    RaiseEvent UpdateEvaluation(True, dataIsValid)
                    If dataIsValid Then
                        SetActiveWizardStep(WizardStep.Overview)
                    Else
                        Util.EvalMessageBox(_ALL_TEMPERATURES_ARE_SAME, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    ' Reset to None after each non-final click so the modal dialog stays open.
                    MyBase.DialogResult = DialogResult.None
                Case WizardStep.Overview
                    SetActiveWizardStep(WizardStep.Result)
                    MyBase.DialogResult = DialogResult.None
                Case WizardStep.Result
                    ' Only this branch sets OK, which closes the dialog and lets OnClosing skip
                    ' the confirmation prompt.
                    MyBase.DialogResult = DialogResult.OK
            End Select
        Catch ex As Exception
            ' Exceptions are shown to the user here instead of escaping the click handler.
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _backButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _backButton.Click
        Try
            Select Case _currentWizardStep
                Case WizardStep.Import
                    ' Back is disabled on the Import step, so this branch only keeps the dialog
                    ' open.
                    MyBase.DialogResult = DialogResult.None
                Case WizardStep.Overview
                    SetActiveWizardStep(WizardStep.Import)
                    MyBase.DialogResult = DialogResult.None
                Case WizardStep.Result
                    SetActiveWizardStep(WizardStep.Overview)
                    MyBase.DialogResult = DialogResult.None
            End Select
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the title from the step name and mode, e.g. Overview in edit mode gives
    ''' "Thermodynamics - Overview  [Edit]".
    ''' </summary>
    Friend Sub UpdateWindowName()
        ' Show appropriate title name for form depending 
        ' on current wizard step,and whether dialog is in create or edit mode
        If Not _thermodynamicInstance Is Nothing Then
            Select Case _currentWizardStep
                Case WizardStep.Import
                    If _editMode Then
                        Me.Text = _TITLE & " - Select Kinetic Data" & _TITLE_EDIT
                    Else
                        Me.Text = _TITLE & " - Select Kinetic Data" & _TITLE_CREATE
                    End If
                Case WizardStep.Overview
                    If _editMode Then
                        Me.Text = _TITLE & " - Overview" & _TITLE_EDIT
                    Else
                        Me.Text = _TITLE & " - Overview" & _TITLE_CREATE
                    End If
                Case WizardStep.Result
                    If _editMode Then
                        Me.Text = _TITLE & " - Results" & _TITLE_EDIT
                    Else
                        Me.Text = _TITLE & " - Results" & _TITLE_CREATE
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Any value other than Import or Overview is treated as the Result step.
    ''' </summary>
    Friend Sub SetActiveWizardStep(ByVal newStep As WizardStep)
        ' Set child dialog based on index and verify correct state of next and back buttons
        If newStep = WizardStep.Import Then
            ' First step
            _importEvaluationsGroupBox.Visible = True
            _overViewUserControl.Visible = False
            _thermodynamicsUserControl.Visible = False
            _backButton.Enabled = False
            _nextButton.Text = _NEXT
        ElseIf newStep = WizardStep.Overview Then
            ' Second step
            _importEvaluationsGroupBox.Visible = False
            _thermodynamicsUserControl.Visible = False
            _overViewUserControl.Visible = True
            _backButton.Enabled = True
            _nextButton.Text = _NEXT
        Else
            ' Third step
            ' Check non-linear (expensive) fitting form when moving between steps.
            If _thermodynamicsUserControl._vantHoffFittingFunctionComboBox.SelectedIndex = 1 Then
                ' The check runs on every entry to Result, including each return from Overview,
                ' and happens before the result control becomes visible.
                RaiseEvent VerifyNonLinearFitting()
            End If

            _importEvaluationsGroupBox.Visible = False
            _overViewUserControl.Visible = False
            _thermodynamicsUserControl.Visible = True
            _backButton.Enabled = True
            _nextButton.Text = _FINISH
        End If
        ' The step is stored only after the controls change, so UpdateWindowName titles the form
        ' for the new step.
        _currentWizardStep = newStep
        UpdateWindowName()
    End Sub

#End Region

#Region "Success/Cancel"

    Private Sub EvaluationUpdating() Handles _thermodynamicsUserControl.UpdateEvaluation
        ' Relays the child control's request without reimporting data; because True is a literal
        ' passed ByRef, any value a handler writes back is discarded.
        RaiseEvent UpdateEvaluation(False, True)
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        ' Setting Cancel closes the modal form, but OnClosing still asks for confirmation since
        ' the result is not OK.
        MyBase.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Every close that is not OK prompts the user, including the Cancel button and the window's
    ''' close box; the wording depends on edit mode.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Me.DialogResult = DialogResult.OK Then
            ' Set cancel property and exit
            e.Cancel = False
        Else
            Dim message As String
            If _editMode Then
                message = "Do you really want to cancel? Any changes you have made will be lost."
            Else
                message = "Do you really want to cancel? The evaluation item will not be created."
            End If
            If Util.EvalMessageBox(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Confirming sets Cancel so DoModal reports a cancelled dialog.
                MyBase.DialogResult = DialogResult.Cancel
                e.Cancel = False
            Else
                ' Declining keeps the form open on its current step.
                e.Cancel = True
            End If
        End If
        ' The base call runs after e.Cancel is decided, so Closing subscribers see the final
        ' choice.
        MyBase.OnClosing(e)
    End Sub

#End Region

#Region "Help"

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Picks the help topic that matches the current step; the Result step maps to the
            ' Thermodynamics topic.
            Select Case _currentWizardStep
                Case WizardStep.Import
                    Thermodynamics.ShowHelpTopic(Me, HelpTopic.Import)
                Case WizardStep.Overview
                    Thermodynamics.ShowHelpTopic(Me, HelpTopic.Overview)
                Case WizardStep.Result
                    Thermodynamics.ShowHelpTopic(Me, HelpTopic.Thermodynamics)
            End Select
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

#End Region

End Class
