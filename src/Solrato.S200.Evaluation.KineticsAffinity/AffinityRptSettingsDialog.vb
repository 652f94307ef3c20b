' The dialog edits one report point: a time position, where it sits relative to the injection, and
' a window width. DoModal copies the caller's ByRef values into the controls, adjusts the layout
' for read-only and screening modes, and shows the form modally. The OK handler runs Verify before
' closing, so the parsing that DoModal does afterwards only sees text that passed validation.
' ApplyTo passes straight through to the embedded apply-to control, and an ApplyTo of None turns
' OK into Cancel.
Imports System.ComponentModel

Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.ExceptionManagement

Partial Friend Class AffinityRptSettingsDialog

    ''' <summary>
    ''' Set from DoModal's arguments and read only while DoModal lays out the form.
    ''' </summary>
    Private _screeningMode As Boolean
    Private _readOnlyMode As Boolean

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Has no storage of its own; it reads and writes the embedded apply-to control.
    ''' </summary>
    Public Property ApplyTo() As ApplyTo

        Get
            Return _applyToControl.ApplyTo
        End Get

        Set(ByVal Value As ApplyTo)
            _applyToControl.ApplyTo = Value
        End Set

    End Property

    Friend Function DoModal(ByVal parent As System.Windows.Forms.Form, ByVal screeningMode As Boolean, ByVal readOnlyMode As Boolean, ByRef position As Integer, ByRef relative As EnumsAndHelp.RelativeToInjection, ByRef window As Integer) As System.Windows.Forms.DialogResult

        _screeningMode = screeningMode
        _readOnlyMode = readOnlyMode

        ' Items are cleared before being added so repeated DoModal calls do not duplicate them.
        ' These strings must match the Select Case texts exactly, because the enum is mapped to
        ' and from the list by text.
        _relativeCb.Items.Clear()
        _relativeCb.Items.Add("after injection start")
        _relativeCb.Items.Add("before injection stop")
        _relativeCb.Items.Add("after injection stop")

        _windowCb.Items.Clear()
        _windowCb.Items.Add("5")
        _windowCb.Items.Add("10")
        _windowCb.Items.Add("15")

        _positionTextBox.Text = position.ToString
        Select Case relative
            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStart
                _relativeCb.SelectedItem = "after injection start"
            Case EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
                _relativeCb.SelectedItem = "before injection stop"
            Case EnumsAndHelp.RelativeToInjection.AfterInjectionStop
                _relativeCb.SelectedItem = "after injection stop"
        End Select
        ' Set through Text rather than SelectedItem, so a window other than 5, 10 or 15 is still
        ' shown and can be edited.
        _windowCb.Text = window.ToString

        Me.Icon = parent.Icon

        ' Set the focus to the position textbox
        _positionTextBox.SelectAll()
        _positionTextBox.Focus()


        'If we are in read only mode, disable all the controls
        If _readOnlyMode Then
            _positionTextBox.Enabled = False
            _relativeCb.Enabled = False
            _windowCb.Enabled = False
            ' The form is shortened by the height of the hidden apply-to control.
            Me.Height -= _applyToControl.Height
            _applyToControl.Visible = False
            _okButton.Visible = False
            _cancelButton.Text = "Close"
        End If

        'If we are not in screening mode, remove _applyToControl
        If Not _screeningMode Then
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ' Guarded so that a form already shrunk for read-only mode is not shrunk a second
            ' time.
            If Not _readOnlyMode Then
                Me.Height -= _applyToControl.Height
                _applyToControl.Visible = False
            End If
        End If

        ' On Cancel or Close the ByRef arguments keep the values the caller passed in.
        If ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            ' Integer.Parse is not guarded here; only the OK button can close with OK, and it does
            ' so only after Verify has succeeded.
            position = Integer.Parse(_positionTextBox.Text)
            Select Case _relativeCb.SelectedItem.ToString
                Case "after injection start"
                    relative = EnumsAndHelp.RelativeToInjection.AfterInjectionStart
                Case "before injection stop"
                    relative = EnumsAndHelp.RelativeToInjection.BeforeInjectionStop
                Case "after injection stop"
                    relative = EnumsAndHelp.RelativeToInjection.AfterInjectionStop
            End Select

            window = Integer.Parse(_windowCb.Text.Trim)
            Return System.Windows.Forms.DialogResult.OK
        Else
            Return System.Windows.Forms.DialogResult.Cancel
        End If
    End Function

    ''' <summary>
    ''' A position parses if it is an integer of at least 0, with surrounding spaces allowed. The
    ''' window must lie between the minimum and maximum constants, inclusive. A failed check shows a
    ''' message, refocuses the field and returns False, which keeps the dialog open.
    ''' </summary>
    Private Function Verify() As Boolean

        Try
            If Integer.Parse(_positionTextBox.Text, Globalization.NumberStyles.Integer) < 0 Then Return InvalidTime()
        Catch exp As Exception
            Return InvalidTime()
        End Try

        Dim window As Integer
        Try
            window = Integer.Parse(_windowCb.Text.Trim, Globalization.NumberStyles.Integer)
            If window < AFFINITY_RPT_MIN_WINDOW Or window > AFFINITY_RPT_MAX_WINDOW Then Return InvalidWindow()
        Catch exp As Exception
            Return InvalidWindow()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns False so that Verify can return this call directly.
    ''' </summary>
    Private Function InvalidTime() As Boolean

        Util.EvalMessageBox("The time must be a positive integer.", MessageBoxButtons.OK, MessageBoxIcon.Hand)

        _positionTextBox.SelectAll()
        _positionTextBox.Focus()
        Return False

    End Function

    Private Function InvalidWindow() As Boolean

        Util.EvalMessageBox("Enter an integer window value between <VAR1> and <VAR2>.".Replace("<VAR1>", AFFINITY_RPT_MIN_WINDOW.ToString).Replace("<VAR2>", AFFINITY_RPT_MAX_WINDOW.ToString), MessageBoxButtons.OK, MessageBoxIcon.Hand)

        _windowCb.SelectAll()
        _windowCb.Focus()
        Return False

    End Function

    ''' <summary>
    ''' The path is a small downward triangle placed 25 pixels left of the right edge. For right =
    ''' 100, left = 75, so the points are (85,8), (93,8) and (89,16).
    ''' </summary>
    Private Shared Function CreateTriangle(ByVal right As Integer) As System.Drawing.Drawing2D.GraphicsPath

        Dim left As Integer = right - 25
        Return New System.Drawing.Drawing2D.GraphicsPath(New Point() {New Point(left + 10, 8), New Point(left + 18, 8), New Point(left + 14, 16)}, New Byte() {CType(System.Drawing.Drawing2D.PathPointType.Start, Byte), CType(System.Drawing.Drawing2D.PathPointType.Line, Byte), CType(System.Drawing.Drawing2D.PathPointType.Line, Byte)})

    End Function

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click

        Try
            ' Resetting ApplyTo to None before closing leaves no apply-to choice selected after a
            ' cancel.
            ApplyTo = ApplyTo.None
            DialogResult = System.Windows.Forms.DialogResult.Cancel


        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click

        Try
            ' Returning without setting DialogResult keeps the form open so the user can correct
            ' the field.
            If Not Verify() Then Return

            ' With nothing to apply to, the dialog closes as Cancel, so DoModal leaves the
            ' caller's values unchanged.
            If ApplyTo = ApplyTo.None Then
                DialogResult = System.Windows.Forms.DialogResult.Cancel
            Else
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If


        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click

        ' Any failure while opening help is shown in the exception dialog instead of closing the
        ' form.
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.AffinityRpt)


        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try


    End Sub


End Class
