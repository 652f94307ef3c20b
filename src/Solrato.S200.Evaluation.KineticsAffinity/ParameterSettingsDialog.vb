' Shows a modal editor for one template parameter and, on OK, replaces the caller's parameter with
' a newly built one. DoModal stores the mode first, because InitControls, Verify and the
' result-building code all branch on it to pick the kinetics or affinity initial-value combo.
' Controls are filled from the incoming parameter. The OK click runs Verify and sets DialogResult
' only when the name and initial value pass; ShowDialog then returns to DoModal, which reads the
' controls back. While the dialog is open, the radio-button and fit-type handlers keep the inputs
' consistent.
Imports Solrato.Windows.Forms
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Math

Friend Class ParameterSettingsDialog

#Region "Private Member Variables"

    ''' <summary>
    ''' Set by DoModal before InitControls runs; InitControls, Verify and the OK branch of DoModal
    ''' all read it, and each handles only Kinetics and Affinity.
    ''' </summary>
    Private _mode As KineticsAffinityMode
    ''' <summary>
    ''' Upper limit passed to IsNameValid when checking the parameter name.
    ''' </summary>
    Private Const _MAX_NAME_LENGTH As Integer = 6

#End Region

#Region "Constructor"

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' parameter is ByRef: on OK it is replaced by a new TemplateParameterItem built from the
    ''' controls. On any other result it is left untouched and Cancel is returned, however the
    ''' dialog was closed.
    ''' </summary>
    Friend Function DoModal(ByVal parent As Form, _
                            ByRef parameter As TemplateParameterItem, _
                            ByVal mode As KineticsAffinityMode) As DialogResult

        Me._mode = mode
        Me.Text = "Parameter Settings"
        Me.Icon = parent.Icon
        Me.StartPosition = FormStartPosition.CenterParent

        'Initialize controls and set starting values
       
        InitControls()
        ' InitControls must run before these assignments, since setting SelectedItem only takes
        ' effect for values already in the freshly filled combo lists.
        _nameTextBox.Text = parameter.Name
        ' Selecting the fit also raises the fit-type handler, which may disable the negative-value
        ' checkbox.
        _defaultTypeCombo.SelectedItem = parameter.FitAsString

        Select Case Me._mode
            Case KineticsAffinityMode.Kinetics
                _kineticsInitialValueCombo.Text = parameter.StartValueExpression
            Case KineticsAffinityMode.Affinity
                _affinityInitialValueCombo.Text = parameter.StartValueExpression
        End Select

        _attachToCombo.SelectedItem = parameter.MapToAsString

        _allowNegativeCheckBox.Checked = parameter.AllowNegativeValue

        _descriptionTextBox.Text = parameter.description

        'Set the radiobutton state
        If parameter.MapTo = PrmMapTo.Nada Then
            ' Nada means the parameter is not attached, so the value radio is used; checking
            ' either radio runs the shared handler that enables one input and clears the other.
            _valueRadioButton.Checked = True
        Else
            _attachToRadioButton.Checked = True
        End If

        'Launch the dialog
        If Me.ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            ' Converts the displayed fit name back with the same translation that filled the
            ' combo, so the round trip stays within the three listed fits.
            Dim newFit As ParameterFit = ParameterFitTranslation.StringToFit(_defaultTypeCombo.SelectedItem.ToString())
            Dim newAllowNegativeValue As Boolean = Not _allowNegativeCheckBox.Checked

            Select Case Me._mode
                Case KineticsAffinityMode.Kinetics
                    ' The radio handler clears the attach-to selection whenever the value radio is
                    ' chosen, so -1 here means the value option and the initial-value overload is
                    ' used; otherwise the parameter is built with the chosen map-to target.
                    If _attachToCombo.SelectedIndex = -1 Then
                        parameter = New TemplateParameterItem(_nameTextBox.Text.Trim, newFit, newAllowNegativeValue, _kineticsInitialValueCombo.Text.Trim, PrmFormat.Unknown, "", PrmInjection.Always, True)
                    Else
                        parameter = New TemplateParameterItem(_nameTextBox.Text.Trim, newFit, newAllowNegativeValue, StringToMapTo(_attachToCombo.SelectedItem.ToString), PrmFormat.Unknown, "", PrmInjection.Always)
                    End If
                Case KineticsAffinityMode.Affinity
                    ' Affinity has no attach-to choice in this branch, so it always uses the
                    ' initial-value overload.
                    parameter = New TemplateParameterItem(_nameTextBox.Text.Trim, newFit, newAllowNegativeValue, _affinityInitialValueCombo.Text.Trim, PrmFormat.Unknown, "", PrmInjection.Always, True)
            End Select

            ' Description is set after construction because none of the constructor calls take it.
            parameter.description = _descriptionTextBox.Text.Trim()
            Return System.Windows.Forms.DialogResult.OK
        Else
            Return System.Windows.Forms.DialogResult.Cancel
        End If

    End Function

