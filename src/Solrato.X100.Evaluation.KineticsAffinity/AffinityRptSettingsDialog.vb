' A modal settings dialog for an affinity report: the caller passes a position, an
' injection-relative choice and a window size by reference, and DoModal loads them into the
' controls, shows the form, and on OK writes the parsed values back. The OK button runs Verify
' before setting DialogResult, so DoModal only parses input that has already been checked. The
' relative combo box is mapped from the enum to display strings and back in two Select blocks, so
' the three strings must stay identical in both places.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.Shared

Friend Class AffinityRptSettingsDialog
    Inherits Windows.Forms.CloseableBaseForm

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The ByRef arguments are changed only when the result is OK. On Cancel the caller keeps its
    ''' original values.
    ''' </summary>
    Friend Function DoModal(ByVal parent As Form, _
                            ByRef position As Integer, _
                            ByRef relative As EnumsAndHelp.RelativeToInjection, _
                            ByRef window As Integer) As DialogResult

        Me._relativeCb.Items.Clear()
        Me._relativeCb.Items.Add("after injection start")   ' Must match relativeCb.SelectedItem.ToString below
        Me._relativeCb.Items.Add("before injection stop")   ' Must match relativeCb.SelectedItem.ToString below
        Me._relativeCb.Items.Add("after injection stop")   ' Must match relativeCb.SelectedItem.ToString below

        Me._windowCb.Items.Clear()
        Me._windowCb.Items.Add("5")
        Me._windowCb.Items.Add("10")
        Me._windowCb.Items.Add("15")

        Me._positionTextBox.Text = position.ToString()
        ' An enum value other than these three leaves no item selected.
        Select Case relative
            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStart
                Me._relativeCb.SelectedItem = "after injection start"

            Case EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
                Me._relativeCb.SelectedItem = "before injection stop"

            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStop
                Me._relativeCb.SelectedItem = "after injection stop"

        End Select
        ' Setting Text instead of SelectedItem lets a stored window outside the 5/10/15 list show
        ' as it was.
        Me._windowCb.Text = window.ToString()

        Me.StartPosition = FormStartPosition.CenterParent
        Me.Icon = parent.Icon

        ' Selecting all the text lets the first keystroke replace the old position.
        _positionTextBox.SelectAll()
        _positionTextBox.Focus()
        ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.AffinityRpt, False)

        If ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            ' Verify has already accepted this text in the OK handler, so the parse is expected to
            ' succeed here.
            position = Integer.Parse(Me._positionTextBox.Text)
            Select Case Me._relativeCb.SelectedItem.ToString()
                Case "after injection start"    ' MUST match the strings added to relativeCb above
                    relative = EnumsAndHelp.RelativeToInjection.AfterInjectionStart

                Case "before injection stop"    ' MUST match the strings added to relativeCb above
                    relative = EnumsAndHelp.RelativeToInjection.BeforeInjectionStop

                Case "after injection stop"    ' MUST match the strings added to relativeCb above
                    relative = EnumsAndHelp.RelativeToInjection.AfterInjectionStop

            End Select
            ' Trim matches the parse in Verify, so " 10 " is read as 10 in both places.
            window = Integer.Parse(Me._windowCb.Text.Trim())
            Return System.Windows.Forms.DialogResult.OK
        Else
            Return System.Windows.Forms.DialogResult.Cancel
        End If
    End Function

    ' returns true if the entered values are valid
    Private Function Verify() As Boolean
        ' A non-numeric or overflowing entry throws, and the Catch reports it with the same
        ' message as a negative value. Zero passes this check, and "-3" fails it.
        Try
            If (Integer.Parse(_positionTextBox.Text, Globalization.NumberStyles.Integer) < 0) Then
                Return InvalidTime()
            End If
        Catch ex As Exception
            Return InvalidTime()
        End Try

        Try
            Dim window As Integer = Integer.Parse(Me._windowCb.Text.Trim(), Globalization.NumberStyles.Integer)
            ' Both limits are inclusive, so a value equal to either constant is accepted.
            If (window < AFFINITY_RPT_MIN_WINDOW Or window > AFFINITY_RPT_MAX_WINDOW) Then
                Return InvalidWindow()
            End If
        Catch ex As Exception
            Return InvalidWindow()
        End Try

        Return True
    End Function

    ' always returns false
    Private Function InvalidTime() As Boolean
        ' Returning False lets Verify report the error and fail in a single Return statement.
        ' Focus goes back to the field that holds the bad value.
        Util.EvalMessageBox("The time must be a positive integer.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Me._positionTextBox.SelectAll()
        Me._positionTextBox.Focus()
        Return False
    End Function

    ' always returns false
    Private Function InvalidWindow() As Boolean
        ' The placeholders are filled from the same constants Verify checks against, so the
        ' message follows any change to the limits.
        Util.EvalMessageBox( _
            "Enter an integer window value between <VAR1> and <VAR2>.".Replace("<VAR1>", AFFINITY_RPT_MIN_WINDOW.ToString()).Replace("<VAR2>", AFFINITY_RPT_MAX_WINDOW.ToString()), _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Me._windowCb.SelectAll()
        Me._windowCb.Focus()
        Return False
    End Function

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        Try
            ' Setting DialogResult closes the modal form, and ShowDialog in DoModal then returns
            ' Cancel.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Try
            If Verify() Then
                ' When Verify fails, DialogResult is left unset, so the dialog stays open for
                ' correction.
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.AffinityRpt, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class 'AffinityRptSettingsDialog
