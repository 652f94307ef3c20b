Imports Solrato.ExceptionManagement
Imports Solrato.X100.SecurityManagement

Public Class SearchKeysDialogBox
    Private Const _HELP_TOPIC As String = "Control_SetSearchKey"

    ' Don't allow construction of this object
    Private Sub New()
        ' Private so the dialog is only built through DoModal, which loads the control before
        ' showing it.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Helper functions to build and display this dialog box.
    ''' </summary>
    Public Shared Overloads Function DoModal(ByVal parent As Form, ByVal projectItemNoLob As ProjectItemNoLob) As DialogResult
        Using dialogBox As New SearchKeysDialogBox

            ' A null argument throws here, before the dialog is shown.
            dialogBox.Text = String.Format("Set Search Keys For '{0}'", projectItemNoLob.Name)
            dialogBox._searchKeysControl.EditSearchKeysForObject(projectItemNoLob)

            Return dialogBox.ShowDialog(parent)
        End Using
    End Function

    Public Shared Overloads Function DoModal(ByVal parent As Form, ByVal workflow As WorkflowNoLob) As DialogResult
        Using dialogBox As New SearchKeysDialogBox

            dialogBox.Text = String.Format("Set Search Keys For Assay Workflow '{0}'", workflow.Name)
            dialogBox._searchKeysControl.EditSearchKeysForObject(workflow)

            Return dialogBox.ShowDialog(parent)
        End Using
    End Function


    ''' <summary>
    ''' Handle the "OK" button click
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            _searchKeysControl.SubmitChanges()
            ' Setting DialogResult closes the dialog. It is set only after SubmitChanges succeeds,
            ' so on failure the error is shown and the dialog stays open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the help button Click for X100.NET help
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ProjectManager.Instance.ShowHelp(Me, _HELP_TOPIC, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the help icon click for X100.NET help
    ''' </summary>
    Private Sub SearchKeysDialogBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            ' Activated fires every time the form regains focus, not only when it is first shown,
            ' so this call repeats on each activation.
            ProjectManager.Instance.ShowHelp(Me, _HELP_TOPIC, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
