' Shows a modal editor for a CutOff's level and number of standard deviations, and writes each
' edit straight into the CutOff it was given when a text box loses focus. DoModal stores the
' CutOff and number format, fills both boxes through Initialize, then shows the form. Two string
' fields cache the last formatted text of each box, so a value is pushed only when its formatted
' form really changes. In Automatic mode the CutOff recomputes the other quantity, and the handler
' copies it back into the other box.
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.ExceptionManagement
Imports System.Globalization

Public Class CutOffSettingsDialog
    Private _cutOff As CutOff
    Private _numericalFormat As String
    Private _level As String
    Private _noStDev As String


    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' _cutOff and _numericalFormat must be assigned before Initialize, because Initialize reads
    ''' the cut-off and formats both values with that format string.
    ''' </summary>
    Public Overloads Function DoModal(ByVal parent As System.Windows.Forms.Form, ByVal cutOff As CutOff, ByVal numericalFormat As String) As System.Windows.Forms.DialogResult

        _cutOff = cutOff
        _numericalFormat = numericalFormat

        Icon = parent.Icon
        StartPosition = FormStartPosition.CenterParent
        Initialize(_cutOff.CutOffMode)
        _modalFormFooterControl.HelpTopic = HelpTopic.CutOffSettings
        DialogResult = ShowDialog(parent)
        Return DialogResult

    End Function

    ''' <summary>
    ''' Initialize the dialog.
    ''' </summary>
    ''' <remarks>The NrOfStDev is projected to _noStDevTextBox.Text. If _cutOff.NrOfStDev equals Double.NaN or the mode is Manual then the text property is set to "NA"</remarks>
    Private Sub Initialize(ByVal cutOffMode As CutOffMode)
        ' When the count is NaN or the mode is Manual, the box is disabled and _noStDev is never
        ' cached, so the level box is the only way to edit.
        If _cutOff.NrOfStDev.Equals(Double.NaN) OrElse cutOffMode = CutOffMode.Manual Then
            _noStDevTextBox.Enabled = False
            _noStDevTextBox.Text = "NA"
        Else
            _noStDevTextBox.Text = _cutOff.NrOfStDev.ToString(_numericalFormat, CultureInfo.CurrentCulture)
            _noStDevTextBox.Select()
            _noStDevTextBox.SelectionStart = 0
            _noStDevTextBox.SelectionLength = _noStDevTextBox.Text.Length
            ' The cached text is the formatted value. With format "0.00", typing 3.001 formats to
            ' "3.00", matches the cache and leaves the CutOff untouched.
            _noStDev = _noStDevTextBox.Text
        End If
        If _cutOff.Level.Equals(Double.NaN) Then
            _levelTextBox.Text = "NA"
        Else
            _levelTextBox.Text = _cutOff.Level.ToString(_numericalFormat, CultureInfo.CurrentCulture)
        End If

        ' The level box is selected last, so it takes the initial focus. If the level is NaN, "NA"
        ' is cached, and any number parsed later differs from it.
        _levelTextBox.Select()
        _levelTextBox.SelectionStart = 0
        _levelTextBox.SelectionLength = _levelTextBox.Text.Length
        _level = _levelTextBox.Text
    End Sub

    Private Sub OnLevelTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _levelTextBox.LostFocus

        Try
            Dim _number As Double
            If Double.TryParse(_levelTextBox.Text, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.CurrentInfo, _number) Then
                ' Comparing formatted strings ignores edits smaller than the display precision, so
                ' unchanged text does not reassign Level or raise its event.
                If _number.ToString(_numericalFormat, CultureInfo.CurrentCulture) <> _level Then
                    _cutOff.Level = _number
                    _level = _number.ToString(_numericalFormat, CultureInfo.CurrentCulture)

                    ' In Automatic mode, setting Level recomputes NrOfStDev as (level − average) /
                    ' deviation. For example, average 10, deviation 2 and level 16 give 3, which
                    ' is written back here.
                    If _noStDevTextBox.Enabled Then
                        _noStDevTextBox.Text = _cutOff.NrOfStDev.ToString(_numericalFormat, CultureInfo.CurrentCulture)
                        _noStDev = _noStDevTextBox.Text
                    End If
                End If
            Else
                ' only indicate user input error if we can not indicate the corresponding error
                ' using _noSTDevTextBox, ie if _noSTDevTextBox is disabled
                If _cutOff.CutOffMode <> CutOffMode.Automatic OrElse _cutOff.NrOfStDev.Equals(Double.NaN) Then
                    ' Text that does not parse is left in the box and the CutOff keeps its
                    ' previous level.
                    Util.EvalMessageBox("Please enter Cut-off level as a numeric value.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    _levelTextBox.Select()
                    _levelTextBox.SelectionStart = 0
                    _levelTextBox.SelectionLength = _levelTextBox.TextLength
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub OnNoStDevTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _noStDevTextBox.LostFocus
        Try
            Dim _number As Double
            If Double.TryParse(_noStDevTextBox.Text, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.CurrentInfo, _number) Then
                If _number.ToString(_numericalFormat, CultureInfo.CurrentCulture) <> _noStDev Then
                    ' In Automatic mode this recomputes the level as average + count × deviation:
                    ' 10 + 2.5 × 2 = 15. In other modes the level is unchanged and the box is
                    ' simply rewritten with it.
                    _cutOff.NrOfStDev = _number
                    _noStDev = _number.ToString(_numericalFormat, CultureInfo.CurrentCulture)
                    _levelTextBox.Text = _cutOff.Level.ToString(_numericalFormat, CultureInfo.CurrentCulture)
                    _level = _levelTextBox.Text
                End If
            Else
                Util.EvalMessageBox("Please enter number of standard deviations as a numeric value.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                _noStDevTextBox.Select()
                _noStDevTextBox.SelectionStart = 0
                _noStDevTextBox.SelectionLength = _noStDevTextBox.TextLength
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Close runs in Finally, so the form closes even if assigning the result throws.
    ''' </summary>
    Private Sub modalFormFooterControl_CloseForm(ByVal sender As System.Object, ByVal e As CloseFormEventArgs) Handles _modalFormFooterControl.CloseForm
        Try
            Me.DialogResult = e.DialogResult
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enter anywhere clicks the footer's OK button and is reported as handled; all other keys fall
    ''' through to the base handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = (Keys.Enter) Then
            _modalFormFooterControl._okButton.PerformClick()
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
