Imports System.Resources
Imports System.Reflection

Imports Solrato.LogManagement
Imports Solrato.ExceptionManagement
Imports Solrato.ConfigurationManagement

Imports Solrato.MessageManagement

Namespace Windows.Forms

  ''' <summary>
  ''' This class extends the functionality of the MessageBox of the Microsoft library.
  ''' It allows to display messages with a custom format but in a modal way.
  ''' </summary>
  Public Class MessageDialogBox

    Private Shared _log As log4net.ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Configuration key for the caption used when none is given; ProductName is passed with it as
    ''' the fallback.
    ''' </summary>
    Private Const _MESSAGE_CAPTION As String = "Solrato.Windows.Forms/MessageDialogBox.Caption"

    ''' <summary>
    ''' Resource keys for the "|"-separated label strings of each standard set.
    ''' </summary>
    Private Const _ABORT_RETRY_IGNORE As String = "AbortRetryIgnore"
    Private Const _OK As String = "OK"
    Private Const _OK_CANCEL As String = "OKCancel"
    Private Const _RETRY_CANCEL As String = "RetryCancel"
    Private Const _YES_NO As String = "YesNo"
    Private Const _YES_NO_CANCEL As String = "YesNoCancel"

    ''' <summary>
    ''' These match the Win32 MB_ICON* and MB_OK values that MessageBeep takes as its sound type.
    ''' </summary>
    Private Const MB_ICONASTERISK As Integer = 64
    Private Const MB_ICONEXCLAMATION As Integer = 48
    Private Const MB_ICONHAND As Integer = 16
    Private Const MB_ICONQUESTION As Integer = 32
    Private Const MB_OK As Integer = 0

    Private Const _MARGINAL As Integer = 10 'pix
    Private Const _MARGINAL_ABOVE_BUTTONS As Integer = 15 'pix
    Private Const _DEFAULT_BUTTON_WIDTH As Integer = 80 'pix
    Private Const _DEFAULT_BUTTON_HEIGHT As Integer = 24 'pix
    ''' <summary>
    ''' Added on each side of the measured caption, inside the 3D border.
    ''' </summary>
    Private Const _BUTTON_INTERIOR_X_MARGINAL As Integer = 2
    Private Const _BUTTON_INTERIOR_Y_MARGINAL As Integer = 1
    ''' <summary>
    ''' Gap between adjacent buttons in the row.
    ''' </summary>
    Private Const _BUTTON_MARGINAL As Integer = 6

    ''' <summary>
    ''' Message Box behiaviour shared functions.
    ''' </summary>
    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Return MessageDialogBox.ShowDialog(owner, message, buttons, icon)
    End Function
    ''' <summary>
    ''' Each call builds a new instance, so no dialog state is shared between calls.
    ''' </summary>
    Public Overloads Shared Function ShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Using mdb As New MessageDialogBox
        Return mdb.ShowMessageBox(owner, Nothing, message, buttons, icon)
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
      Dim mdb As New MessageDialogBox
      mdb.ShowNonModalMessageBox(owner, Nothing, message, buttons, icon)
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Return ShowDialog(message, buttons, icon)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Using mdb As New MessageDialogBox

        ' Without an owner argument the top form from DialogBoxManager is used. If there is none,
        ' this exception reaches the caller, unlike setup errors, which are reported through
        ' ExceptionManager.
        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowMessageBox(owner, Nothing, message, buttons, icon)
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowNonModalMessageBox(owner, Nothing, message, buttons, icon)
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Return ShowDialog(owner, caption, message, buttons, icon)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Using mdb As New MessageDialogBox

        Return mdb.ShowMessageBox(owner, caption, message, buttons, icon)
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
      Dim mdb As New MessageDialogBox

      mdb.ShowNonModalMessageBox(owner, caption, message, buttons, icon)
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Return ShowDialog(caption, message, buttons, icon)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      Using mdb As New MessageDialogBox

        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowMessageBox(owner, caption, message, buttons, icon)
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowNonModalMessageBox(owner, caption, message, buttons, icon)
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Return ShowDialog(owner, message, buttons, icon, defaultButton)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Using mdb As New MessageDialogBox

        Return mdb.ShowMessageBox(owner, message, buttons, icon, [defaultButton])
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton)
      Dim mdb As New MessageDialogBox

      mdb.ShowNonModalMessageBox(owner, message, buttons, icon, [defaultButton])
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Return ShowDialog(message, buttons, icon, defaultButton)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Using mdb As New MessageDialogBox

        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowMessageBox(owner, message, buttons, icon, [defaultButton])
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowNonModalMessageBox(owner, message, buttons, icon, [defaultButton])
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Return ShowDialog(owner, caption, message, buttons, icon, defaultButton)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Using mdb As New MessageDialogBox

        Return mdb.ShowMessageBox(owner, caption, message, buttons, icon, [defaultButton])
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton)
      Dim mdb As New MessageDialogBox

      mdb.ShowNonModalMessageBox(owner, caption, message, buttons, icon, [defaultButton])
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Return ShowDialog(caption, message, buttons, icon, defaultButton)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Using mdb As New MessageDialogBox

        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowMessageBox(owner, caption, message, buttons, icon, [defaultButton])
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowNonModalMessageBox(owner, caption, message, buttons, icon, [defaultButton])
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As Message) As DialogResult
      Return ShowDialog(owner, message)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal message As Message) As DialogResult
      Using mdb As New MessageDialogBox
        Return mdb.ShowMessageBox(owner, message.Caption, message.Text, message.Buttons, message.Icon)
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal owner As System.Windows.Forms.Form, ByVal message As Message)
      Dim mdb As New MessageDialogBox
      mdb.ShowNonModalMessageBox(owner, message.Caption, message.Text, message.Buttons, message.Icon)
    End Sub

    <Obsolete("Use ShowDialog instead", False)> _
    Public Shared Function MessageBox(ByVal message As Message) As DialogResult
      Return ShowDialog(message)
    End Function
    Public Overloads Shared Function ShowDialog(ByVal message As Message) As DialogResult
      Using mdb As New MessageDialogBox

        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowMessageBox(owner, message.Caption, message.Text, message.Buttons, message.Icon)
      End Using
    End Function

    Public Overloads Shared Sub Show(ByVal message As Message)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowNonModalMessageBox(owner, message.Caption, message.Text, message.Buttons, message.Icon)
    End Sub

    <Obsolete("Use CustomShowDialog instead", False)> _
    Public Shared Function CustomMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Return CustomShowDialog(owner, message, buttonsString, icon, defaultButtonIndex, cancelButtonIndex, closeButtonIndex)
    End Function
    ''' <summary>
    ''' Returns the zero-based position of the clicked button, or the reply at the cancel or close
    ''' index when the form is closed another way. Pass -1 for no default or cancel button.
    ''' closeButtonIndex must name an existing button because GetReply reads it.
    ''' </summary>
    Public Shared Function CustomShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Using mdb As New MessageDialogBox

        Return mdb.ShowCustomMessageBox(owner, message, buttonsString, icon, [defaultButtonIndex], [cancelButtonIndex], [closeButtonIndex])
      End Using
    End Function

    ''' <summary>
    ''' Non-modal: only a default button is taken, and nothing is returned.
    ''' </summary>
    Public Shared Sub CustomShow(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer)
      Dim mdb As New MessageDialogBox

      mdb.ShowCustomNonModalMessageBox(owner, message, buttonsString, icon, [defaultButtonIndex])
    End Sub

    <Obsolete("Use CustomShowDialog instead", False)> _
    Public Shared Function CustomMessageBox(ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Return CustomShowDialog(message, buttonsString, icon, defaultButtonIndex, cancelButtonIndex, closeButtonIndex)
    End Function
    Public Shared Function CustomShowDialog(ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Using mdb As New MessageDialogBox

        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowCustomMessageBox(owner, message, buttonsString, icon, [defaultButtonIndex], [cancelButtonIndex], [closeButtonIndex])
      End Using
    End Function

    Public Shared Sub CustomShow(ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowCustomNonModalMessageBox(owner, message, buttonsString, icon, [defaultButtonIndex])
    End Sub

    <Obsolete("Use CustomShowDialog instead", False)> _
    Public Shared Function CustomMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Return CustomShowDialog(owner, caption, message, buttonsString, icon, defaultButtonIndex, cancelButtonIndex, closeButtonIndex)
    End Function
    Public Shared Function CustomShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Using mdb As New MessageDialogBox

        Return mdb.ShowCustomMessageBox(owner, caption, message, buttonsString, icon, [defaultButtonIndex], [cancelButtonIndex], [closeButtonIndex])
      End Using
    End Function

    Public Shared Sub CustomShow(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer)
      Dim mdb As New MessageDialogBox

      mdb.ShowCustomNonModalMessageBox(owner, caption, message, buttonsString, icon, [defaultButtonIndex])
    End Sub

    <Obsolete("Use CustomShowDialog instead", False)> _
    Public Shared Function CustomMessageBox(ByVal caption As String, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Return CustomShowDialog(caption, message, buttonsString, icon, defaultButtonIndex, cancelButtonIndex, closeButtonIndex)

    End Function
    Public Shared Function CustomShowDialog(ByVal caption As String, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer, ByVal [cancelButtonIndex] As Integer, ByVal [closeButtonIndex] As Integer) As Integer
      Using mdb As New MessageDialogBox

        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowCustomMessageBox(owner, caption, message, buttonsString, icon, [defaultButtonIndex], [cancelButtonIndex], [closeButtonIndex])
      End Using
    End Function

    Public Shared Sub CustomShow(ByVal caption As String, ByVal message As String, ByVal buttonsString As String, ByVal icon As MessageBoxIcon, ByVal [defaultButtonIndex] As Integer)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowCustomNonModalMessageBox(owner, caption, message, buttonsString, icon, [defaultButtonIndex])
    End Sub

    <Obsolete("Use CustomShowDialog instead", False)> _
    Public Shared Function CustomMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As Message) As Integer
      ' The Message overloads take CustomButtons and the three indices from the Message.
      Return CustomShowDialog(owner, message.Caption, message.Text, message.CustomButtons, message.Icon, message.DefaultButtonIndex, message.CancelButtonIndex, message.CloseButtonIndex)
    End Function
    Public Shared Function CustomShowDialog(ByVal owner As System.Windows.Forms.Form, ByVal message As Message) As Integer
      Using mdb As New MessageDialogBox

        Return mdb.ShowCustomMessageBox(owner, message.Caption, message.Text, message.CustomButtons, message.Icon, message.DefaultButtonIndex, message.CancelButtonIndex, message.CloseButtonIndex)
      End Using
    End Function

    Public Shared Sub CustomShow(ByVal owner As System.Windows.Forms.Form, ByVal message As Message)
      Dim mdb As New MessageDialogBox

      mdb.ShowCustomNonModalMessageBox(owner, message.Caption, message.Text, message.CustomButtons, message.Icon, message.DefaultButtonIndex)
    End Sub

    <Obsolete("Use CustomShowDialog instead", False)> _
    Public Shared Function CustomMessageBox(ByVal message As Message) As Integer
      Return CustomShowDialog(message.Caption, message.Text, message.CustomButtons, message.Icon, message.DefaultButtonIndex, message.CancelButtonIndex, message.CloseButtonIndex)
    End Function
    Public Shared Function CustomShowDialog(ByVal message As Message) As Integer
      Using mdb As New MessageDialogBox

        Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
        If owner Is Nothing Then
          Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
        End If
        Return mdb.ShowCustomMessageBox(owner, message.Caption, message.Text, message.CustomButtons, message.Icon, message.DefaultButtonIndex, message.CancelButtonIndex, message.CloseButtonIndex)
      End Using
    End Function

    Public Shared Sub CustomShow(ByVal message As Message)
      Dim mdb As New MessageDialogBox

      Dim owner As System.Windows.Forms.Form = DialogBoxManager.Instance.GetTopForm
      If owner Is Nothing Then
        Throw New DialogBoxException(DialogBoxExceptionType.UnknownOwnerForm)
      End If
      mdb.ShowCustomNonModalMessageBox(owner, message.Caption, message.Text, message.CustomButtons, message.Icon, message.DefaultButtonIndex)
    End Sub

    ''' <summary>
    ''' Get the DialogResult returned if the message box is closed without user controlling.
    ''' </summary>
    ''' <param name="buttons">MessageBoxButtons for the dialog.</param>
    ''' <returns>DialogResult.</returns>
    Public Shared Function GetCloseReply(ByVal buttons As MessageBoxButtons) As DialogResult
      Dim buttonString As String = Nothing
      Dim cancelButtonIndex As Integer
      Dim closeButtonIndex As Integer
      Dim replyArray() As DialogResult = Nothing

      TranslateMessageBoxButtonCode(buttons, buttonString, cancelButtonIndex, cancelButtonIndex, closeButtonIndex, replyArray)
      ' Returns the reply at the close index: Abort for AbortRetryIgnore, OK for OK, Cancel for
      ' OKCancel, RetryCancel and YesNoCancel, and No for YesNo.
      Return replyArray(closeButtonIndex)
    End Function

    ' TranslateMessageBoxButtonCode
    ' translates MessageBoxButtons enumuration to Buttons Definition string (in our customized style) and accessory information.
    Private Shared Sub TranslateMessageBoxButtonCode(ByVal buttons As MessageBoxButtons, ByRef buttonString As String, ByRef defaultButtonIndex As Integer, ByRef cancelButtonIndex As Integer, ByRef closeButtonIndex As Integer, ByRef replyArray() As System.Windows.Forms.DialogResult)
      ' Labels come from the "Windows.Forms" resources embedded in this assembly. A missing key
      ' returns Nothing, which makes CreateButtons throw at Split.
      Dim resMngr As New ResourceManager("Windows.Forms", System.Reflection.Assembly.GetExecutingAssembly)

      ' -1 means no default or cancel button, and callers skip negative indices. closeButtonIndex
      ' has no such value and is set in every branch.
      defaultButtonIndex = -1
      cancelButtonIndex = -1
      ' Labels in each resource string must come in the same order as replyArray below, because
      ' reply i is stored on button i.
      Select Case buttons
        Case MessageBoxButtons.AbortRetryIgnore
          buttonString = resMngr.GetString(_ABORT_RETRY_IGNORE)
          defaultButtonIndex = 0
          ' This set has no cancel button, so closing without a click yields Abort.
          closeButtonIndex = 0
          ReDim replyArray(2)
          replyArray(0) = DialogResult.Abort
          replyArray(1) = DialogResult.Retry
          replyArray(2) = DialogResult.Ignore
        Case MessageBoxButtons.OK
          buttonString = resMngr.GetString(_OK)
          defaultButtonIndex = 0
          cancelButtonIndex = 0
          closeButtonIndex = 0
          ReDim replyArray(0)
          replyArray(0) = DialogResult.OK
        Case MessageBoxButtons.OKCancel
          buttonString = resMngr.GetString(_OK_CANCEL)
          defaultButtonIndex = 0
          cancelButtonIndex = 1
          closeButtonIndex = 1
          ReDim replyArray(1)
          replyArray(0) = DialogResult.OK
          replyArray(1) = DialogResult.Cancel
        Case MessageBoxButtons.RetryCancel
          buttonString = resMngr.GetString(_RETRY_CANCEL)
          defaultButtonIndex = 0
          cancelButtonIndex = 1
          closeButtonIndex = 1
          ReDim replyArray(1)
          replyArray(0) = DialogResult.Retry
          replyArray(1) = DialogResult.Cancel
        Case MessageBoxButtons.YesNo
          buttonString = resMngr.GetString(_YES_NO)
          defaultButtonIndex = 0
          ' No cancel button, so a title-bar close returns No.
          closeButtonIndex = 1
          ReDim replyArray(1)
          replyArray(0) = DialogResult.Yes
          replyArray(1) = DialogResult.No
        Case MessageBoxButtons.YesNoCancel
          buttonString = resMngr.GetString(_YES_NO_CANCEL)
          defaultButtonIndex = 0
          cancelButtonIndex = 2
          closeButtonIndex = 2
          ReDim replyArray(2)
          replyArray(0) = DialogResult.Yes
          replyArray(1) = DialogResult.No
          replyArray(2) = DialogResult.Cancel
        ' Values outside the enum fall back to a single OK button.
        Case Else
          buttonString = resMngr.GetString(_OK)
          defaultButtonIndex = 0
          cancelButtonIndex = 0
          closeButtonIndex = 0
          ReDim replyArray(0)
          replyArray(0) = DialogResult.OK
      End Select
    End Sub

    ''' <summary>
    ''' Initialize the creation of the dialog box.
    ''' </summary>
    Sub New()
      MyBase.New()
      InitializeComponent()
      AddHandler Me.Disposed, AddressOf ReleaseIcon
    End Sub

    ' ReleaseIcon
    ' Frees the icon bitmap created by SetupIcon when the form is disposed.
    Private Sub ReleaseIcon(ByVal sender As Object, ByVal e As EventArgs)
      If _iconPictureBox.Image IsNot Nothing Then
        _iconPictureBox.Image.Dispose()
      End If
    End Sub

    Private Declare Function MessageBeep Lib "user32" (ByVal wType As Integer) As Integer

    ' SetupIcon
    ' Extracts the icon and creates the PictureBox.
    Private Sub SetupIcon(ByVal icon As MessageBoxIcon)
      Dim type As Integer

      ' Made visible first; the Else branch hides it again.
      _iconPictureBox.Visible = True
      Select Case (icon)
        Case MessageBoxIcon.Information
          _iconPictureBox.Image = SystemIcons.Asterisk.ToBitmap
          type = MB_ICONASTERISK
        Case MessageBoxIcon.Error
          _iconPictureBox.Image = SystemIcons.Error.ToBitmap
          type = MB_ICONHAND
        Case MessageBoxIcon.Warning
          _iconPictureBox.Image = SystemIcons.Exclamation.ToBitmap
          type = MB_ICONEXCLAMATION
        Case MessageBoxIcon.Question
          _iconPictureBox.Image = SystemIcons.Question.ToBitmap
          type = MB_ICONQUESTION
        Case Else
          _iconPictureBox.Visible = False
          type = MB_OK
          Return
      End Select
      'activate beeb
      _iconPictureBox.Location = New Point(_MARGINAL, _MARGINAL)
      ' Each recognized icon plays its matching system sound. The Else branch returns before this,
      ' so an icon of None is silent.
      MessageBeep(type)
    End Sub

    ' CalculateTextLayout
    ' Computes the space needed to display the text, and reformats it accordingly with the help of StringFormat.
    Private Sub CalculateTextLayout(ByVal message As String)
      Dim graphics As Graphics
      Dim boundedRight As Integer
      Dim measuredSize As SizeF

      ' default the message to the Return to prevent funny characters in a pure LF text
      _messageText = message.Replace(ControlChars.CrLf, ControlChars.Lf)

      ' Calculate the initial rectangle
      If _iconPictureBox.Image Is Nothing Then
        _messageRectangle.Location = New Point(_MARGINAL, _MARGINAL)
        boundedRight = 0
      Else
        _messageRectangle.Location = _iconPictureBox.Location
        ' The text starts level with the icon's top, one margin to its right.
        _messageRectangle.Offset(_iconPictureBox.Width + _MARGINAL, 0)
        ' Width taken by the icon column, e.g. 10 + 32 + 10 = 52 for a 32-pixel icon; zero when
        ' there is no icon.
        boundedRight = _iconPictureBox.Left + _iconPictureBox.Width + _MARGINAL
      End If

      Dim oldSize As New Size(0, 0)

      ' calculate the NoWrap case
      _messageStringFormat = New StringFormat(StringFormatFlags.NoWrap)
      ' Measured with the same flags OnPaint later draws with, so the measured size matches the
      ' drawn text.
      If Me.RightToLeft = RightToLeft.Yes Then
        _messageStringFormat.FormatFlags = _messageStringFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft
      End If

      graphics = Me.CreateGraphics
      measuredSize = graphics.MeasureString(_messageText, Me.Font, New PointF(0, 0), _messageStringFormat)
      ' Rounded up so the last partial pixel of text is not clipped by the rectangle.
      _messageRectangle.Size = New Size(Math.Ceiling(measuredSize.Width), Math.Ceiling(measuredSize.Height))


      ' Test to see if the text fits in 3/5 of the working area.
      If _messageRectangle.Size.Width + boundedRight > SystemInformation.WorkingArea.Size.Width * 3 / 5 Then

        ' whoops it doesn't fit.  Leave space for an icon if needed and do best fit wrapping
        _messageStringFormat = New StringFormat
        If Me.RightToLeft = RightToLeft.Yes Then
          _messageStringFormat.FormatFlags = _messageStringFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft
        End If

        ' Rewraps at the remaining width, e.g. CInt(1152.0) - 52 = 1100 pixels. The measured width
        ' may come out narrower than that limit, and the height grows with each wrapped line.
        measuredSize = graphics.MeasureString(_messageText, Me.Font, CInt(SystemInformation.WorkingArea.Size.Width * 3 / 5) - boundedRight, _messageStringFormat)
        _messageRectangle.Size = New Size(Math.Ceiling(measuredSize.Width), Math.Ceiling(measuredSize.Height))

      End If

      graphics.Dispose()
    End Sub

    ''' <summary>
    ''' CreateButtons
    ''' Create the column of buttons from the buttons defination string.
    ''' </summary>
    ''' <param name="buttons">Buttons defination string, with items delimeted by "|"</param>
    Private Sub CreateButtons(ByVal buttons As String)
      Dim graphics As Graphics
      Dim buttonSize As Size
      Dim buttonLocation As Point
      Dim measuredSize As SizeF
      Dim stringFormat As StringFormat
      Dim i As Integer
      Dim button As Button

      ' Each "|"-separated item becomes one button, in order, and its zero-based position is the
      ' reply for custom sets: "Save|Discard|Cancel" gives replies 0, 1 and 2. Split returns one
      ' item even for an empty string, so there is always at least one button. Labels cannot
      ' contain "|", and a Nothing string throws here.
      Dim buttonString() As String = buttons.Split("|".ToCharArray)
      Dim buttonRowLength As Integer = 0

      ReDim _buttonArray(buttonString.GetUpperBound(0))

      stringFormat = New StringFormat(StringFormatFlags.NoWrap)
      If Me.RightToLeft = RightToLeft.Yes Then
        stringFormat.FormatFlags = stringFormat.FormatFlags Or StringFormatFlags.DirectionRightToLeft
      End If

      graphics = Me.CreateGraphics
      For i = 0 To buttonString.GetUpperBound(0)
        'layout
        button = New Button
        _buttonArray(i) = button
        button.Text = buttonString(i)
        ' TabIndex and Tag start as the position. SetDefaultButton may reorder TabIndex, and
        ' standard sets replace Tag.
        button.TabIndex = i
        button.Tag = i
        button.Name = "Button" + i.ToString

        'make sure the Button's Size is AT LEAST the standard size + margin
        measuredSize = graphics.MeasureString(buttonString(i), Me.Font, New PointF(0, 0), stringFormat)
        buttonSize = Size.Ceiling(measuredSize)
        buttonSize.Width += SystemInformation.Border3DSize.Width * 2 + _BUTTON_INTERIOR_X_MARGINAL * 2
        buttonSize.Height += SystemInformation.Border3DSize.Height * 2 + _BUTTON_INTERIOR_Y_MARGINAL * 2
        ' Example: a caption measuring 40 by 13 with a 2-pixel 3D border becomes 40 + 4 + 4 = 48
        ' by 13 + 4 + 2 = 19. That is then raised to the 80 by 24 minimum.
        button.Size = New Size(Math.Max(_DEFAULT_BUTTON_WIDTH, buttonSize.Width), Math.Max(_DEFAULT_BUTTON_HEIGHT, buttonSize.Height))

        ' Each button adds its width plus one gap, and the trailing gap is removed after the loop.
        ' Example: three 80-pixel buttons give 3 * (80 + 6) - 6 = 252.
        buttonRowLength += button.Size.Width + _BUTTON_MARGINAL

        AddHandler button.Click, New EventHandler(AddressOf Button_Click)
      Next

      'Two much margins were added in the loop, remove them here
      buttonRowLength -= _BUTTON_MARGINAL

      graphics.Dispose()

      ' a rough first pass at placement
      buttonLocation = New Point(_MARGINAL, Math.Max(_iconPictureBox.Location.Y + _iconPictureBox.Height, _messageRectangle.Bottom) + _MARGINAL_ABOVE_BUTTONS)
      If _iconPictureBox.Image Is Nothing Then
        ' The hidden PictureBox keeps its designer location and size, so without an icon only the
        ' text bottom decides where the button row goes.
        buttonLocation.Y = _messageRectangle.Bottom + _MARGINAL_ABOVE_BUTTONS
      End If

      ' A row as wide as the text or wider stays at the left margin; Initialize then widens the
      ' client area from the last button.
      If buttonRowLength < _messageRectangle.Right - _MARGINAL Then
        ' 2nd pass placement improvement, center row of buttons
        buttonLocation.X = buttonLocation.X + (_messageRectangle.Right - _MARGINAL) \ 2 - buttonRowLength \ 2
      End If

      For Each button In _buttonArray
        button.Location = buttonLocation
        buttonLocation.X = buttonLocation.X + _BUTTON_MARGINAL + button.Size.Width
      Next

      Me.Controls.AddRange(_buttonArray)
    End Sub

    ''' <summary>
    ''' Initializes the MessageBox (graphical) components.
    ''' </summary>
    ''' <param name="title">Title of the dialog.</param>
    ''' <param name="message">Message of the dialog.</param>
    ''' <param name="buttons">Buttons definition string of the dialog.</param>
    ''' <param name="icon">MessageBox icon to be displayed.</param>
    Private Sub Initialize(ByVal title As String, ByVal message As String, ByVal buttons As String, ByVal icon As MessageBoxIcon)

      'setup caption
      If title Is Nothing Then
        'use default titile
        Me.Text = ConfigurationManager.Instance.GetDefaultSetting(_MESSAGE_CAPTION, System.Windows.Forms.Application.ProductName)
      Else
        ' Only Nothing selects the configured default caption; an empty string is kept and gives
        ' an empty title bar.
        Me.Text = title
      End If

      'setup icon
      SetupIcon(icon)

      'setup message
      CalculateTextLayout(message)
      ' SetupIcon ran first and leaves Image Nothing for an unsupported icon; this check and
      ' CalculateTextLayout both rely on that.
      If _iconPictureBox.Image IsNot Nothing Then
        If _iconPictureBox.Height > _messageRectangle.Height Then
          ' When the icon is taller, the text moves down to center on it. Example: a 32-pixel icon
          ' and a 13-pixel line move the text 32 \ 2 - 13 \ 2 = 16 - 6 = 10 pixels.
          _messageRectangle.Offset(0, _iconPictureBox.Height \ 2 - _messageRectangle.Height \ 2)
        Else
          _iconPictureBox.Location = New Point(_iconPictureBox.Left, _iconPictureBox.Top + _messageRectangle.Height \ 2 - _iconPictureBox.Height \ 2)
        End If
      End If
      ' Must run after CalculateTextLayout and the vertical centering above, because button
      ' placement reads _messageRectangle.Bottom and Right.
      CreateButtons(buttons)

      'calculate client area
      Dim sizeClient As Size
      ' Height comes from the first button because all buttons share one Y. Width is the larger of
      ' the text's right edge and the last button's right edge, each plus the margin. _buttonArray
      ' always has at least one button, so index 0 exists.
      sizeClient = New Size(_messageRectangle.Right + _MARGINAL, _buttonArray(0).Top + _buttonArray(0).Height + _MARGINAL)
      ' Buttons are placed left to right, so the last one has the rightmost edge.
      With _buttonArray(_buttonArray.GetUpperBound(0))
        sizeClient.Width = Math.Max(sizeClient.Width, .Left + .Width + _MARGINAL)
      End With
      Me.ClientSize = sizeClient

    End Sub

    ''' <summary>
    ''' Overloaded Initialize method
    ''' </summary>
    ''' <param name="title">Title of the Dialog</param>
    ''' <param name="message">Message of the dialog.</param>
    ''' <param name="buttons">MessageBoxButton of the dialog</param>
    ''' <param name="icon">MessageBox icon to be displayed.</param>
    Private Sub Initialize(ByVal title As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
      Dim tmpButtons As String
      Dim cancelButtonIndex As Integer
      Dim closeButtonIndex As Integer
      Dim defaultButtonIndex As Integer
      Dim replyArray() As DialogResult = Nothing

      tmpButtons = Nothing

      TranslateMessageBoxButtonCode(buttons, tmpButtons, defaultButtonIndex, cancelButtonIndex, closeButtonIndex, replyArray)
      Initialize(title, message, tmpButtons, icon)
      ' Every standard set translates to default 0; the defaultButton overloads override it
      ' afterwards.
      If defaultButtonIndex >= 0 Then
        SetDefaultButton(defaultButtonIndex)
      End If
      If cancelButtonIndex >= 0 Then
        ' Escape clicks this button, so its Click sets the reply just as a mouse click would.
        Me.CancelButton = _buttonArray(cancelButtonIndex)
        ' GetReply uses this when the form is closed from the title bar.
        Me._cancelButtonIndex = cancelButtonIndex
      End If
      Me._closeButtonIndex = closeButtonIndex
      Dim replyIndex As Integer
      For replyIndex = 0 To replyArray.GetUpperBound(0)
        ' Standard sets replace the position Tag from CreateButtons with the DialogResult.
        ' Button_Click and GetReply therefore return DialogResult values here, but plain button
        ' positions for custom sets. The resource string must split into at least as many items as
        ' replyArray has, or this loop indexes past _buttonArray.
        _buttonArray(replyIndex).Tag = replyArray(replyIndex)
      Next replyIndex
    End Sub

    ''' <summary>
    ''' Gets the return value of the MessageBox corresponding to the button pushed by the user.
    ''' </summary>
    ''' <returns>The dialog's return value.</returns>
    Protected Function GetReply() As Integer

      ' A clicked button always wins: Button_Click copied its Tag here. Only when no button was
      ' clicked (a title-bar close, or a dialog never shown after a setup error) does the fallback
      ' below pick the cancel or close reply.
      If _clickedButtonReply >= 0 Then Return _clickedButtonReply

      ' user did not actually click on a button (clicked on box or ESC or something else)
      If DialogResult = DialogResult.Cancel AndAlso _cancelButtonIndex >= 0 Then
        ' supply cancel button reply if clicked cancel and there is a cancel button
        Return CType(_buttonArray(_cancelButtonIndex).Tag, Integer)
      End If
      ' return the close button reply if clicked on box or ESC and there is no cancel button
      Return CType(_buttonArray(_closeButtonIndex).Tag, Integer)

    End Function

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">Owner of the dialog.</param>
    ''' <param name="message">Message text to display in the MessageBox.</param>
    ''' <param name="buttons">Buttons of the dialog box.</param>
    ''' <param name="icon">Icon of the dialog box.</param>
    ''' <returns>The user choice.</returns>
    Protected Function ShowMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      'setup everything
      Try
        Initialize(Nothing, message, buttons, icon)
        'run dialog
        ShowDialog(owner)
      Catch ex As Exception
        ' Errors during setup or display are shown against owner and not rethrown; the caller
        ' still gets GetReply's value.
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try

      'return their choice
      Return GetReply()
    End Function

    ''' <summary>
    ''' Returns as soon as the form is shown, and the caller gets no reply; a button click only
    ''' closes the form.
    ''' </summary>
    Protected Sub ShowNonModalMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
      Try
        'setup everything
        Initialize(Nothing, message, buttons, icon)

        'run dialog
        Me.Show(owner)

      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">Owner of the dialog box.</param>
    ''' <param name="caption">Caption of the MessageBox.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="buttons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    ''' <returns>The dialog result.</returns>
    Protected Function ShowMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
      'setup everything
      Try
        Initialize(caption, message, buttons, icon)

        'run dialog
        ShowDialog(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try

      'return their choice
      Return GetReply()
    End Function

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">Owner of the dialog box.</param>
    ''' <param name="caption">Caption of the MessageBox.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="buttons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    Protected Sub ShowNonModalMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
      Try
        'setup everything
        Initialize(caption, message, buttons, icon)

        'run dialog
        Me.Show(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">Owner of the dialog.</param>
    ''' <param name="message">Text of the MessageBox.</param>
    ''' <param name="buttons">Buttons of the MessageBox.</param>
    ''' <param name="icon">Icon of the MessageBox.</param>
    ''' <param name="defaultButton">Button that can be used to fire the default action.</param>
    ''' <returns>The user choice.</returns>
    Protected Function ShowMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Try
        'setup everything
        Initialize(Nothing, message, buttons, icon)
        ' Button1 to Button3 map to indices 0 to 2 and override the default of 0 set by
        ' Initialize. An index past the last button throws in SetDefaultButton. The Catch then
        ' reports it, ShowDialog is skipped, and GetReply returns the close reply.
        Select Case defaultButton
          Case MessageBoxDefaultButton.Button1
            SetDefaultButton(0)
          Case MessageBoxDefaultButton.Button2
            SetDefaultButton(1)
          Case MessageBoxDefaultButton.Button3
            SetDefaultButton(2)
        End Select

        'run dialog
        ShowDialog(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try

      'return their choice
      Return GetReply()
    End Function

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">Owner of the dialog.</param>
    ''' <param name="message">Text of the MessageBox.</param>
    ''' <param name="buttons">Buttons of the MessageBox.</param>
    ''' <param name="icon">Icon of the MessageBox.</param>
    ''' <param name="defaultButton">Button that can be used to fire the default action.</param>
    Protected Sub ShowNonModalMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton)
      Try
        'setup everything
        Initialize(Nothing, message, buttons, icon)
        Select Case defaultButton
          Case MessageBoxDefaultButton.Button1
            SetDefaultButton(0)
          Case MessageBoxDefaultButton.Button2
            SetDefaultButton(1)
          Case MessageBoxDefaultButton.Button3
            SetDefaultButton(2)
        End Select

        'run dialog
        Me.Show(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">owner of the dialog box.</param>
    ''' <param name="caption">Caption of the MessageBox.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="buttons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    ''' <param name="defaultButton">Button that can be used to fire the default action.</param>
    ''' <returns>The user choice.</returns>
    Protected Function ShowMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton) As DialogResult
      Try
        'setup everything
        Initialize(caption, message, buttons, icon)
        Select Case defaultButton
          Case MessageBoxDefaultButton.Button1
            SetDefaultButton(0)
          Case MessageBoxDefaultButton.Button2
            SetDefaultButton(1)
          Case MessageBoxDefaultButton.Button3
            SetDefaultButton(2)
        End Select

        'run dialog
        ShowDialog(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try

      'return their choice
      Return GetReply()
    End Function

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">Owner of the dialog box.</param>
    ''' <param name="caption">Caption of the MessageBox.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="buttons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    ''' <param name="defaultButton">Button that can be used to fire the default action.</param>
    Protected Sub ShowNonModalMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal [defaultButton] As MessageBoxDefaultButton)
      Try
        'setup everything
        Initialize(caption, message, buttons, icon)
        Select Case defaultButton
          Case MessageBoxDefaultButton.Button1
            SetDefaultButton(0)
          Case MessageBoxDefaultButton.Button2
            SetDefaultButton(1)
          Case MessageBoxDefaultButton.Button3
            SetDefaultButton(2)
        End Select

        'run dialog
        Me.Show(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">owner of the dialog box.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="customButtons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    ''' <param name="defaultButtonIndex">Index of the default button in the buttons string.</param>
    ''' <param name="cancelButtonIndex">Index of the cancel button in the buttons string.</param>
    ''' <param name="closeButtonIndex">Index of the reply from the closing button in the buttons string.</param>
    ''' <returns>The user choice.</returns>
    Protected Function ShowCustomMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal customButtons As String, ByVal icon As MessageBoxIcon, ByVal defaultButtonIndex As Integer, ByVal cancelButtonIndex As Integer, ByVal closeButtonIndex As Integer) As Integer
      Try
        'setup everything
        Initialize(Nothing, message, customButtons, icon)
        If defaultButtonIndex >= 0 Then
          SetDefaultButton(defaultButtonIndex)
        End If
        If cancelButtonIndex >= 0 Then
          Me._cancelButtonIndex = cancelButtonIndex
          Me.CancelButton = _buttonArray(cancelButtonIndex)
        End If
        ' GetReply reads this index when no button was clicked.
        Me._closeButtonIndex = closeButtonIndex

        ShowDialog(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try

      'return their choice
      Return GetReply()
    End Function

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">owner of the dialog box.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="customButtons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    ''' <param name="defaultButtonIndex">Index of the default button in the buttons string.</param>
    Protected Sub ShowCustomNonModalMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal message As String, ByVal customButtons As String, ByVal icon As MessageBoxIcon, ByVal defaultButtonIndex As Integer)
      Try
        'setup everything
        Initialize(Nothing, message, customButtons, icon)
        If defaultButtonIndex >= 0 Then
          SetDefaultButton(defaultButtonIndex)
        End If

        Me.Show(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">owner of the dialog box.</param>
    ''' <param name="caption">Caption of the MessageBox.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="customButtons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    ''' <param name="defaultButtonIndex">Index of the default button in the buttons string.</param>
    ''' <param name="cancelButtonIndex">Index of the cancel button in the buttons string.</param>
    ''' <param name="closeButtonIndex">Index of the reply from the closing button in the buttons string.</param>
    ''' <returns>The user choice.</returns>
    Protected Function ShowCustomMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal customButtons As String, ByVal icon As MessageBoxIcon, ByVal defaultButtonIndex As Integer, ByVal cancelButtonIndex As Integer, ByVal closeButtonIndex As Integer) As Integer
      Try
        'setup everything
        Initialize(caption, message, customButtons, icon)
        If defaultButtonIndex >= 0 Then
          SetDefaultButton(defaultButtonIndex)
        End If
        If cancelButtonIndex >= 0 Then
          ' Lets GetReply map a title-bar close to the cancel button's reply.
          Me._cancelButtonIndex = cancelButtonIndex
          Me.CancelButton = _buttonArray(cancelButtonIndex)
        End If
        Me._closeButtonIndex = closeButtonIndex
        ShowDialog(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try

      'return their choice
      Return GetReply()
    End Function

    ''' <summary>
    ''' Overloaded Methods to handle the different kind of dialog to display.
    ''' </summary>
    ''' <param name="owner">owner of the dialog box.</param>
    ''' <param name="caption">Caption of the MessageBox.</param>
    ''' <param name="message">Message of the MessageBox.</param>
    ''' <param name="customButtons">Buttons to display on the MessageBox.</param>
    ''' <param name="icon">Icon to display on the MessageBox.</param>
    ''' <param name="defaultButtonIndex">Index of the default button in the buttons string.</param>
    Protected Sub ShowCustomNonModalMessageBox(ByVal owner As System.Windows.Forms.Form, ByVal caption As String, ByVal message As String, ByVal customButtons As String, ByVal icon As MessageBoxIcon, ByVal defaultButtonIndex As Integer)
      Try
        'setup everything
        Initialize(caption, message, customButtons, icon)
        If defaultButtonIndex >= 0 Then
          SetDefaultButton(defaultButtonIndex)
        End If
        Me.Show(owner)
      Catch ex As Exception
        ExceptionManager.Instance.ShowDialog(owner, ex)
      End Try
    End Sub

    ' SetDefaultButton
    ' Sets the Tab order and the AcceptButton to provide the user with the default action to take.
    Private Sub SetDefaultButton(ByVal defaultButtonIndex As Integer)
      Dim i As Integer
      ' set the tab order with the message box as the reference
      For i = 0 To _buttonArray.GetUpperBound(0)
        ' Rotates the tab order so the default button gets TabIndex 0 and the rest follow in turn.
        ' Example with 3 buttons and default 1: button 1 gets 0, button 2 gets 1, button 0 gets 2.
        ' Mod keeps this loop in range, but AcceptButton below indexes directly, so
        ' defaultButtonIndex must be between 0 and the button count minus 1.
        _buttonArray((defaultButtonIndex + i) Mod (_buttonArray.Length)).TabIndex = i
      Next i
      ' set default button
      AcceptButton = _buttonArray(defaultButtonIndex)
    End Sub

    ''' <summary>
    ''' Overrides OnPaint.
    ''' Paints the text to the RectangleArea.
    ''' </summary>
    ''' <param name="e">Pointer on the graphic drawing area to paint the text to.</param>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
      ' Draws with the rectangle and StringFormat from CalculateTextLayout, so the wrapping
      ' matches the space the layout reserved.
      e.Graphics.DrawString(_messageText, Me.Font, SystemBrushes.ControlText, _messageRectangle, _messageStringFormat)
    End Sub

    Private _messageText As String
    Private _messageRectangle As Rectangle
    Private _messageStringFormat As StringFormat

    Private _buttonArray() As Button
    ''' <summary>
    ''' -1 means no button was clicked.
    ''' </summary>
    Private _clickedButtonReply As Integer = -1
    ''' <summary>
    ''' Used only when no button was clicked; 0 points at the first button.
    ''' </summary>
    Private _closeButtonIndex As Integer = 0
    ''' <summary>
    ''' -1 means there is no cancel button.
    ''' </summary>
    Private _cancelButtonIndex As Integer = -1

    ' Button_Click
    ' Saves the clicked button's reply and closes the dialog.
    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
      Dim clickedButton As Button = CType(sender, Button)
      ' Tag holds the button position for custom sets or the DialogResult for standard sets;
      ' either is read as an Integer.
      _clickedButtonReply = CType(clickedButton.Tag, Integer)
      ' For a modal dialog Close ends ShowDialog and hides the form without disposing it, so
      ' GetReply can still read _buttonArray afterwards. A form shown with Show is disposed by
      ' Close.
      Me.Close()
    End Sub

  End Class 'MessageDialogBox

End Namespace 'Solrato.Windows.Forms
