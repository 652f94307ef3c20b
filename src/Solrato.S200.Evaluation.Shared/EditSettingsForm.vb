' Shows a modal dialog for editing a range's lower and upper limits and a window width, and
' returns the edited values to the caller. DoModal seeds private fields and text boxes from the
' caller's values. The OK handler runs VerifySettings, which parses the boxes and writes accepted
' values into those fields. DoModal copies the fields back to its ByRef arguments only when the
' dialog ends with OK, so Cancel or closing the window leaves the caller's variables untouched.
Imports System.Windows.Forms.DialogResult

Public Class EditSettingsForm

#Region " Members "

    ''' <summary>
    ''' Working copies of the edited values: DoModal fills them, VerifySettings overwrites each one
    ''' as its check passes, and DoModal reads them back on OK.
    ''' </summary>
    Private _windowWidth As Integer
    Private _windowMinWidth As Integer
    Private _upperRangeLimit As Double
    Private _lowerRangeLimit As Double
    Private _numericalFormat As String

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns the dialog result. windowMinWidth only bounds validation and numericalFormat only
    ''' affects display.
    ''' </summary>
    Public Function DoModal(ByVal parent As Form, ByVal numericalFormat As String, ByRef windowWidth As Integer, ByVal windowMinWidth As Integer, ByRef upperRangeLimit As Double, ByRef lowerRangeLimit As Double) As System.Windows.Forms.DialogResult

        Me._windowWidth = windowWidth
        Me._windowMinWidth = windowMinWidth
        Me._upperRangeLimit = upperRangeLimit
        Me._lowerRangeLimit = lowerRangeLimit
        Me._numericalFormat = numericalFormat

        Me.Icon = parent.Icon

        Me.StartPosition = FormStartPosition.CenterParent

        ' The limits are shown with numericalFormat in the current culture, which is the culture
        ' VerifySettings parses with. An untouched box therefore parses back, but only to the
        ' precision shown: with "F2", 1.234 comes back as 1.23 on OK.
        Me._upperLimitTextBox.Text = Me._upperRangeLimit.ToString(Me._numericalFormat, Globalization.CultureInfo.CurrentCulture)
        Me._lowerLimitTextBox.Text = lowerRangeLimit.ToString(Me._numericalFormat, Globalization.CultureInfo.CurrentCulture)
        Me._windowWidthTextBox.Text = windowWidth.ToString()


        Me.DialogResult = Me.ShowDialog(parent)

        ' The fields may hold values from a rejected OK press, so they are copied out only on OK.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            windowWidth = Me._windowWidth
            upperRangeLimit = Me._upperRangeLimit
            lowerRangeLimit = Me._lowerRangeLimit
        End If

        Return Me.DialogResult

    End Function

#End Region

#Region " Eventhandling "

    ''' <summary>
    ''' The dialog closes only when VerifySettings passes; otherwise it stays open on the offending
    ''' box. Exceptions are shown in a dialog instead of propagating.
    ''' </summary>
    Private Sub OnOkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Me.VerifySettings Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Close()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Close()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Runs the checks in order (lower limit, upper limit, their ordering, window width) and stops
    ''' at the first failure, after a message and focusing the box. Each value is stored as soon as
    ''' it parses, so a later failure leaves the fields partly updated.
    ''' </summary>
    Private Function VerifySettings() As Boolean

        Dim lowerRangeLimit As Double

        ' NumberStyles.Float allows whitespace, a sign, a decimal point and an exponent but no
        ' thousands separator, so "1e3" parses and "1,000" does not.
        If Double.TryParse(Me._lowerLimitTextBox.Text, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo, lowerRangeLimit) = True Then
            Me._lowerRangeLimit = lowerRangeLimit
        Else
            Util.EvalMessageBox("Range must be a numeric value", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me._lowerLimitTextBox.SelectionStart = 0
            Me._lowerLimitTextBox.SelectionLength = Me._lowerLimitTextBox.TextLength
            Me._lowerLimitTextBox.Focus()
            Return False
        End If

        Dim upperRangeLimit As Double

        If Double.TryParse(Me._upperLimitTextBox.Text, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo, upperRangeLimit) = True Then
            Me._upperRangeLimit = upperRangeLimit
        Else
            Util.EvalMessageBox("Range must be a numeric value", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me._upperLimitTextBox.SelectionStart = 0
            Me._upperLimitTextBox.SelectionLength = Me._upperLimitTextBox.TextLength
            Me._upperLimitTextBox.Focus()
            Return False
        End If

        If Double.TryParse(Me._upperLimitTextBox.Text, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo, upperRangeLimit) _
           And Double.TryParse(Me._lowerLimitTextBox.Text, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo, lowerRangeLimit) Then

            ' The range must be strictly increasing: lower 5 with upper 5 is rejected, while lower
            ' 5 with upper 5.1 passes.
            If upperRangeLimit <= lowerRangeLimit Then
                Util.EvalMessageBox("The upper range limit must be higher than the lower range limit", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me._upperLimitTextBox.SelectionStart = 0
                Me._upperLimitTextBox.SelectionLength = Me._upperLimitTextBox.TextLength
                Me._upperLimitTextBox.Focus()
                Return False
            End If
            
        End If

        ' Empty text gets a message without the minimum; other unparsable text reaches the Else
        ' branch below.
        If Me._windowWidthTextBox.Text = "" Then
            Util.EvalMessageBox("Window must be an integer value ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me._windowWidthTextBox.Focus()
            Return False
        End If

        Dim windowWidth As Integer
        ' Text like "12.5", or a number outside the Integer range, fails here. With a minimum of
        ' 10, 9 is rejected and 10 accepted; only this path returns True.
        If Integer.TryParse(Me._windowWidthTextBox.Text, windowWidth) Then
            If windowWidth < Me._windowMinWidth Then
                Util.EvalMessageBox("Window must be an integer value (minimum " & Me._windowMinWidth & ").", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me._windowWidthTextBox.SelectionStart = 0
                Me._windowWidthTextBox.SelectionLength = Me._windowWidthTextBox.TextLength
                Me._windowWidthTextBox.Focus()
                Return False
            Else
                Me._windowWidth = windowWidth
                Return True
            End If
        Else
            Util.EvalMessageBox("Window must be an integer value (minimum " & Me._windowMinWidth & ").", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me._windowWidthTextBox.SelectionStart = 0
            Me._windowWidthTextBox.SelectionLength = Me._windowWidthTextBox.TextLength
            Me._windowWidthTextBox.Focus()
            Return False
        End If

    End Function

#End Region

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            Solrato.Help.HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, "Shared_MedianFilteringSettings")
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
