Namespace Designer

    ''' <summary>
    ''' Lets the user pick an empty portrait or landscape layout to start a report section from.
    ''' </summary>
    Friend Class EmptyTemplateDialogBox
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The two templates differ only in the Orientation value, 1 for portrait and 2 for
        ''' landscape. GetPageOrientationFromLstFile in Global reads this key back and treats a
        ''' value starting with "2" as landscape. Each template ends with CRLF, so the key sits on a
        ''' complete line.
        ''' </summary>
        Private Const PORTRAIT_TEMPLATE As String = "[Layout]" & vbCrLf & "PaperFormat.Orientation=1" & vbCrLf
        Private Const LANDSCAPE_TEMPLATE As String = "[Layout]" & vbCrLf & "PaperFormat.Orientation=2" & vbCrLf

        Private _portraitRadioButton As New RadioButton
        Private _landscapeRadioButton As New RadioButton
        Private _okButton As New Button
        Private _cancelButton As New Button

        Public Sub New()
            MyBase.New()
            _portraitRadioButton.SetBounds(16, 12, 200, 20)
            _portraitRadioButton.Text = "&Portrait"
            ' Portrait starts checked, so one option is always selected. The two radio buttons
            ' share the form as their container, so they act as one group.
            _portraitRadioButton.Checked = True
            _landscapeRadioButton.SetBounds(16, 36, 200, 20)
            _landscapeRadioButton.Text = "&Landscape"
            _okButton.SetBounds(64, 68, 75, 23)
            _okButton.Text = "OK"
            ' Each button has a DialogResult, so a click closes the modal dialog with that result
            ' without a Click handler.
            _okButton.DialogResult = DialogResult.OK
            _cancelButton.SetBounds(148, 68, 75, 23)
            _cancelButton.Text = "Cancel"
            _cancelButton.DialogResult = DialogResult.Cancel
            Me.Controls.AddRange(New Control() {_portraitRadioButton, _landscapeRadioButton, _okButton, _cancelButton})
            ' Enter presses OK and Esc presses Cancel.
            Me.AcceptButton = _okButton
            Me.CancelButton = _cancelButton
            Me.ClientSize = New Size(236, 102)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.Text = "Empty Template"
        End Sub

        ''' <summary>
        ''' On OK, template gets the layout text of the chosen empty template; on Cancel it stays as
        ''' passed in.
        ''' </summary>
        Friend Function DoModal(ByVal parent As Form, ByRef template As String) As DialogResult
            ' CenterParent takes effect because the dialog is shown with parent as owner. parent
            ' must not be Nothing, since its Icon is read directly.
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Icon = parent.Icon
            If Me.ShowDialog(parent) = DialogResult.OK Then
                ' IIf evaluates both branches and returns Object, hence the ToString. Both
                ' branches are constants, so evaluating both has no side effect.
                template = IIf(_landscapeRadioButton.Checked, LANDSCAPE_TEMPLATE, PORTRAIT_TEMPLATE).ToString
            End If
            ' Closing the window with its close box also yields Cancel, so template is only
            ' assigned on an explicit OK.
            Return Me.DialogResult
        End Function

    End Class

End Namespace
