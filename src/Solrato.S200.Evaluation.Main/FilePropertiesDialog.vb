' Shows a modal properties dialog for the current evaluation: one read-only rich-text tab per
' result file, the evaluation file properties as RTF, and an editable notebook text. DoModal
' builds the dialog, fills it from the evaluation manager, shows it, and writes the notebook back
' only when the result is OK. The dialog is disposed before the result is returned. The private
' constructor leaves DoModal as the only way to open it.
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.EvaluationManagement

Partial Friend Class FilePropertiesDialog

    Private Sub New()

        InitializeComponent()

    End Sub

    Friend Shared Function DoModal(ByVal parent As Form, ByVal evaluationManager As EvaluationManager) As DialogResult
        Dim dialog As New FilePropertiesDialog

        'Populate the tabs
        dialog.CreateResultFilePropertiesTabs(evaluationManager.GetResultFileProperties())
        dialog._evaluationFilePropertiesRTFTextBox.Rtf = evaluationManager.GetEvaluationFileProperties()
        dialog._notebookTextBox.Text = evaluationManager.EvaluationFileNotebook

        dialog.Icon = parent.Icon
        dialog.StartPosition = FormStartPosition.CenterParent
        dialog.Text = "Properties"

        Dim result As DialogResult = dialog.ShowDialog(parent)
        If result = System.Windows.Forms.DialogResult.OK Then
            evaluationManager.EvaluationFileNotebook = dialog._notebookTextBox.Text
        End If
        dialog.Dispose()

        Return result
    End Function

    Private Sub CreateResultFilePropertiesTabs(ByVal propertiesAsRTF As System.Collections.Specialized.StringCollection)
        ' Create a tab for each result file

        _tabControl.SuspendLayout()

        ' The loop counts from 1 so that i is also the tab number, while the collection is read at
        ' i - 1; three result files give "Result File 1" to "Result File 3", one file gives plain
        ' "Result File", and an empty collection adds no tabs.
        For i As Integer = 1 To propertiesAsRTF.Count
            Dim rtf As New RichTextBox
            rtf.Dock = DockStyle.Fill
            rtf.Rtf = propertiesAsRTF(i - 1)
            rtf.ReadOnly = True
            Dim page As New TabPage
            page.Controls.Add(rtf)
            If propertiesAsRTF.Count = 1 Then
                page.Text = "Result File"
            Else
                page.Text = "Result File " & i
            End If
            _tabControl.TabPages.Add(page)
        Next

        _tabControl.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Handles the cancel button; setting DialogResult on a modal form closes it and makes
    ''' ShowDialog in DoModal return that value, so the notebook text is discarded.
    ''' </summary>
    Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            Util.ShowHelpTopic(Me, Util.HelpTopic.FileProperties)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
