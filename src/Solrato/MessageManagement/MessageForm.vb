' Shows a Message as a modal dialog whose size, caption, icon, text and buttons all come from that
' message. The message constructor measures the text to pick a wide or narrow and a tall or short
' form, then calls LayoutButtons, which places the buttons for that width and wires their click
' handlers. Each handler stores its DialogResult in _result and flags the close as button-driven
' before setting the form's DialogResult, which ends the modal loop. Any other close is turned
' into Cancel by the Closing handler. The ShowDialog overloads return _result rather than the base
' result.
Option Strict On

Imports log4net

Namespace MessageManagement

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  ''' Modal form to present messages.
  ''' </summary>
  ''' -----------------------------------------------------------------------------
  Friend Class MessageForm

#Region " Private Constants "

    ''' <summary>
    ''' Full form size, used unless the text is short or has few lines; LayoutButtons compares
    ''' Me.Width against _maxWidth to choose the wide button offsets.
    ''' </summary>
    Private Const _maxWidth As Int32 = 408
    Private Const _maxHeight As Int32 = 216

    ''' <summary>
    ''' Reduced size; height and width shrink to these values independently of each other.
    ''' </summary>
    Private Const _minWidth As Int32 = 352
    Private Const _minHeight As Int32 = 150

    ''' <summary>
    ''' Left edge of the first button on the wide form, by total buttons shown (help included); each
    ''' extra button moves the start 40 pixels left.
    ''' </summary>
    Private Const _MAX_ONE_BUTTON_LEFT As Int32 = 164
    Private Const _MAX_TWO_BUTTON_LEFT As Int32 = 124
    Private Const _MAX_THREE_BUTTON_LEFT As Int32 = 84
    Private Const _MAX_FOUR_BUTTON_LEFT As Int32 = 44

    ''' <summary>
    ''' Narrow-form counterparts, each 28 less than the wide value, which is half of the 56-pixel
    ''' width difference (408 - 352), so the buttons keep the same offset from the form's centre.
    ''' </summary>
    Private Const _MIN_ONE_BUTTON_LEFT As Int32 = 136
    Private Const _MIN_TWO_BUTTON_LEFT As Int32 = 96
    Private Const _MIN_THREE_BUTTON_LEFT As Int32 = 56
    Private Const _MIN_FOUR_BUTTON_LEFT As Int32 = 16

    ''' <summary>
    ''' Rows shorter than this many characters count as short; if the longest row is below it, the
    ''' narrow width is used.
    ''' </summary>
    Private Const _SHORT_ROW As Int32 = 50
    ''' <summary>
    ''' With fewer than this many non-empty rows, the short height is used.
    ''' </summary>
    Private Const _FEW_ROWS As Int32 = 4
    ''' <summary>
    ''' Gap in pixels between the right edge of one button and the left edge of the next.
    ''' </summary>
    Private Const _BUTTON_SPACING As Int32 = 5

#End Region

#Region " Private Shared Fields "

    ''' <summary>
    ''' Logger keyed on the declaring type, used only to record disposed-form errors from
    ''' ShowDialog.
    ''' </summary>
    Private Shared ReadOnly _log As ILog = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region

#Region " Private Fields "

    ''' <summary>
    ''' Result handed back by ShowDialog; it stays at its zero value, DialogResult.None, until a
    ''' button handler or the Closing handler sets it.
    ''' </summary>
    Private _result As DialogResult
    ''' <summary>
    ''' Tells the Closing handler whether a result button already chose _result, so that value is
    ''' not overwritten with Cancel.
    ''' </summary>
    Private _closedByButton As Boolean = False

    Private _message As Message

#End Region

