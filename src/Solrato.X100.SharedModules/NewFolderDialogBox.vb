' Asks for a folder name and creates that folder inside a given working folder, showing each
' problem in a message box while the dialog stays open. Callers must use the shared DoModal, since
' the constructor is private. The OK handler checks the name, creates the folder, and only on
' success sets DialogResult to OK. That closes the dialog and lets DoModal return the trimmed
' name.
Imports Solrato.Windows.Forms
Imports System.Security
Imports System.Security.Permissions
Imports System.IO


Public Class NewFolderDialogBox

#Region " Error messages "

    Private Const MESSAGE_ZeroLengthName As String = _
        "Type a name for the new folder."

    Private Const MESSAGE_InvalidcharactersInPath As String = _
        "The name '{0}' is not a valid name because it contains characters that cannot be used in a folder name. Type another name that does not include the characters {1}."

    Private Const MESSAGE_FolderNameToLong As String = _
        "The folder name you specified is too long. Specify a different folder name."

    Private Const MESSAGE_FolderAlreadeExists As String = _
        "A folder named '{0}' already exists. Type another name for the folder."

    Private Const MESSAGE_DefaultCreateErrorMessage As String = _
       "Cannot create '{0}'. Make sure that the disk is not full or write proctected."

    Private Const MESSAGE_SecurityException As String = _
      "The folder '{0}' could not be created. You may not have the privileges to create a new folder in this location."

#End Region

#Region " Form variables "

    Private _workingFolder As String

#End Region

#Region " Constructors and Destructors "

    ' This class cannot be instanciated, hence the constructor is hiden away
    Private Sub New()

        ' Required for Windows Form Designer support
        InitializeComponent()

    End Sub

#End Region

#Region " Factory method "

    ''' <summary>
    ''' newFolderName is assigned only when the result is OK; otherwise the caller's variable keeps
    ''' its value. The Using block disposes the dialog after its text has been read.
    ''' </summary>
    Public Shared Function DoModal(ByVal parent As Form, ByVal workingFolder As String, ByRef newFolderName As String) As DialogResult

        ' Create instance of dialog
        Using dialog As NewFolderDialogBox = New NewFolderDialogBox()
            dialog._workingFolder = workingFolder
            dialog.StartPosition = FormStartPosition.CenterParent

            ' Start the form
            Dim result As DialogResult = dialog.ShowDialog(parent)
            If result = DialogResult.OK Then
                newFolderName = dialog._nameTextBox.Text.Trim
            End If
            Return result
        End Using

    End Function

#End Region

#Region " Event handlers "

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try

            Dim newFolderName As String = _nameTextBox.Text.Trim

            If (newFolderName.Length = 0) Then
                ' The format arguments are ignored because this message has no placeholders.
                MessageDialogBox.ShowDialog(Me, String.Format(MESSAGE_ZeroLengthName, newFolderName, "\/:*?""<>|"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If


            ' Only the characters in this list are checked here; other names that
            ' CreateSubdirectory refuses end up in one of the catches below.
            If (newFolderName.IndexOfAny("\/:*?""<>|".ToCharArray) <> -1) Then
                MessageDialogBox.ShowDialog(Me, String.Format(MESSAGE_InvalidcharactersInPath, newFolderName, "\/:*?""<>|"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If


            ' CreateSubdirectory does not fail for a folder that already exists, so without this
            ' check an existing name would be accepted as if it were new.
            If (Directory.Exists(Path.Combine(_workingFolder, newFolderName))) Then
                MessageDialogBox.ShowDialog(Me, String.Format(MESSAGE_FolderAlreadeExists, newFolderName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Try
                Dim directoryInfo As DirectoryInfo = New DirectoryInfo(_workingFolder)
                directoryInfo.CreateSubdirectory(newFolderName)

            Catch ex As System.IO.PathTooLongException
                MessageDialogBox.ShowDialog(Me, MESSAGE_FolderNameToLong, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub

            Catch ex As SecurityException
                MessageDialogBox.ShowDialog(Me, String.Format(MESSAGE_SecurityException, newFolderName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub

            Catch ex As Exception
                MessageDialogBox.ShowDialog(Me, String.Format(MESSAGE_DefaultCreateErrorMessage, newFolderName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            ' Reached only after the folder has been created; setting DialogResult closes the
            ' modal dialog.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


#End Region

End Class
