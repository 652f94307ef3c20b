' A modal dialog that asks for a folder name and, on OK, builds a new Project from it. DoModal
' creates and shows the form, then hands the project back only when the dialog ends with OK. The
' OK handler runs Verify first and sets the form's DialogResult to OK only once the Project
' exists. The help topic is shown each time the form is activated and again from the help button.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.DatabaseInterface
Imports Solrato.Windows.Forms
Public Class CreateFolderDialogBox
    Inherits CloseableBaseForm

    Private _project As Project = Nothing

    ''' <summary>
    ''' Private, so the dialog can only be created and shown through DoModal.
    ''' </summary>
    Private Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' The project argument is ByRef and is left untouched unless the user confirms with OK. The
    ''' Using block disposes the form after its result has been read.
    ''' </summary>
    Public Shared Function DoModal(ByVal parent As Form, ByRef project As Project) As DialogResult

        Using newUserDialogBox As New CreateFolderDialogBox()

        If newUserDialogBox.ShowDialog(parent) = DialogResult.OK Then
            project = newUserDialogBox._project
        End If

        Return newUserDialogBox.DialogResult
        End Using
    End Function

    Private Function Verify() As Boolean

        ' The trimmed name is written back to the text box, so the Project constructor below
        ' receives it without surrounding whitespace.
        _projectNameTextBox.Text = _projectNameTextBox.Text.Trim()

        Select Case _projectNameTextBox.Text
            Case ""
                MessageBox.Show("Missing folder name", "Solrato X100", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                _projectNameTextBox.Focus()
                Return False
            Case Else
                ' Only length is checked: a name of exactly 70 characters passes, and 71 or more
                ' is rejected.
                If _projectNameTextBox.Text.Length > 70 Then

                    MessageBox.Show("folder name to long", "Solrato X100", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    _projectNameTextBox.Focus()
                    Return False
                End If
        End Select

        Return True
    End Function

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Try
            If Not Verify() Then Exit Sub

            _project = New Project(_projectNameTextBox.Text, "")

            Me.DialogResult = DialogResult.OK
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    Private Sub CreateFolderDialogBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            ' This uses the same help topic as the help button, but passes False as the last
            ' argument instead of True.
            ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_NewFolder", False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_NewFolder", True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