#Region " Constructors "

    Public Sub New(ByVal message As Message)
      ' Runs the parameterless constructor first so InitializeComponent has created the controls
      ' before they are configured below.
      MyClass.New()

      _message = message

      ' Determine height of message
      Dim rows As String() = message.Text.Split(vbCrLf.ToCharArray())
      ' Splitting on the CR and LF characters separately turns each CRLF into an empty entry
      ' between two rows, so only non-empty entries are counted; "a" & vbCrLf & "b" splits to
      ' {"a", "", "b"} and gives rowsCount 2.
      Dim rowsCount As Int32 = 0
      Dim result As Int32 = 0

      For index As Int32 = 0 To rows.Length - 1
        If rows(index).Length > 0 Then rowsCount += 1
        ' result ends up as the length of the longest row in characters.
        result = Math.Max(result, rows(index).Length)
      Next

      ' Starts from the full size so that each dimension below is shrunk only by its own test.
      Me.Size = New Size(_maxWidth, _maxHeight)

      ' Short rows ?
      If rowsCount < _FEW_ROWS Then
        Me.Height = _minHeight
      End If
      ' Example: a longest row of 49 characters narrows the form to 352; one of 50 keeps 408.
      If result < _SHORT_ROW Then
        Me.Width = _minWidth
      End If

      ' Set caption
      If _message.Caption IsNot Nothing Then
        Me.Text = _message.Caption
      Else
        ' A Nothing caption falls back to this fixed title.
        Me.Text = "Information"
      End If

      Dim img As Int32 = Me.GetImageIndex(message)

      ' GetImageIndex returns -1 for MessageBoxIcon.None, and 0 for a value no Case matches,
      ' because the function then falls off its end. Both cases hide the picture box instead of
      ' showing an image.
      If img > 0 Then
        _levelPictureBox.Image = _largeImageList.Images(img)
      Else
        _levelPictureBox.Visible = False
      End If

      _messageRichTextBox.Text = _message.Text

      ' Layout buttons
      LayoutButtons(_message)
    End Sub

    ''' <summary>
    ''' Designer-compatible constructor; it leaves _message as Nothing and sets up no buttons, so
    ''' only the message constructor yields a usable dialog.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Set size
      Me.Size = New Size(_maxWidth, _maxHeight)
      Me.Refresh()
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Shows the dialog modally over owner and returns the stored _result. If the form was already
    ''' disposed, for example through DisposeDialog, the ObjectDisposedException is logged and the
    ''' function falls through, returning DialogResult.None.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As Form) As DialogResult
      Try
        MyBase.ShowDialog(owner)
        Return _result
      Catch ex As ObjectDisposedException
        If _log.IsInfoEnabled Then _log.Info("ShowDialog: " & ex.Message)
      End Try
    End Function

    Public Overloads Function ShowDialog() As DialogResult
      Try
        ' Without an owner the dialog is centred on the screen; the owner overload keeps whatever
        ' StartPosition is already set.
        StartPosition = FormStartPosition.CenterScreen
        MyBase.ShowDialog()
        Return _result
      Catch ex As ObjectDisposedException
        If _log.IsInfoEnabled Then _log.Info("ShowDialog: " & ex.Message)
      End Try
    End Function

    ''' <summary>
    ''' Disposes the form; a later ShowDialog call then hits the ObjectDisposedException path and
    ''' returns DialogResult.None.
    ''' </summary>
    Public Sub DisposeDialog()
      MyBase.Dispose()
    End Sub

#End Region

#Region " Private Methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Get image for type of message.
    ''' </summary>
    ''' <returns>
    ''' The image index.
    ''' </returns>
    ''' -----------------------------------------------------------------------------
    Private Function GetImageIndex(ByVal message As Message) As Int32
      ' Maps the icon to an index in _largeImageList. Names that share one enum value (Information
      ' and Asterisk, Warning and Exclamation, Error, Stop and Hand) are grouped in one Case, so
      ' the aliases get the same image.
      Select Case message.Icon
        Case MessageBoxIcon.None
          Return -1
        Case MessageBoxIcon.Information, MessageBoxIcon.Asterisk
          Return 1
        Case MessageBoxIcon.Question
          Return 2
        Case MessageBoxIcon.Warning, MessageBoxIcon.Exclamation
          Return 3
        Case MessageBoxIcon.Error, MessageBoxIcon.Stop, MessageBoxIcon.Hand
          Return 4
      End Select
    End Function

    ''' <summary>
    ''' Hides every button, then shows and positions those for message.Buttons, with one more slot
    ''' when HelpReference is set. The first button's Left comes from the constant for the total
    ''' count and current width, and each later button sits _BUTTON_SPACING pixels right of the
    ''' previous one. Example: OKCancel with help on the wide form starts OK at 84, then Cancel and
    ''' Help follow it. Handlers are added here and nowhere else, so each control gets one handler
    ''' per form.
    ''' </summary>
    Private Sub LayoutButtons(ByVal message As Message)
      ' set layout
      _firstButton.Visible = False
      _secondButton.Visible = False
      _thirdButton.Visible = False
      _helpButton.Visible = False

      Select Case message.Buttons
        Case MessageBoxButtons.OK
          ' With a help reference, OK and Help form two buttons, so the two-button offset is used.
          If (message.HelpReference IsNot Nothing) Then
            ' Get location of buttons
            _firstButton.Text = "&OK"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_TWO_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_TWO_BUTTON_LEFT
            End If

            ' display OK button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnOkClick

            ' display Help button
            _helpButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _helpButton.Visible = True
            AddHandler _helpButton.Click, AddressOf OnHelpClick
          Else
            ' display Ok button
            _firstButton.Text = "&OK"
            ' A lone OK button uses the one-button offset: 164 on the wide form, 136 on the narrow
            ' one.
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_ONE_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_ONE_BUTTON_LEFT
            End If
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnOkClick
          End If

        Case MessageBoxButtons.OKCancel
          If (message.HelpReference IsNot Nothing) Then
            ' Get location of buttons
            _firstButton.Text = "&OK"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_THREE_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_THREE_BUTTON_LEFT
            End If

            ' display OK button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnOkClick

            ' display Cancel button
            _secondButton.Text = "&Cancel"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnCancelClick

            ' display Help button
            _helpButton.Left = _secondButton.Left + _secondButton.Width + _BUTTON_SPACING
            _helpButton.Visible = True
            AddHandler _helpButton.Click, AddressOf OnHelpClick
          Else
            ' Get location of buttons
            _firstButton.Text = "&OK"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_TWO_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_TWO_BUTTON_LEFT
            End If

            ' display OK button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnOkClick

            ' display Cancel button
            _secondButton.Text = "&Cancel"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnCancelClick
          End If

        Case MessageBoxButtons.RetryCancel
          If (message.HelpReference IsNot Nothing) Then
            ' Get location of buttons
            _firstButton.Text = "&Retry"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_THREE_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_THREE_BUTTON_LEFT
            End If

            ' display Retry button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnRetryClick

            ' display Cancel button
            _secondButton.Text = "&Cancel"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnCancelClick

            ' display Help button
            _helpButton.Left = _secondButton.Left + _secondButton.Width + _BUTTON_SPACING
            _helpButton.Visible = True
            AddHandler _helpButton.Click, AddressOf OnHelpClick
          Else
            ' Get location of buttons
            _firstButton.Text = "&Retry"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_TWO_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_TWO_BUTTON_LEFT
            End If

            ' display Retry button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnRetryClick

            ' display Cancel button
            _secondButton.Text = "&Cancel"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnCancelClick
          End If

        Case MessageBoxButtons.YesNo
          If (message.HelpReference IsNot Nothing) Then
            ' Get location of buttons
            _firstButton.Text = "&Yes"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_THREE_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_THREE_BUTTON_LEFT
            End If

            ' display Yes button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnYesClick

            ' display No button
            _secondButton.Text = "&No"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnNoClick

            ' display Help button
            _helpButton.Left = _secondButton.Left + _secondButton.Width + _BUTTON_SPACING
            _helpButton.Visible = True
            AddHandler _helpButton.Click, AddressOf OnHelpClick
          Else
            ' Get location of buttons
            _firstButton.Text = "&Yes"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_TWO_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_TWO_BUTTON_LEFT
            End If

            ' display Yes button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnYesClick

            ' display No button
            _secondButton.Text = "&No"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnNoClick
          End If

        Case MessageBoxButtons.YesNoCancel
          If (message.HelpReference IsNot Nothing) Then
            ' Get location of buttons
            _firstButton.Text = "&Yes"
            If (Me.Width = _maxWidth) Then
              ' Yes, No, Cancel and Help make four buttons, the most any layout shows, so this
              ' uses the leftmost offsets, 44 or 16.
              _firstButton.Left = _MAX_FOUR_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_FOUR_BUTTON_LEFT
            End If

            ' display Yes button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnYesClick

            ' display No button
            _secondButton.Text = "&No"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnNoClick

            ' Display Cancel
            _thirdButton.Text = "&Cancel"
            _thirdButton.Left = _secondButton.Left + _secondButton.Width + _BUTTON_SPACING
            _thirdButton.Visible = True
            AddHandler _thirdButton.Click, AddressOf OnCancelClick

            ' display Help button
            _helpButton.Left = _thirdButton.Left + _thirdButton.Width + _BUTTON_SPACING
            _helpButton.Visible = True
            AddHandler _helpButton.Click, AddressOf OnHelpClick
          Else
            ' Get location of buttons
            _firstButton.Text = "&Yes"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_THREE_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_THREE_BUTTON_LEFT
            End If

            ' display Yes button
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnYesClick

            ' display No button
            _secondButton.Text = "&No"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnNoClick

            ' display Cancel button
            _thirdButton.Text = "&Cancel"
            _thirdButton.Left = _secondButton.Left + _secondButton.Width + _BUTTON_SPACING
            _thirdButton.Visible = True
            AddHandler _thirdButton.Click, AddressOf OnCancelClick
          End If

        Case MessageBoxButtons.AbortRetryIgnore
          If (message.HelpReference IsNot Nothing) Then
            ' Get location of buttons
            _firstButton.Text = "&Abort"
            ' Same four-button offsets as YesNoCancel with help; the three controls carry Abort,
            ' Retry and Ignore and map to their own results.
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_FOUR_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_FOUR_BUTTON_LEFT
            End If

            ' display Yes button (will be abort)
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnAbortClick

            ' display No button (will be Retry)
            _secondButton.Text = "&Retry"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnRetryClick

            ' Display Cancel (will be ignore)
            _thirdButton.Text = "&Ignore"
            _thirdButton.Left = _secondButton.Left + _secondButton.Width + _BUTTON_SPACING
            _thirdButton.Visible = True
            AddHandler _thirdButton.Click, AddressOf OnIgnoreClick

            ' display Help button
            _helpButton.Left = _thirdButton.Left + _thirdButton.Width + _BUTTON_SPACING
            _helpButton.Visible = True
            AddHandler _helpButton.Click, AddressOf OnHelpClick
          Else
            ' Get location of buttons
            _firstButton.Text = "&Abort"
            If (Me.Width = _maxWidth) Then
              _firstButton.Left = _MAX_THREE_BUTTON_LEFT
            Else
              _firstButton.Left = _MIN_THREE_BUTTON_LEFT
            End If

            ' display Yes button (will be abort)
            _firstButton.Visible = True
            AddHandler _firstButton.Click, AddressOf OnAbortClick

            ' display No button (will be Retry)
            _secondButton.Text = "&Retry"
            _secondButton.Left = _firstButton.Left + _firstButton.Width + _BUTTON_SPACING
            _secondButton.Visible = True
            AddHandler _secondButton.Click, AddressOf OnRetryClick

            ' Display Cancel (will be ignore)
            _thirdButton.Text = "&Ignore"
            _thirdButton.Left = _secondButton.Left + _secondButton.Width + _BUTTON_SPACING
            _thirdButton.Visible = True
            AddHandler _thirdButton.Click, AddressOf OnIgnoreClick
          End If
      End Select

      ' set default button
      Select Case message.DefaultButton
        Case MessageBoxDefaultButton.Button1
          _firstButton.[Select]()
        Case MessageBoxDefaultButton.Button2
          _secondButton.[Select]()
        Case MessageBoxDefaultButton.Button3
          _thirdButton.[Select]()
      End Select
    End Sub

    ''' <summary>
    ''' Each result handler follows the same order. It sets _closedByButton before assigning
    ''' DialogResult, because that assignment closes the modal form and raises Closing, which would
    ''' otherwise overwrite _result with Cancel.
    ''' </summary>
    Private Sub OnOkClick(ByVal sender As Object, ByVal e As EventArgs)
      _result = DialogResult.OK
      _closedByButton = True
      DialogResult = _result
    End Sub

    ''' <summary>
    ''' Used for Cancel in OKCancel, RetryCancel and YesNoCancel.
    ''' </summary>
    Private Sub OnCancelClick(ByVal sender As Object, ByVal e As EventArgs)
      _result = DialogResult.Cancel
      _closedByButton = True
      DialogResult = _result
    End Sub

    ''' <summary>
    ''' Shared by Retry in RetryCancel, on the first button, and in AbortRetryIgnore, on the second.
    ''' </summary>
    Private Sub OnRetryClick(ByVal sender As Object, ByVal e As EventArgs)
      _result = DialogResult.Retry
      _closedByButton = True
      DialogResult = _result
    End Sub

    ''' <summary>
    ''' Used by both YesNo and YesNoCancel.
    ''' </summary>
    Private Sub OnYesClick(ByVal sender As Object, ByVal e As EventArgs)
      _result = DialogResult.Yes
      _closedByButton = True
      DialogResult = _result
    End Sub

    Private Sub OnNoClick(ByVal sender As Object, ByVal e As EventArgs)
      _result = DialogResult.No
      _closedByButton = True
      DialogResult = _result
    End Sub

    ''' <summary>
    ''' Abort is only offered in the AbortRetryIgnore layout.
    ''' </summary>
    Private Sub OnAbortClick(ByVal sender As Object, ByVal e As EventArgs)
      _result = DialogResult.Abort
      _closedByButton = True
      DialogResult = _result
    End Sub

    ''' <summary>
    ''' Ignore is only offered in the AbortRetryIgnore layout.
    ''' </summary>
    Private Sub OnIgnoreClick(ByVal sender As Object, ByVal e As EventArgs)
      _result = DialogResult.Ignore
      _closedByButton = True
      DialogResult = _result
    End Sub

    ''' <summary>
    ''' Sets no DialogResult, so clicking Help leaves the dialog open and _result unchanged.
    ''' </summary>
    Private Sub OnHelpClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Runs on every close, including those started by the result handlers. Only when no button
    ''' chose a result, such as a close through the window's close box, is _result forced to Cancel,
    ''' so ShowDialog returns Cancel instead of None.
    ''' </summary>
    Private Sub MessageForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      If (Not _closedByButton) Then
        _result = DialogResult.Cancel
      End If
    End Sub

#End Region

  End Class

End Namespace
