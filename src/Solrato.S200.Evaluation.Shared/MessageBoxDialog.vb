Option Strict On
Option Explicit On

Imports Solrato.Help
Imports Solrato.ExceptionManagement

''' <summary>
''' Fixed-size dialog. OK and Cancel close it and set the returned result through their DialogResult
''' values. Help leaves it open.
''' </summary>
Public Class MessageBoxDialog

    Private _helpTopic As String
    Private _parent As Form
    ''' <summary>
    ''' Shows the message modally, with a help topic for the Help button.
    ''' </summary>
    ''' <param name="parent">Owner of this dialog</param>
    ''' <param name="windowTitle">Window Title of this dialog</param>
    ''' <param name="helpTopic">HelpTopic Key to be saved</param>
    ''' <param name="message">Message to be displayed</param>
    ''' <param name="width">width of messageBox. Default=420</param>
    ''' <param name="height">height of messageBox. Default=150</param>
    ''' <returns>The DialogResult according to the selected button</returns>
    Public Function DoModal(ByVal parent As Form, ByVal windowTitle As String, ByVal helpTopic As String, _
                            ByVal message As String, Optional ByVal width As Integer = 420, Optional ByVal height As Integer = 150) As System.Windows.Forms.DialogResult

        ' Width and height replace the designer size, and the anchored text box and buttons
        ' stretch to fit.
        Me.Text = windowTitle
        Me.Width = width
        Me.Height = height
        _parent = parent
        _helpTopic = helpTopic
        _messageTextBox.Text = message
        ShowDialog(parent)
        Return DialogResult

    End Function

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Owner is the parent passed to ShowDialog. A help failure is reported and the dialog
            ' stays open.
            HelpManager.Instance.ShowHelp(Owner, HelpNavigator.Topic, _helpTopic)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(_parent, ex)
        End Try
    End Sub
End Class
