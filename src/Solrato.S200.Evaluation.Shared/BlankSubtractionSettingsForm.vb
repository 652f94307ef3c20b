' Shows a modal dialog for switching blank subtraction on or off, choosing the blank sample and
' choosing the subtraction mode, all seeded from the BlankSubtraction object given to the
' constructor. The constructor fills both combo boxes and copies IsActive into the checkbox and
' the enabled state of the combos. DoModal shows the dialog and, only after OK and an accepted
' optional confirmation, hands the checkbox state and sample text back through its ByRef
' arguments. The OK handler refuses to close while subtraction is on without a real sample. A mode
' change is written into the shared BlankSubtraction object at once, so Cancel does not undo it.
Imports Solrato.ExceptionManagement
Imports Solrato.Help

Public Class BlankSubtractionSettingsForm
    Private _blankSubtraction As BlankSubtraction

    Public Sub New(ByVal blankSub As BlankSubtraction)
        InitializeComponent()
        _blankSubtraction = blankSub
        ' With no blanks, this placeholder text becomes the only item, so SelectedIndex 0 below
        ' always has something to select; the OK handler compares against the same literal, so the
        ' two strings must stay identical.
        If _blankSubtraction.BlankSamples.Count > 0 Then
            _blankNameComboBox.Items.AddRange(_blankSubtraction.BlankSamples.ToArray)
        Else
            _blankNameComboBox.Items.Add("The file does not contain any blanks")
        End If
        _blankNameComboBox.SelectedIndex = 0
        ' If there was a previous blank sample, dont start with the first blank, that wouldn't not make sense since
        ' it is probably not there any more when we implement rename blanks.
        If _blankSubtraction.BlankSample <> "" AndAlso _blankSubtraction.BlankSamples.Contains(_blankSubtraction.BlankSample) Then
            _blankNameComboBox.SelectedItem = _blankSubtraction.BlankSample
        End If
        _blankSubtractionModeComboBox.Items.AddRange(_blankSubtraction.BlankSubtractionModes.ToArray)
        ' Setting SelectedItem raises SelectedIndexChanged, which passes this display text back
        ' into SetBlankSubtractionMode.
        _blankSubtractionModeComboBox.SelectedItem = BlankSubtraction.GetBlankSubtractionDisplayName(_blankSubtraction.BlankSubtractionMode)
        _useBlankSubtractionCheckBox.Checked = _blankSubtraction.IsActive
        ' Set explicitly because assigning Checked raises CheckedChanged only when the value
        ' changes, and the checkbox starts unchecked, so an inactive setting would never reach the
        ' handler.
        _blankNameComboBox.Enabled = _blankSubtraction.IsActive
        _blankSubtractionModeComboBox.Enabled = _blankSubtraction.IsActive
    End Sub

    Friend Function DoModal(ByVal parentForm As Form, ByVal icon As System.Drawing.Icon, _
                ByRef isActive As Boolean, ByRef selectedSample As String, ByVal acceptQuestion As String) As DialogResult
        Me.Icon = icon
        ' Re-synced from IsActive on every show, so a checkbox edit from an earlier cancelled
        ' showing does not carry over.
        _useBlankSubtractionCheckBox.Checked = _blankSubtraction.IsActive
        Me.ShowDialog(parentForm)
        If Me.DialogResult = DialogResult.OK Then
            ' An empty question skips confirmation; answering No returns Cancel and leaves both
            ' ByRef arguments unchanged.
            If acceptQuestion <> "" Then
                Dim result As DialogResult = Util.EvalMessageBox(acceptQuestion, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = System.Windows.Forms.DialogResult.No Then
                    Return System.Windows.Forms.DialogResult.Cancel
                End If
            End If
            isActive = _useBlankSubtractionCheckBox.Checked
            ' Text is returned as it stands, so with subtraction off and no blanks the placeholder
            ' string comes back as the sample.
            selectedSample = _blankNameComboBox.Text
        End If
        ' On Cancel or a closed window the ByRef arguments keep the caller's values.
        Return Me.DialogResult
    End Function

    Private Sub _useBlankSubtractionCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _useBlankSubtractionCheckBox.CheckedChanged
        Try
            If _useBlankSubtractionCheckBox.Checked = True Then
                _blankNameComboBox.Enabled = True
                _blankSubtractionModeComboBox.Enabled = True
            Else
                _blankNameComboBox.Enabled = False
                _blankSubtractionModeComboBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub OnokButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' Both checks apply only while the checkbox is on; with it off, any sample text is
            ' accepted.
            If _useBlankSubtractionCheckBox.Checked AndAlso _blankNameComboBox.Text = "" Then
                Util.EvalMessageBox("Please select a sample to use or turn off Blank subtraction", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf _useBlankSubtractionCheckBox.Checked AndAlso _blankNameComboBox.Text = "The file does not contain any blanks" Then
                Util.EvalMessageBox("No blanks are available for current data set, please turn off blank subtraction.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _algorithmComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _blankSubtractionModeComboBox.SelectedIndexChanged
        Try
            _blankSubtraction.SetBlankSubtractionMode(_blankSubtractionModeComboBox.Text)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' The help topic is opened against the owning form rather than this dialog.
            HelpManager.Instance.ShowHelp(Me.Owner, HelpNavigator.Topic, "Shared_BlankSubtraction")
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
