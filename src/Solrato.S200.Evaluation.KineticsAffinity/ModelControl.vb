''' <summary>
''' A control that lists a fit's models in a combo box and lets the user switch the current model,
''' edit its description or delete it. ViewMode, ModelFit and AdjustmentSettings are set from
''' outside, and then Display must be called to fill the list and enable the controls. A combo
''' change calls ModelFit.SetCurrentModel and raises SelectedIndexChanged only when the current
''' model actually changed. A deletion rebuilds the list before it raises the event. Each handler
''' catches any exception and shows it in a dialog.
''' </summary>
Friend Class ModelControl

    Public Event SelectedIndexChanged As EventHandler

    Public Property ViewMode As ScreeningViewMode
    Public Property ModelFit As ModelFit
    Public Property AdjustmentSettings As IAdjustmentSettings

    Public Sub Display()
        Dim fitAccepted As Boolean = ModelFit.FitStatus = FitStatus.Accepted
        ' Changes are allowed only in Edit mode and only while the fit is not accepted.
        Dim fitEditable As Boolean = ViewMode = ScreeningViewMode.Edit AndAlso Not fitAccepted
        _modelComboBox.BeginUpdate()
        _modelComboBox.Items.Clear()
        Dim index As Integer = 1
        For Each model As ModelBase In ModelFit.AllModelBase
            ' Entries are numbered from 1, e.g. "1. Name", "2. Name".
            _modelComboBox.Items.Add(String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "{0}. {1}", index, model.ModelName))
            If model Is ModelFit.ModelBase Then
                ' Setting SelectedIndex here also runs the combo handler. That handler's
                ' same-model check is what stops it from raising SelectedIndexChanged during a
                ' refresh.
                _modelComboBox.SelectedIndex = _modelComboBox.Items.Count - 1
                _descriptionTextBox.Text = model.FitDescription
            End If
            index += 1
        Next model
        _modelComboBox.Enabled = Not fitAccepted
        _modelComboBox.EndUpdate()
        ' Deleting is never offered for the last remaining model. With two or more models, it
        ' follows the same edit and acceptance rule as the description.
        _deleteButton.Enabled = If(ModelFit.AllModelBase.Count > 1, fitEditable, False)
        _descriptionTextBox.ReadOnly = Not fitEditable
    End Sub

    Private Sub _modelComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _modelComboBox.SelectedIndexChanged
        Try
            Dim prevModel As ModelBase = ModelFit.ModelBase
            ModelFit.SetCurrentModel(_modelComboBox.SelectedIndex)
            ' Returns early, without updating the text or raising the event, when SetCurrentModel
            ' left the same model current.
            If prevModel Is ModelFit.ModelBase Then
                Exit Sub
            End If
            _descriptionTextBox.Text = ModelFit.ModelBase.FitDescription
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _descriptionTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _descriptionTextBox.Leave
        Try
            ' The trimmed text is written back so the box shows exactly what is stored on the
            ' model.
            Dim description As String = _descriptionTextBox.Text.Trim()
            _descriptionTextBox.Text = description
            ModelFit.ModelBase.FitDescription = description
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _deleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _deleteButton.Click
        Try
            If Solrato.S200.Evaluation.[Shared].Util.EvalMessageBox("Are you sure you want to delete this fitting?",
                              MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Exit Sub
            End If
            ModelFit.DeleteModel()
            Display()
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
End Class
