' Asks the user for the kind and name of a new reactant and builds the matching AnalyteItem,
' LigandItem or ComplexItem. DoModal stores the names already taken, fills the type list and shows
' the form. The OK handler checks the name and closes the form with OK only when every check
' passes. DoModal then creates the reactant from the chosen type.
Imports System.Collections.Specialized
Imports Solrato.S200.Evaluation.Shared

''' <summary>
''' a small dialog to define new reactants
''' </summary>
Friend Class NewReactantDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' These hold the names already used by reactants and parameters, set by DoModal before the
    ''' form is shown and read by the OK handler; lookups use the upper-cased name, so they match
    ''' only entries held in upper case.
    ''' </summary>
    Private _usedReactantNames As StringCollection
    Private _usedParameterNames As StringCollection

    Private Const _ANALYTE As String = "Analyte"
    Private Const _LIGAND As String = "Ligand"
    Private Const _COMPLEX As String = "Complex"
    ''' <summary>
    ''' The length is measured after trimming, so a six-letter name such as "Ligand" passes and
    ''' "Analyte1" does not.
    ''' </summary>
    Private Const _MAX_NAME_LENGTH As Integer = 6

    ''' <summary>
    ''' newReactant is assigned only when the dialog ends with OK; on cancel it keeps whatever the
    ''' caller passed in.
    ''' </summary>
    Friend Function DoModal(ByVal parent As Form, ByRef newReactant As ReactantItem, ByVal usedReactantNames As StringCollection, ByVal usedParameterNames As StringCollection) As DialogResult
        _usedReactantNames = usedReactantNames
        _usedParameterNames = usedParameterNames

        Me.Text = "New Reactant"
        Me.Icon = parent.Icon
        Me.StartPosition = FormStartPosition.CenterParent
        Me._typeComboBox.Items.AddRange(New String() {_ANALYTE, _LIGAND, _COMPLEX})
        ' Analyte is preselected, so the Select Case below always finds a chosen item.
        _typeComboBox.SelectedIndex = 0

        If Me.ShowDialog(parent) = DialogResult.OK Then
            ' The combo box text picks the subclass, and the name is trimmed the same way the OK
            ' handler checked it.
            Select Case Me._typeComboBox.SelectedItem.ToString
                Case _ANALYTE
                    newReactant = New AnalyteItem(_nameTextBox.Text.Trim)
                Case _LIGAND
                    newReactant = New LigandItem(_nameTextBox.Text.Trim)
                Case _COMPLEX
                    newReactant = New ComplexItem(_nameTextBox.Text.Trim)
            End Select
            Return DialogResult.OK
        Else
            Return DialogResult.Cancel
        End If
    End Function

    Private Sub _okButton_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles _okButton.Click
        Try
            Dim sName As String = _nameTextBox.Text.Trim
            ' The checks run in order and stop at the first failure, so an empty name never
            ' reaches IsVarName, which would accept it.
            If sName.Length = 0 Then
                Util.EvalMessageBox("Missing reactant name.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf sName.Length > _MAX_NAME_LENGTH Then
                Util.EvalMessageBox("Reactant name too long.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Not ModelEditHelp.IsVarName(sName) Then
                Util.EvalMessageBox("Not a valid reactant name", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf _usedReactantNames.IndexOf(sName.ToUpper) >= 0 Then
                Util.EvalMessageBox("The name '" & sName & "' is already used, each" & vbCrLf & "reactant must have a unique name.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf _usedParameterNames.IndexOf(sName.ToUpper) >= 0 Then
                Util.EvalMessageBox("The name '" & sName & "' is used as a parameter name," & vbCrLf & "each reactant must have a unique name.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Setting DialogResult closes the modal form, and Exit Sub skips the refocusing
                ' below.
                DialogResult = DialogResult.OK
                Exit Sub
            End If
            ' Every failed check falls through to here, selecting the rejected text so the user
            ' can retype it.
            _nameTextBox.SelectAll()
            _nameTextBox.Focus()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles _helpButton.Click

        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.NewReactant)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
