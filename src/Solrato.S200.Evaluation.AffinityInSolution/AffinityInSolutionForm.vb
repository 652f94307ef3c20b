' Runs a two-page modal wizard for an affinity-in-solution item: a calibration page and a
' calculated-affinity page, hosted as two user controls shown one at a time. DoModal must be
' called after construction; it stores the item, a title suffix and the mode, then blocks in
' ShowDialog. The Next button's caption doubles as the page state, and Next and Back switch pages
' through SetActiveUserControl. Any close other than Finish's OK result goes through OnClosing,
' which asks the user to confirm before discarding.
Imports System.Windows.Forms
Imports Solrato.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports System.ComponentModel
Imports Solrato.ExceptionManagement

''' <summary>
''' This form is a container for 2 user controls. One for the calibration part and one for the affinity part.
''' </summary>
Partial Friend Class AffinityInSolutionForm

    ''' <summary>
    ''' Item being edited or created; set by DoModal and read by the title updates and the
    ''' sample-curve check, so those handlers rely on DoModal having run first.
    ''' </summary>
    Private _affinityInSolutionInstance As AffinityInSolution
    ''' <summary>
    ''' Extra text appended after the item name in the titles set by DoModal and the Next and Back
    ''' handlers; UpdateWindowName leaves it out.
    ''' </summary>
    Private _subText As String = ""
    ''' <summary>
    ''' Chooses the wording of the cancel confirmation in OnClosing: Edit warns that changes are
    ''' lost, and any other mode warns that the item will not be created.
    ''' </summary>
    Private _mode As EvaluationMode

    Private Const _DOCKPADDING_DISTANCE As Integer = 5

    Private Const _AFFINITY_DIALOG_TITLE As String = "Affinity in Solution"
    Private Const _HEADER_STEP1 As String = " - Calibration"
    Private Const _HEADER_STEP2 As String = " - Calculated Affinity"

    Private Const _NEXT As String = "&Next >"
    Private Const _FINISH As String = "&Finish"

    ''' <summary>
    ''' Both user controls are initialised with the mode passed here, and isPublished reaches only
    ''' the calibration control; the mode later given to DoModal only affects OnClosing.
    ''' </summary>
    Public Sub New(ByVal currentEvaluationMode As EvaluationMode, ByVal isPublished As Boolean)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        _concentrationStepUserControl.Init(currentEvaluationMode, isPublished)
        _affinityStepUserControl.Init(currentEvaluationMode)
    End Sub

    ''' <summary>
    ''' Returns the form's DialogResult once the modal loop ends: OK only through Finish, Cancel
    ''' when a close is confirmed. Example title: name "X" and subText "(edit)" give "Affinity in
    ''' Solution - Calibration - X  (edit)".
    ''' </summary>
    Friend Function DoModal(ByVal parent As Form, ByVal affinityInSolutionInstance As AffinityInSolution, ByRef affinityInSolutionName As String, _
        ByVal subText As String, ByVal mode As EvaluationMode) As DialogResult

        _affinityInSolutionInstance = affinityInSolutionInstance
        _subText = subText
        _mode = mode
        Me.Icon = affinityInSolutionInstance.Icon
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = _AFFINITY_DIALOG_TITLE & _HEADER_STEP1 & " - " & _affinityInSolutionInstance.Name & "  " & _subText
        Me.ShowDialog(parent)

        Return Me.DialogResult
    End Function

    Private Sub _nextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _nextButton.Click
        Try
            ' The button caption is the page state: "&Next >" means the calibration page is
            ' showing, anything else means the affinity page, so changing _NEXT or setting the
            ' caption elsewhere changes this branch.
            If _nextButton.Text = _NEXT Then
                SetActiveUserControl(False)
                Me.Text = _AFFINITY_DIALOG_TITLE & _HEADER_STEP2 & " - " & _affinityInSolutionInstance.Name & "  " & _subText
                _nextButton.Text = _FINISH
                _affinityStepUserControl.Splitter.Focus()
                ' An invalid sample curve leaves Finish disabled, so the user can only go Back or
                ' close; Back re-enables the button.
                If Not _affinityInSolutionInstance.SampleCurve.Valid Then
                    _nextButton.Enabled = False
                    Util.EvalMessageBox(Me, _affinityInSolutionInstance.SampleCurve.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else
                ' Setting DialogResult on a modal form closes it, and OK makes OnClosing skip the
                ' confirmation.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _backButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _backButton.Click
        Try
            ' Resets the result to None so the dialog stays open while returning to the
            ' calibration page.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            SetActiveUserControl(True)
            Me.Text = _AFFINITY_DIALOG_TITLE & _HEADER_STEP1 & " - " & _affinityInSolutionInstance.Name & "  " & _subText
            _nextButton.Text = _NEXT
            ' Re-enables Next regardless of the calibration selections; SetStatusOfNextButton is
            ' what ties the button to them.
            _nextButton.Enabled = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Starts closing the modal dialog; OnClosing then asks for confirmation and may keep
            ' it open.
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Set the dialog title
    ''' </summary>
    Public Sub UpdateWindowName()
        ' Does nothing before DoModal has supplied the item; the page is read from which control
        ' is visible.
        If Not _affinityInSolutionInstance Is Nothing Then
            If _affinityStepUserControl.Visible Then
                Me.Text = _AFFINITY_DIALOG_TITLE & _HEADER_STEP2 & " - " & _affinityInSolutionInstance.Name
            Else
                Me.Text = _AFFINITY_DIALOG_TITLE & _HEADER_STEP1 & " - " & _affinityInSolutionInstance.Name
            End If
        End If
    End Sub

    Public Sub SetStatusOfNextButton()

        ' Next is enabled only when the calibration curve combo has non-blank text and a sample is
        ' selected; for example, text "  " trims to empty and disables it.
        If _concentrationStepUserControl.CalibrationCurveComboBox.Text.Trim <> "" And _concentrationStepUserControl.SampleComboIsSomethingSelected Then
            _nextButton.Enabled = True
        Else
            _nextButton.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' This function activates the corresponding active user control
    ''' </summary>
    ''' <param name="activateConcentrationUserControl"></param>
    ''' <remarks>This function is called when the wizard switches pages.</remarks>
    Friend Sub SetActiveUserControl(ByVal activateConcentrationUserControl As Boolean)

        ' Only the control being shown is set to fill; the other keeps its last Dock but is
        ' hidden.
        If activateConcentrationUserControl Then
            _concentrationStepUserControl.Dock = DockStyle.Fill
        Else
            _affinityStepUserControl.Dock = DockStyle.Fill
        End If

        _concentrationStepUserControl.Visible = activateConcentrationUserControl
        _affinityStepUserControl.Visible = Not activateConcentrationUserControl
        ' Back is available only on the affinity page.
        _backButton.Enabled = Not activateConcentrationUserControl

        ' Redraws the affinity chart after every switch, including when its control is being
        ' hidden.
        _affinityStepUserControl.Chart.Refresh()

    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' The help topic follows the visible page.
            If _affinityStepUserControl.Visible Then
                AffinityInSolution.ShowHelpTopic(Me, HelpTopic.Affinity)
            Else
                AffinityInSolution.ShowHelpTopic(Me, HelpTopic.Calibration)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' A Finish result closes without asking; every other close, such as the Close button or
        ' the window's close box, asks first.
        If Me.DialogResult = DialogResult.OK Then
            e.Cancel = False
        Else
            Dim q As String
            If _mode = EvaluationMode.Edit Then
                q = "Do you really want to cancel? Any changes you have made will be lost."
            Else
                q = "Do you really want to cancel? The evaluation item will not be created."
            End If

            Dim dlgResult As DialogResult = Util.EvalMessageBox(q, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' Yes forces Cancel as the result so DoModal returns Cancel; No sets e.Cancel to keep
            ' the wizard open on its current page.
            If dlgResult = DialogResult.Yes Then
                Me.DialogResult = DialogResult.Cancel
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End If

        MyBase.OnClosing(e)
    End Sub
End Class
