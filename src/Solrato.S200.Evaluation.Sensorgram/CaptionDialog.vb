''' <summary>
''' Asks for the chart caption: the system caption on or off, and a custom caption. The values
''' are handed back only on OK.
''' </summary>
Friend Class CaptionDialog
    Inherits Form

    Private ReadOnly _systemCaptionCB As New CheckBox With {.Text = "System caption", .Location = New Point(30, 20), .AutoSize = True}
    ''' <summary>
    ''' Always disabled, so the system caption is shown for reference only and ShowModal never
    ''' returns its text.
    ''' </summary>
    Private ReadOnly _captionTextBox As New TextBox With {.Location = New Point(50, 45), .Width = 300, .Enabled = False}
    Private ReadOnly _customCaptionCB As New CheckBox With {.Text = "Custom caption", .Location = New Point(30, 78), .AutoSize = True}
    Private ReadOnly _customCaptionTextBox As New TextBox With {.Location = New Point(50, 103), .Width = 300}
    ''' <summary>
    ''' Setting DialogResult on the buttons lets ShowDialog close with that result without a click
    ''' handler, and AcceptButton and CancelButton map Enter and Esc to them.
    ''' </summary>
    Private ReadOnly _okButton As New Button With {.Text = "&OK", .Location = New Point(212, 140), .DialogResult = DialogResult.OK}
    Private ReadOnly _cancelButton As New Button With {.Text = "Cancel", .Location = New Point(288, 140), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Caption"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(380, 175)
        Controls.AddRange(New Control() {_systemCaptionCB, _captionTextBox, _customCaptionCB, _customCaptionTextBox, _okButton, _cancelButton})
        AcceptButton = _okButton
        CancelButton = _cancelButton
        ' Keeps the custom caption box editable only while its check box is ticked.
        AddHandler _customCaptionCB.CheckedChanged, Sub() _customCaptionTextBox.Enabled = _customCaptionCB.Checked
    End Sub

    Public Sub ShowModal(ByVal parentform As Form, ByVal caption As String, ByRef showCaption As Boolean, ByRef customCaption As String, ByRef showCustomCaption As Boolean)
        _captionTextBox.Text = caption
        _systemCaptionCB.Checked = showCaption
        _customCaptionTextBox.Text = customCaption
        _customCaptionCB.Checked = showCustomCaption
        ' Needed because CheckedChanged fires only when Checked actually changes, so an already
        ' unchecked box would leave the text box enabled.
        _customCaptionTextBox.Enabled = showCustomCaption
        If ShowDialog(parentform) = DialogResult.OK Then
            showCaption = _systemCaptionCB.Checked
            ' Only these three ByRef values are written back; caption is not.
            customCaption = _customCaptionTextBox.Text
            showCustomCaption = _customCaptionCB.Checked
        End If
    End Sub

End Class
