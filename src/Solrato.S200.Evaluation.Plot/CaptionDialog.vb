Imports System.Windows.Forms
Imports Solrato.ExceptionManagement

Public Class CaptionDialog

#Region " Fields "

    Private _caption As String
    Private _showCaption As Boolean
    Private _customCaption As String
    Private _showCustomCaption As Boolean

#End Region

#Region " Constructor "

    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Only the three ByRef flags and texts are written back, and only on OK, so Cancel leaves
    ''' the caller's values as they were. The system caption is passed ByVal and is never
    ''' returned.
    ''' </summary>
    Public Overloads Sub ShowModal(ByVal parentform As Form, ByVal caption As String, ByRef showCaption As Boolean, ByRef customCaption As String, ByRef showCustomCaption As Boolean)

        ' The dialog edits these working copies, not the caller's variables, which is what
        ' lets Cancel discard the changes.
        _caption = caption
        _showCaption = showCaption
        _customCaption = customCaption
        _showCustomCaption = showCustomCaption

        ' Init form view with current settings values
        Me.Initialize()

        ' Asks user to set main plot caption
        Me.ShowDialog(parentform)

        ' Set new caption settings only if user clicks OK
        If DialogResult = DialogResult.OK Then
            ' The custom text is the value saved at the text box's last loss of focus, not
            ' read from the box here.
            showCaption = _showCaption
            customCaption = _customCaption
            showCustomCaption = _showCustomCaption
        End If

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Call this before ShowDialog. Setting Checked raises the CheckedChanged handlers, which
    ''' store back the same values into the fields.
    ''' </summary>
    Private Sub Initialize()

        ' Disable main caption, since this one should never be changed in this dialog
        _captionTextBox.Text = _caption
        ' Shown read-only because ShowModal never hands an edited system caption back.
        _captionTextBox.Enabled = False

        If _showCaption = True Then
            _systemCaptionCB.Checked = True
        Else
            _systemCaptionCB.Checked = False
        End If

        _customCaptionTextBox.Text = _customCaption
        If _showCustomCaption = True Then
            _customCaptionCB.Checked = True
            _customCaptionTextBox.Enabled = True
        Else
            _customCaptionCB.Checked = False
            _customCaptionTextBox.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' ShowModal reads this DialogResult after ShowDialog returns to decide whether to copy the
    ''' settings back.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _OK_Button.Click, _OK_Button.Click
        Try

            Me.DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' All uncaught exceptions should be handled by Exception manager
            ExceptionManager.Instance.ShowDialog(Owner, ex)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancel_Button.Click, _cancel_Button.Click
        Try

            Me.DialogResult = DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            ' All uncaught exceptions should be handled by Exception manager
            ExceptionManager.Instance.ShowDialog(Owner, ex)
        End Try
    End Sub

    Private Sub _customCaptionCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _customCaptionCB.CheckedChanged
        Try

            ' If checkbox is checked, also enable custom caption text box, else disable
            If _customCaptionCB.Checked = True Then
                _customCaptionTextBox.Enabled = True
                ' Unchecking only disables the box; the typed text is kept and still returned.
                _showCustomCaption = True
            Else
                _customCaptionTextBox.Enabled = False
                _showCustomCaption = False
            End If

        Catch ex As Exception
            ' All uncaught exceptions should be handled by Exception manager
            ExceptionManager.Instance.ShowDialog(Owner, ex)
        End Try
    End Sub

    Private Sub _systemCaptionCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _systemCaptionCB.CheckedChanged
        Try
            _showCaption = _systemCaptionCB.Checked

        Catch ex As Exception
            ' All uncaught exceptions should be handled by Exception manager
            ExceptionManager.Instance.ShowDialog(Owner, ex)
        End Try
    End Sub

    Private Sub _customCaptionTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _customCaptionTextBox.LostFocus
        Try
            ' Copied only when the box loses focus, so this handler is the sole place the
            ' custom text reaches the field.
            _customCaption = _customCaptionTextBox.Text

        Catch ex As Exception
            ' All uncaught exceptions should be handled by Exception manager
            ExceptionManager.Instance.ShowDialog(Owner, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            Plot.ShowHelpTopic(Me, HelpTopic.ChartCaption)

        Catch ex As Exception
            ' All uncaught exceptions should be handled by Exception manager
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