#End Region

#Region "Private Interface"

    ''' <summary>
    ''' Clears each combo before refilling it so repeated calls do not duplicate items, then shows
    ''' only the initial-value controls for the current mode and sizes the form to fit them.
    ''' </summary>
    Private Sub InitControls()
        Dim initialCombo As ComboBox = Nothing

        _defaultTypeCombo.Items.Clear()
        _defaultTypeCombo.Items.Add(ParameterFitTranslation.FitToString(ParameterFit.Unknown))
        _defaultTypeCombo.Items.Add(ParameterFitTranslation.FitToString(ParameterFit.Lin))
        _defaultTypeCombo.Items.Add(ParameterFitTranslation.FitToString(ParameterFit.Log))

        Select Case Me._mode
            Case KineticsAffinityMode.Kinetics
                initialCombo = _kineticsInitialValueCombo

            Case KineticsAffinityMode.Affinity
                initialCombo = _affinityInitialValueCombo
        End Select

        ' The same eleven expressions go into whichever combo belongs to the mode; initialCombo is
        ' only assigned for Kinetics and Affinity.
        initialCombo.Items.Clear()
        initialCombo.Items.Add("XMin")
        initialCombo.Items.Add("XMax")
        initialCombo.Items.Add("YMin")
        initialCombo.Items.Add("YMax")
        initialCombo.Items.Add("XMedian")
        initialCombo.Items.Add("YMedian")
        initialCombo.Items.Add("YAverage")
        initialCombo.Items.Add("XAtYMin")
        initialCombo.Items.Add("XAtYMax")
        initialCombo.Items.Add("YAtXMin")
        initialCombo.Items.Add("YAtXMax")

        _attachToCombo.Items.Clear()

        Dim maptoValue As PrmMapTo
        ' Nada is left out because the unattached case is expressed by the value radio button
        ' instead of a list entry.
        For Each maptoValue In System.Enum.GetValues(GetType(PrmMapTo))
            If maptoValue <> PrmMapTo.Nada Then
                _attachToCombo.Items.Add(MapToToString(maptoValue))
            End If
        Next

        ' Layout is suspended while visibility and height change together; kinetics gets 330
        ' pixels and affinity 285 to fit the group box or panel that is shown.
        Me.SuspendLayout()

        Select Case Me._mode
            Case KineticsAffinityMode.Kinetics
                _affinityInitialValuePanel.Visible = False
                _kineticsInitialValueGroupBox.Visible = True
                Me.Height = 330
            Case KineticsAffinityMode.Affinity
                _affinityInitialValuePanel.Visible = True
                _kineticsInitialValueGroupBox.Visible = False
                Me.Height = 285
        End Select

        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Returns False after focusing the offending control, so the OK click leaves the dialog open;
    ''' checks run in order and the first failure stops the rest.
    ''' </summary>
    Private Function Verify() As Boolean
        Dim initialCombo As ComboBox = Nothing

        ' Writing the trimmed name back means the name saved by DoModal is exactly the one checked
        ' here.
        _nameTextBox.Text = _nameTextBox.Text.Trim()

        'Verify name
        If IsNameValid("Name", _nameTextBox.Text.Trim(), _MAX_NAME_LENGTH) = False Then
            _nameTextBox.SelectAll()
            _nameTextBox.Focus()
            Return False
        End If

        'Make sure the name only consists of alphanumeric characters and starts with a letter
        Dim nameIsOk As Boolean = True
        ' nameIsOk is True only for the first character, which must be a letter; the flag then
        ' flips and later characters may be letters, digits or underscores. For "k1_a" all pass,
        ' for "1ka" the first check fails, and for "k-a" the '-' fails.
        For Each c As Char In _nameTextBox.Text.ToCharArray
            If nameIsOk Then
                If Char.IsLetter(c) = False Then
                    _nameTextBox.SelectionStart = 0
                    _nameTextBox.SelectionLength = 1
                    _nameTextBox.Focus()
                    EvalMessageBox("The name must begin with a letter.", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                Else
                    nameIsOk = False
                End If
            Else
                If Not (Char.IsLetterOrDigit(c) Or c = "_") Then
                    ' IndexOf finds the first occurrence of c, which is this character because
                    ' every earlier one already passed.
                    _nameTextBox.SelectionStart = _nameTextBox.Text.IndexOf(c)
                    _nameTextBox.SelectionLength = 1
                    _nameTextBox.Focus()
                    EvalMessageBox("The name must not contain the character '<VAR>'.".Replace("<VAR>", CStr(c)), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If
        Next

        Select Case Me._mode
            Case KineticsAffinityMode.Kinetics
                initialCombo = _kineticsInitialValueCombo
            Case KineticsAffinityMode.Affinity
                initialCombo = _affinityInitialValueCombo
        End Select

        'Verify initial value
        Dim initialValue As String = initialCombo.Text.Trim
        'Only a syntax test is done on the curve choicebox
        If Not initialValue = "" Then
            ' An empty initial value skips the syntax check, which is what the kinetics attach-to
            ' case produces after the radio handler clears the text.
            If Not CurveMathUtil.CurveCalcCharSyntaxCheck(initialValue) Then
                EvalMessageBox("Invalid initial value", MessageBoxButtons.OK, MessageBoxIcon.Error)
                initialCombo.SelectAll()
                initialCombo.Focus()
                Return False
            End If
        End If

        ' If we get this far everything is okay
        Return True
    End Function

#End Region

#Region "Buttons"

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Errors from showing help are reported through the exception manager rather than
            ' escaping the event handler.
            KineticsAffinity.ShowHelpTopic(Me, HelpTopic.AddEditParameter)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' Setting DialogResult closes the modal dialog and makes ShowDialog in DoModal return;
            ' on a failed check it is not set here, so editing continues.
            If Verify() = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radio buttons; a switch also raises the event for the button being unchecked,
    ''' and that call exits early so the update runs once per switch.
    ''' </summary>
    Private Sub _valueRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _valueRadioButton.CheckedChanged, _attachToRadioButton.CheckedChanged
        Try
            If CType(sender, RadioButton).Checked = False Then
                Exit Sub
            End If

            _kineticsInitialValueCombo.Enabled = _valueRadioButton.Checked
            _attachToCombo.Enabled = _attachToRadioButton.Checked

            ' Clearing the unused input keeps DoModal's SelectedIndex test and Verify's
            ' empty-value rule in step with the chosen option.
            If _kineticsInitialValueCombo.Enabled = False Then
                _kineticsInitialValueCombo.Text = ""
            End If

            If _attachToCombo.Enabled = False Then
                _attachToCombo.SelectedIndex = -1 'de-select
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _defaultTypeCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _defaultTypeCombo.SelectedIndexChanged
        Try
            ' The Unknown fit forces the negative-value checkbox off and disables it; other fits
            ' only re-enable it and keep its current state.
            If _defaultTypeCombo.SelectedItem.ToString() = ParameterFitTranslation.FitToString(ParameterFit.Unknown) Then
                'Disable negative checkbox
                _allowNegativeCheckBox.Checked = False
                _allowNegativeCheckBox.Enabled = False
            Else
                'Enable negative checkbox
                _allowNegativeCheckBox.Enabled = True
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
