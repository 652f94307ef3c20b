Imports System.Text
Imports Solrato.X100.Net.NamedPipe
Imports Solrato.XmlManagement
Imports Solrato.ExceptionManagement
Imports Solrato.MessageManagement
Imports Solrato.LogManagement
Imports System.Threading
Imports System.Reflection

''' <summary>
''' Help window driven by instructions from the control software. Incoming pipe text is stored in
''' Instruction and handed to the UI thread through _showTopicTimer. User resizing, closing and
''' tutorial toggles are reported back as one-element XML messages.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' Log for the class that makes use of it.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _log As log4net.ILog

    ''' <summary>
    ''' Used in to detect the occurance of an Exception
    ''' </summary>
    ''' <remarks></remarks>
    Private _exception As Exception

    ''' <summary>
    ''' Communication channel to Control Software
    ''' </summary>
    ''' <remarks></remarks>
    Private _clientConnection As ClientPipe

    ''' <summary>
    ''' Communication channel to Help Navigator
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _serverConnection As ServerPipe

    ''' <summary>
    ''' The meanings of _receivedWidth, _receivedHeight,
    ''' _receivedX and _receivedY are explained in source
    ''' All the others are set via the corresponding command
    ''' line parameters (width, height, x coordinate of the
    ''' first screen in multiscreen setup)
    ''' </summary>
    ''' <remarks></remarks>
    Private _startUpX As Integer
    Private _startupWidth As Integer
    Private _startupHeight As Integer
    Private _receivedWidth As Integer
    Private _receivedHeight As Integer

    ''' <summary>
    ''' _receivedX and _receivedY are set in multiscreen setup
    ''' for the offset on the second screen: _receivedX get the
    ''' value _startUpX (width of the first screen)
    ''' </summary>
    ''' <remarks></remarks>
    Private _receivedX As Integer
    Private _receivedY As Integer

    Private _disconnected As Boolean
    Private _tutorialMode As Boolean
    Private _stayOnTop As Boolean
    Private _indexFile As String
    Private _contentFile As String
    Private _tutorialFile As String
    Private _documentCompleted As Boolean
    Private _beginUpdate As Boolean

    ''' <summary>
    ''' Helps to detect the occurance of a new message from Control Software.
    ''' </summary>
    ''' <remarks></remarks>
    Private _instruction As String = ""
    ''' <summary>
    ''' Written on the pipe's event thread and read on the UI thread, hence the lock on every
    ''' access.
    ''' </summary>
    Private Property Instruction() As String
        Get
            SyncLock Me
                Return _instruction
            End SyncLock
        End Get
        Set(ByVal value As String)
            SyncLock Me
                _instruction = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' default constructor is just here for the designer view
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
        InitializeForm()
    End Sub

    ' Standard value for the .ini file used by the MessageManager class to 
    ' determine where to look for the messages sections. When the Message-
    ' Manager class is used, more settings sections can be specified.
    Private Const _MESSAGES_SECTION As String = "messages"

    ' Key in the "messages" section for displaying the error message if
    ' no sufficient arguments are given in Main().
    Private Const _ARGUMENTS_MISSING As String = "argumentsMissing"

    ' Key in the "messages" section for a general error.
    Private Const _GENERAL_MESSAGE As String = "general"

    Public Sub New(ByVal mainPage As String, ByVal inChannelName As String, ByVal outChannelName As String, ByVal startupX As Integer, ByVal startupWidth As Integer, ByVal startupHeight As Integer, ByVal tutorialMode As Boolean)


        Dim message As New StringBuilder

        InitializeComponent()

        Try

            _log = LogManager.GetLogger(MethodInfo.GetCurrentMethod().DeclaringType)
            _tutorialMode = tutorialMode
            ' While True, setting Checked below does not run the CheckedChanged handler, so no
            ' page is loaded and no tutorialMode message is sent during construction.
            _beginUpdate = True
            If _tutorialMode Then
                _tutorialToolStripButton.Visible = True
                _tutorialToolStripButton.Checked = True
                _tutorialToolStripButton.Text = "Leave Tutorial"
                _tutorialToolStripButton.BackColor = Color.Yellow
            Else
                _tutorialToolStripButton.Visible = False
                _tutorialToolStripButton.Checked = False
                _tutorialToolStripButton.Text = "Start Tutorial"
                _tutorialToolStripButton.BackColor = SystemColors.Control
            End If

            ' Startup parameter should not be 0, because the form has not been initialized
            ' yet and although the minimum sizes are given at the designer, the form shows
            ' up with width 0 and height something around 20. Then after the form is fully
            ' initialized it shrinks down to the size of what I think are the default values.
            ' At least height is default; To be clean, the width parameter should be used for
            ' that purpose as well.
            _startUpX = startupX
            _startupWidth = startupWidth
            _startupHeight = startupHeight
            ' The startup size becomes the smallest size the user can drag the window to. Zeros
            ' leave no minimum.
            MinimumSize = New Size(_startupWidth, _startupHeight)
            _clientConnection = New ClientPipe(outChannelName)
            _serverConnection = New ServerPipe(inChannelName, False)
            _serverConnection.Start()

            _documentCompleted = False

            ' sending this url triggers the _contentwebBrowser_DocumentCompleted Event
            ShowPage(mainPage)

            ' The thread hangs here until the first page is loaded. Then the Control Software is
            ' notified with a help message. If this message is sent before the page is loaded,
            ' the timing game goes sometimes wrong, and webbrowser1 remains not loaded although
            ' control software has already sent a help message with the page to be loaded.

            While Not _documentCompleted
                Thread.Sleep(100)
                Application.DoEvents()
            End While

            ' This message activates the initial help items in control software.
            SendMessage("<connect />")

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        Finally
            ' Cleared in Finally so the tutorial button still reacts if startup failed part way.
            _beginUpdate = False
        End Try

    End Sub

    ''' <summary>
    ''' The entry point for this application.
    ''' </summary>
    ''' <param name="args">An array of arguments passed from the main application.</param>
    ''' <remarks>
    ''' The given array of arguments must contain exactly 8 items. If not the application is closed with an error message.\n
    ''' The order of the arguments determine the parking location (index) of the specific argument value.\n
    ''' The index order of the given arguments is as follows: parentWindow, mainPage, inChannelName, outChannelName, startupX, startupWidth, startupHeight, tutorialMode.
    ''' </remarks>
    <STAThread()> _
    Public Shared Sub Main(ByVal args As String())
        Try
            ' Test the weather there are enough arguments.
            If args IsNot Nothing AndAlso args.Length = 8 Then
                Dim tutorialMode As Boolean

                ' Only "true", in any case, turns tutorial mode on. Empty, missing or other text
                ' means off.
                If Not String.IsNullOrEmpty(args(7)) AndAlso args(7).ToLower.Equals("true") Then
                    tutorialMode = True
                Else
                    tutorialMode = False
                End If

                ' Non-numeric size or position arguments throw here and end in the general error
                ' message below.
                Dim helpForm As MainForm = New MainForm(args(1), args(2), args(3),
                                                        CType(args(4), Integer),
                                                        CType(args(5), Integer),
                                                        CType(args(6), Integer),
                                                        tutorialMode)

                ' Delivers the handle of the Control Software's parent window, 
                ' to attach this application window to the parent.
                Dim parentWindow As WindowParent = New WindowParent(CType(args(0), Integer))
                ' Shown with the control software's window as owner, so it stays above that
                ' window. Run returns when this form closes. Mono takes only a window of this process
                ' as owner (Form.Show throws for another process's handle): there it has none.
                helpForm.Show(If(Control.FromHandle(parentWindow.Handle) Is Nothing, Nothing, parentWindow))
                Application.Run(helpForm)

            Else
                ' Show an error message, because an insufficient number of parameters was submitted.
                Dim message As Message = MessageManager.Instance.GetMessage(_MESSAGES_SECTION, _ARGUMENTS_MISSING)
                MessageBox.Show(message.Text, message.Caption, message.Buttons, message.Icon)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)

            ' Show a general error message.
            Dim message As Message = MessageManager.Instance.GetMessage(_MESSAGES_SECTION, _GENERAL_MESSAGE)
            MessageBox.Show(message.Text, message.Caption, message.Buttons, message.Icon)
        End Try
    End Sub

    ''' <summary>
    ''' Only used by the designer constructor, where _tutorialMode is still False, so the button
    ''' starts hidden.
    ''' </summary>
    Private Sub InitializeForm()
        _tutorialToolStripButton.Visible = _tutorialMode
    End Sub

    Private Sub UpdateWidthAndLocation()
        ' make moving thread safe
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf UpdateWidthAndLocation))
            Else
                ' Fields are read when this runs on the UI thread, after the Invoke above has
                ' marshalled the call.
                Me.Location = New Point(_receivedX, _receivedY)
                Me.Width = _receivedWidth
                Me.Height = _receivedHeight
            End If
        Catch ex As Exception
            _exception = ex
            ShowExceptionMessage()
        End Try

    End Sub

    Private Sub ShowExceptionMessage()
        ' Show a message window if an exception has occured.


        If Not _exception Is Nothing Then
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf ShowExceptionMessage))
            Else
                ExceptionManager.Instance.ShowDialog(Me, _exception)
            End If
        End If

    End Sub

    ''' <summary>
    ''' One full exchange per message: connect, write UTF-8 bytes, read the reply, close. Errors are
    ''' logged here and rethrown, so each caller decides whether to continue.
    ''' </summary>
    Private Sub SendMessage(ByVal message As String)
        Try
            Dim messageBytes As Byte()

            ' Answer the Control Software with the result of the action.
            _clientConnection.Connect()

            messageBytes = System.Text.Encoding.UTF8.GetBytes(message)
            _clientConnection.WriteBytes(messageBytes)

            _clientConnection.ReadBytes()

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
            Throw
        Finally
            _clientConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' After a failed navigation the same call is tried exactly once more. A second failure goes to
    ''' the caller.
    ''' </summary>
    Private Sub ShowPage(ByVal page As String, Optional ByVal frameName As String = Nothing)
        Try
            If frameName Is Nothing Then
                ' loads the start page
                _contentWebBrowser.Navigate(page)
            Else
                ' loads a help page
                _contentWebBrowser.Navigate(page, frameName)
            End If
        Catch ex As Exception
            If frameName Is Nothing Then
                _contentWebBrowser.Navigate(page)
            Else
                _contentWebBrowser.Navigate(page, frameName)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sent on every close, including one requested by the control software. Failures are only
    ''' logged so they cannot stop the window closing.
    ''' </summary>
    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim message As New StringBuilder

        Try
            message.Append("<close />")
            SendMessage(message.ToString())

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Re-applies the startup position (top edge at y = 0) and size once the form is loaded.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' some initialization tasks which didn't work in first constructor (I honestly don't know why!!!?)
        ' During startup the form often overrides the startup width and height with defaults
        ' width: 300 px and height: 500 px.
        Location = New Point(_startUpX, 0)
        Me.Width = _startupWidth
        Me.Height = _startupHeight

    End Sub

    Private Sub MainForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

        Dim message As New StringBuilder

        Try
            If Not _disconnected Then
                ' Example: "<resize height='600' width='490' x='1920' y='0' />". ResizeEnd is
                ' raised only when the user finishes moving or sizing, so changes applied from a
                ' resize instruction are not echoed back.
                message.Append("<resize height='" & Me.Height & "' width='" & Me.Width & "' x='" & Location.X & "' y='" & Location.Y & "' />")
                SendMessage(message.ToString())
            End If
        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    ' to make sure the timer start is thread safe
    Private Sub StartTimer()
        ' Marshalled so the Windows Forms timer is started on the UI thread and its Tick runs
        ' there.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf StartTimer))
        Else
            _showTopicTimer.Start()
        End If

    End Sub

    Private Sub _serverConnection_TextRecieved(ByVal text As String) Handles _serverConnection.TextReceived

        ' A repeat of the last instruction is dropped. It is only handled again when it contains
        ' forceshowtopic='true', matched case-insensitively but with single quotes and no spaces
        ' around the equals sign. A Nothing text clears Instruction only if it differs from the
        ' stored one.
        If Instruction Is Nothing OrElse Not Instruction.Equals(text) OrElse _
        (Not String.IsNullOrEmpty(text) AndAlso text.ToLower.Contains("forceshowtopic='true'")) Then
            Instruction = text
            StartTimer()
        End If

    End Sub

    Private Sub HandleInstruction()
        Dim closeHelpNavigator As Boolean = False

        Try
            ' Disabled so user input processed by the DoEvents calls below cannot act on the form
            ' mid-instruction. Finally always re-enables it.
            Me.Enabled = False
            Dim xmlMessage As XmlSection = New XmlSection(Instruction)

            ' "connect" is accepted without action. Root names not listed in this chain are
            ' ignored.
            If xmlMessage.Root.Name.Equals("connect") Then
            ElseIf xmlMessage.Root.Name.Equals("close") Then
                closeHelpNavigator = True
                _clientConnection.Close()
                _serverConnection.Close()
                ' The form is disabled above, and Mono ignores Close on a disabled form.
                Me.Enabled = True
                Me.Close()
            ElseIf xmlMessage.Root.Name.Equals("showHelp") Then
                ' A missing or empty page attribute shows about:blank in the "bsscright" frame.
                ' The tutorial page is used only while _tutorialMode is True.
                _contentFile = xmlMessage.GetString("@contentPage")
                _tutorialFile = xmlMessage.GetString("@tutorialPage")
                _documentCompleted = False
                If _tutorialMode Then
                    If _tutorialFile Is Nothing OrElse _tutorialFile.Length = 0 Then
                        ShowPage("about:blank", "bsscright")
                    Else
                        ShowPage(_tutorialFile, "bsscright")
                    End If
                Else
                    If _contentFile Is Nothing OrElse _contentFile.Length = 0 Then
                        ShowPage("about:blank", "bsscright")
                    Else
                        ShowPage(_contentFile, "bsscright")
                    End If
                End If
                While (Not _documentCompleted)
                    Thread.Sleep(100)
                    Application.DoEvents()
                End While
            ElseIf xmlMessage.Root.Name.Equals("resize") AndAlso Not _disconnected Then
                ' The Parent Window Coordinates are handled as global coordinates.
                _receivedY = xmlMessage.GetInteger("@y")
                _receivedX = xmlMessage.GetInteger("@x")
                _receivedWidth = xmlMessage.GetInteger("@width")
                _receivedHeight = xmlMessage.GetInteger("@height")
                UpdateWidthAndLocation()

            ElseIf xmlMessage.Root.Name.Equals("tutorialMode") Then
                ' to be sure that the tutorial button state is up to date
                _tutorialToolStripButton.Checked = xmlMessage.GetBoolean("@value")
            End If
        Catch ex As Threading.ThreadAbortException
            ' The application is only exited if the abort arrives while a close instruction is
            ' being handled.
            If closeHelpNavigator Then
                Application.Exit()
            End If

        Catch ex As Exception
            _exception = ex
            ShowExceptionMessage()
        Finally
            ' Closing the form posted the quit message, which Mono's DoEvents would take from the
            ' message loop, leaving the navigator running without a window.
            If Not closeHelpNavigator Then Application.DoEvents()
            Me.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Leaving tutorial mode also hides this button, so afterwards it comes back only through a
    ''' "gettingstarted" link or a tutorialMode instruction.
    ''' </summary>
    Private Sub _tutorialToolStripButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _tutorialToolStripButton.CheckedChanged
        Dim message As New StringBuilder

        If Not _beginUpdate Then

            Try

                _tutorialMode = _tutorialToolStripButton.Checked
                If _tutorialMode Then
                    _tutorialToolStripButton.Visible = True
                    _tutorialToolStripButton.Text = "Leave Tutorial"
                    _tutorialToolStripButton.BackColor = Color.Yellow

                    If _tutorialFile Is Nothing OrElse _tutorialFile.Length = 0 Then
                        ShowPage("about:blank", "bsscright")
                    Else
                        ShowPage(_tutorialFile, "bsscright")
                    End If

                    message.Append("<tutorialMode value='true' />")
                    SendMessage(message.ToString())

                Else
                    _tutorialToolStripButton.Visible = False
                    _tutorialToolStripButton.Text = "Start Tutorial"
                    _tutorialToolStripButton.BackColor = SystemColors.Control

                    If _contentFile Is Nothing OrElse _contentFile.Length = 0 Then
                        ShowPage("about:blank", "bsscright")
                    Else
                        ShowPage(_contentFile, "bsscright")
                    End If

                    message.Append("<tutorialMode value='false' />")
                    SendMessage(message.ToString())
                End If

            Catch ex As Exception
                _exception = ex
                ShowExceptionMessage()

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Back and forward buttons follow the browser's history after every completed document.
    ''' </summary>
    Private Sub _contentWebBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles _contentWebBrowser.DocumentCompleted
        _documentCompleted = True
        _backwardToolStripButton.Enabled = _contentWebBrowser.CanGoBack
        _forwardToolStripButton.Enabled = _contentWebBrowser.CanGoForward

    End Sub

    Private Sub _contentWebBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles _contentWebBrowser.Navigating

        ' Matching ignores case. https links and URLs containing "separatewindow" never open in
        ' the help pane. Plain http links stay in it.
        If e.Url.ToString.ToLower.Contains("https://") OrElse e.Url.ToString.ToLower.ToLower.Contains("separatewindow") Then
            e.Cancel = True
            If e.Url.ToString.ToLower.Contains("gettingstarted") Then
                _tutorialToolStripButton.Checked = True
            Else
                ' Handed to the shell, which opens the URL with the system's default handler.
                System.Diagnostics.Process.Start(e.Url.ToString)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stop before handling, so a tick raised while HandleInstruction pumps messages cannot start a
    ''' second, nested handling.
    ''' </summary>
    Private Sub _showTopicTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _showTopicTimer.Tick
        _showTopicTimer.Stop()
        HandleInstruction()
    End Sub

    Private Sub _backwardToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _backwardToolStripButton.Click
        _contentWebBrowser.GoBack()
    End Sub

    Private Sub _forwardToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _forwardToolStripButton.Click
        _contentWebBrowser.GoForward()
    End Sub

    Private Sub _printToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _printToolStripButton.Click

        Try
            ' Wait cursor only while the print dialog is open. Finally restores it even if the
            ' dialog throws.
            Me.Cursor = Cursors.WaitCursor
            ' Mono's WebBrowser has no ShowPrintDialog (it throws): the page's own print() opens
            ' the print dialog, as it does in Internet Explorer.
            _contentWebBrowser.Document.InvokeScript("print")

        Catch ex As Exception
            _exception = ex
            ShowExceptionMessage()
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

End Class

''' <summary>
''' Wraps a raw window handle so it can be passed as the owner in Form.Show.
''' </summary>
Public Class WindowParent
    Implements System.Windows.Forms.IWin32Window

    Private _hWnd As IntPtr
    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hWnd
        End Get
    End Property

    Public Sub New(ByVal hWnd As Integer)
        _hWnd = New IntPtr(hWnd)
    End Sub

End Class
