' Launches a separate help navigator process, the exe named after this assembly, and exchanges
' small XML messages with it over two named pipes. The two pipes share a random id: a client pipe
' sends commands and a server pipe receives replies and notices. The constructor starts the server
' pipe first, then launches the process, then pumps the owner's messages until the navigator sends
' <connect /> or exits. Incoming connect, close, resize and tutorialMode messages update the
' connection and tutorial state or raise NavigatorResized and NavigatorClosed. Shared helpers keep
' per-product show-navigator and seen-tutorial flags as "true"/"false" strings under
' HKEY_CURRENT_USER.
Imports System.Text
Imports System.Collections.Generic
Imports System.Threading
Imports System.Xml
Imports System.Security
Imports System.Security.Permissions

Imports System.Runtime.InteropServices

Imports Microsoft.Win32

Imports Solrato.Framework

Imports Solrato.LogManagement
Imports Solrato.ExceptionManagement
Imports Solrato.XmlManagement

Imports Solrato.X100.Net.NamedPipe


Public Class HelpNavigator

    ''' <summary>
    ''' Shared by all instances, and every constructor call sets it again to the logger for this
    ''' type.
    ''' </summary>
    Private Shared _log As log4net.ILog

    ''' <summary>
    ''' Declared WithEvents so the Exited handler is wired. It is set to Nothing after
    ''' CloseNavigator, after a failed start, or when the process exits, and both wait loops treat
    ''' Nothing as "navigator gone".
    ''' </summary>
    Private WithEvents _navigatorProcess As System.Diagnostics.Process
    ''' <summary>
    ''' Given to StartInfo.ErrorDialogParentHandle so the shell's launch-error dialog is owned by
    ''' that window.
    ''' </summary>
    Private _errorDialogParentHandle As IntPtr

    ' All comms between the main application and navigator is via a named pipe.
    Private _clientConnection As ClientPipe
    Private WithEvents _serverConnection As ServerPipe
    ''' <summary>
    ''' This side writes to the output pipe and listens on the input pipe. Both names go to the
    ''' navigator on its command line in that order.
    ''' </summary>
    Private _outputChannelName As String
    Private _inputChannelName As String
    ''' <summary>
    ''' Only a &lt;connect /&gt; message sets this to True, and a &lt;close /&gt; message sets it
    ''' back to False. ShowNavigator and SendMessage do nothing while it is False.
    ''' </summary>
    Private _connected As Boolean

    'Navigator window placement
    Private _navigatorXLocation As Integer
    Private _navigatorWidth As Integer
    Private _navigatorHeight As Integer

    ''' <summary>
    ''' Starts from the constructor argument. Afterwards it changes only when the navigator sends a
    ''' tutorialMode message.
    ''' </summary>
    Private _tutorialMode As Boolean

    Public ReadOnly Property TutorialMode() As Boolean
        Get
            Return _tutorialMode
        End Get
    End Property

    Private _owner As Form

    Private _mainPage As String

    'Declare the Events
    Public Event NavigatorResized(ByVal sender As Object, ByVal args As HelpNavigatorResizeEventArgs)
    Public Event NavigatorClosed(ByVal sender As Object, ByVal args As EventArgs)

    '----------------
    ' Public Methods
    '----------------

    '--------------
    ' Constructors
    '--------------
    <EnvironmentPermissionAttribute(SecurityAction.LinkDemand)> _
    Public Sub New(ByVal owner As Form, ByVal mainPage As String, ByVal navigatorXLocation As Integer, ByVal navigatorWidth As Integer, ByVal navigatorHeight As Integer, ByVal tutorialMode As Boolean, ByVal errorDialogParentHandle As IntPtr)
        ' One id names both pipes, so each instance gets its own pair. For example, id 12345 gives
        ' "MainApplicationOutput12345" and "MainApplicationInput12345".
        Dim randomNumber As New Random
        Dim id As Integer = randomNumber.Next

        _log = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

        _owner = owner
        _mainPage = mainPage
        _navigatorXLocation = navigatorXLocation
        _navigatorWidth = navigatorWidth
        _navigatorHeight = navigatorHeight
        _tutorialMode = tutorialMode
        _errorDialogParentHandle = errorDialogParentHandle

        'create a unique message queue id for this instance of the helpNavigator
        _outputChannelName = "MainApplicationOutput" + id.ToString
        _inputChannelName = "MainApplicationInput" + id.ToString

        _clientConnection = New ClientPipe(_outputChannelName)
        _serverConnection = New ServerPipe(_inputChannelName, False)

        ' The server pipe has to be listening before the navigator starts, because the navigator's
        ' <connect /> arrives on it and ends the wait inside StartNavigator.
        _serverConnection.Start()

        ' The constructor returns only after the navigator connects, exits, or fails to start.
        StartNavigator()

    End Sub


    ''' <summary>
    ''' Opens the key for writing and creates it if it is missing. The flag is stored as a string,
    ''' not a number.
    ''' </summary>
    Public Shared Sub SetShowHelpNavigatorStatus(ByVal productName As String, ByVal showNavigator As Boolean)
        Dim key As Microsoft.Win32.RegistryKey

        key = Registry.CurrentUser.OpenSubKey("Software\Solrato\" + productName + "\HelpNavigator", True)

        If key Is Nothing Then
            key = Registry.CurrentUser.CreateSubKey("Software\Solrato\" + productName + "\HelpNavigator")
        End If

        If showNavigator Then
            key.SetValue("ShowNavigator", "true")
        Else
            key.SetValue("ShowNavigator", "false")
        End If
        key.Close()
    End Sub

    ''' <summary>
    ''' A missing key or value reads as true. The comparison lowercases the value, so "True" counts
    ''' as true, while any other text, such as "yes", reads as false.
    ''' </summary>
    Public Shared Function GetShowHelpNavigatorStatus(ByVal productName As String) As Boolean
        Dim key As Microsoft.Win32.RegistryKey

        key = Registry.CurrentUser.OpenSubKey("Software\Solrato\" + productName + "\HelpNavigator")

        If key Is Nothing Then
            Return True
        Else
            Dim result As Boolean = key.GetValue("ShowNavigator", "true").ToString.ToLower.Equals("true")
            key.Close()
            Return result
        End If
    End Function

    Public Shared Sub SetUserHasSeenTutorialStatus(ByVal productName As String)
        Dim key As Microsoft.Win32.RegistryKey

        key = Registry.CurrentUser.OpenSubKey("Software\Solrato\" + productName + "\HelpNavigator", True)

        If key Is Nothing Then
            key = Registry.CurrentUser.CreateSubKey("Software\Solrato\" + productName + "\HelpNavigator")
        End If
        key.SetValue("SeenTutorial", "true")
        key.Close()
    End Sub
    ''' <summary>
    ''' Like the show flag, a missing key reads as true, so a user with no stored setting is treated
    ''' as having seen the tutorial.
    ''' </summary>
    Public Shared Function GetUserHasSeenTutorialStatus(ByVal productName As String) As Boolean
        Dim key As Microsoft.Win32.RegistryKey

        key = Registry.CurrentUser.OpenSubKey("Software\Solrato\" + productName + "\HelpNavigator")

        If key Is Nothing Then
            Return True
        Else
            Dim result As Boolean = key.GetValue("SeenTutorial", "true").ToString.ToLower.Equals("true")
            key.Close()
            Return result
        End If

    End Function

    <EnvironmentPermissionAttribute(SecurityAction.LinkDemand)> _
    Public Sub CloseNavigator()
        Dim commandText As New StringBuilder

        Try
            ' The <close /> command goes out before the window is asked to close. SendMessage
            ' skips it if the navigator never connected. Close only releases the Process object;
            ' it does not end the process.
            If Not _navigatorProcess Is Nothing Then

                commandText.Append("<close />")
                SendMessage(commandText.ToString)

                _navigatorProcess.CloseMainWindow()
                _navigatorProcess.Close()
                _navigatorProcess = Nothing
            End If

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    ' ----------------------------------------
    '   main to navigator commands
    ' ----------------------------------------
    Public Sub ShowNavigator(ByVal contentPage As String, ByVal tutorialPage As String, Optional ByVal mainPage As String = "", Optional ByVal forceShowTopic As Boolean = False)
        Dim commandText As New StringBuilder

        Try

            ' If the navigator is still starting, this waits for it. If the process has already
            ' gone without connecting, the method returns without sending anything.
            While Not _connected AndAlso _navigatorProcess IsNot Nothing
                Application.DoEvents()
                Thread.Sleep(100)
            End While
            If Not _connected Then Exit Sub

            ' SecurityElement.Escape keeps quotes and angle brackets in page names from breaking
            ' the attributes. The Boolean is concatenated as "True" or "False".
            commandText.Append("<showHelp contentPage='" & SecurityElement.Escape(contentPage) & "' tutorialPage='" & SecurityElement.Escape(tutorialPage) & "' mainPage='" & SecurityElement.Escape(mainPage) & "' forceShowTopic='" & forceShowTopic & "' />")
            SendMessage(commandText.ToString)

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    Public Sub ResizeNavigator(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Dim commandText As New StringBuilder
        Try
            ' For example, x=10, y=20, width=300 and height=400 give <resize height='400'
            ' width='300' x='10' y='20' />.
            commandText.Append("<resize height='" & height & "' width='" & width & "' x='" & x & "' y='" & y & "' />")

            SendMessage(commandText.ToString)

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    Public Sub ExitTutorial()
        Dim commandText As New StringBuilder

        Try
            ' The local _tutorialMode is not changed here. It changes only when a tutorialMode
            ' message comes back from the navigator.
            commandText.Append("<tutorialMode value='false' />")
            SendMessage(commandText.ToString)

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    ' ----------------------------------------
    '   communincation commands
    ' ----------------------------------------
    Private Sub SendMessage(ByVal message As String)
        ' A navigator that never connected (its start failed) has no pipe to wait for.
        If Not _connected Then Exit Sub
        Try

            ' Each message uses its own connection: connect, write UTF-8 bytes, then read one
            ' reply, whose content is ignored. The Finally closes the pipe even when the write
            ' fails, and errors are logged rather than thrown to the caller.
            _clientConnection.Connect()
            _clientConnection.WriteBytes(Encoding.UTF8.GetBytes(message))
            _clientConnection.ReadBytes()

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        Finally
            _clientConnection.Close()
        End Try
    End Sub

    ' ----------------------------------------
    '   main to navigator process commands
    '   NOTE: Should be executed in the main
    '   thread only!!
    ' ----------------------------------------
    <EnvironmentPermissionAttribute(SecurityAction.LinkDemand)> _
    Private Sub StartNavigator()

        Dim tutorialModeText As String

        If _tutorialMode Then
            tutorialModeText = "true"
        Else
            tutorialModeText = "false"
        End If

        Try
            _navigatorProcess = New System.Diagnostics.Process()
            ' Without this the Exited event never fires, and a navigator that dies before
            ' connecting would leave the startup loop waiting forever.
            _navigatorProcess.EnableRaisingEvents = True

            With _navigatorProcess.StartInfo
                .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
                ' ErrorDialog works only together with UseShellExecute = True.
                .ErrorDialog = True
                .ErrorDialogParentHandle = _errorDialogParentHandle
                .UseShellExecute = True
                ' This is the exe named after this assembly. It is located through
                ' WorkingDirectory, which is set to the application base directory; Mono's shell
                ' start does not look there, so the folder is given with the name.
                .FileName = System.IO.Path.Combine(.WorkingDirectory, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name + ".exe")
                ' Arguments in order are: owner handle, main page, output channel, input channel,
                ' x, width, height and tutorial flag. Double quotes are removed from the main page
                ' so it stays a single quoted argument, e.g. 1234 "index.htm"
                ' MainApplicationOutput5 MainApplicationInput5 0 300 600 false.
                .Arguments = _owner.Handle.ToString & " """ & Replace(_mainPage, """", "") & """ " & _outputChannelName & " " & _inputChannelName & " " & _navigatorXLocation & " " & _navigatorWidth & " " & _navigatorHeight & " " & tutorialModeText
                .WindowStyle = ProcessWindowStyle.Normal
            End With

            _navigatorProcess.Start()

            ' Blocks until the navigator's <connect /> message sets _connected or the navigator
            ' exits. DoEvents keeps the owner's window pumping meanwhile.
            While Not _connected AndAlso _navigatorProcess IsNot Nothing
                Application.DoEvents()
                Thread.Sleep(100)
            End While

        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
            ' Clearing the field makes the wait loops and CloseNavigator skip the process. Because
            ' _connected stays False, later sends are also dropped.
            _navigatorProcess = Nothing
        End Try
    End Sub

    ' ----------------------------------------
    '   main <- navigator commands
    ' ----------------------------------------
    Private Sub _serverConnection_TextRecieved(ByVal text As String) Handles _serverConnection.TextReceived

        Dim x As Integer
        Dim y As Integer
        Dim width As Integer
        Dim height As Integer

        Try
            ' The root element name chooses the action, and unknown names are ignored. A parse
            ' failure is logged like any other error.
            Dim xml As XmlSection = New XmlSection(text)

            If xml.Root.Name.Equals("connect") Then
                ' This ends the wait loops in StartNavigator and ShowNavigator and allows
                ' SendMessage to proceed.
                _connected = True
            ElseIf xml.Root.Name.Equals("close") Then
                ' Listeners are told first. Then both pipes are torn down and _connected is
                ' cleared, so later commands are skipped instead of waiting on a dead pipe.
                RaiseEvent NavigatorClosed(Me, EventArgs.Empty)
                _clientConnection.Close()
                _serverConnection.Close()
                _serverConnection.Dispose()
                _connected = False

            ElseIf xml.Root.Name.Equals("resize") Then
                ' Attributes are read by their "@name" paths and passed to the event in x, y,
                ' width, height order.
                y = xml.GetInteger("@y")
                x = xml.GetInteger("@x")
                width = xml.GetInteger("@width")
                height = xml.GetInteger("@height")
                RaiseEvent NavigatorResized(Me, New HelpNavigatorResizeEventArgs(x, y, width, height))

            ElseIf xml.Root.Name.Equals("tutorialMode") Then
                _tutorialMode = xml.GetBoolean("@value")
            End If
        Catch tex As ThreadAbortException
            'Swallow this
        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' This is raised because EnableRaisingEvents is set. Clearing the field also ends the startup
    ''' wait when the navigator exits before connecting, and listeners get the same NavigatorClosed
    ''' event as for a &lt;close /&gt; message.
    ''' </summary>
    Private Sub _navigatorProcess_Exited(ByVal sender As Object, ByVal e As EventArgs) Handles _navigatorProcess.Exited

        _navigatorProcess.Close()
        _navigatorProcess = Nothing

        RaiseEvent NavigatorClosed(Me, EventArgs.Empty)

    End Sub

End Class

'------------------
' HelpNavigatorEventArgs
'------------------
Public Class HelpNavigatorEventArgs
    Inherits EventArgs

    Private _contentPage As String
    Private _tutorialPage As String
    Private _openIfClosed As Boolean

    Public ReadOnly Property TutorialPage() As String
        Get
            Return _tutorialPage
        End Get
    End Property
    Public ReadOnly Property ContentPage() As String
        Get
            Return _contentPage
        End Get
    End Property
    Public ReadOnly Property OpenIfClosed() As Boolean
        Get
            Return _openIfClosed
        End Get
    End Property

    ''' <summary>
    ''' The values are fixed at construction and exposed only through read-only properties.
    ''' </summary>
    Public Sub New(ByVal contentPage As String, ByVal tutorialPage As String, ByVal openIfClosed As Boolean)
        _contentPage = contentPage
        _tutorialPage = tutorialPage
        _openIfClosed = openIfClosed
    End Sub

End Class
