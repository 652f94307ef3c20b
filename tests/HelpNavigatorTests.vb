Imports System.Collections
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Solrato.X100.Net.NamedPipe

' The Help Navigator (018) and its pipes, as X100 Evaluation and the navigator talk over them. The navigator's page
' renderer is the stand-in that run.sh selects (MONO_BROWSER_ENGINE=webkit).
Public Class HelpNavigatorTests

    Private Shared Function Send(channel As String, text As String) As String
        Dim client As New ClientPipe(channel)
        client.Connect()
        client.WriteBytes(Encoding.UTF8.GetBytes(text))
        Dim reply = client.ReadBytes()
        client.Close()
        Return Encoding.UTF8.GetString(reply)
    End Function

    ' Pumps the UI thread until condition holds (at most 20 s).
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim watch = Diagnostics.Stopwatch.StartNew()
        While Not condition() AndAlso watch.ElapsedMilliseconds < 20000
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(condition())
    End Sub

    <Fact>
    Public Sub ServerPipeRepliesToEachMessageAndHandsTheTextsOnInOrder()
        Dim channel = "HelpNavigatorTests" & Guid.NewGuid().ToString("N")
        Dim texts As New Concurrent.ConcurrentQueue(Of String)
        Using server As New ServerPipe(channel, False)
            AddHandler server.TextReceived, Sub(text) texts.Enqueue(text)
            server.Start()
            Assert.Equal("<connect />", Send(channel, "<connect />"))
            Assert.Equal("<resize height='600' width='490' x='1920' y='0' />", Send(channel, "<resize height='600' width='490' x='1920' y='0' />"))
            WaitFor(Function() texts.Count = 2)
        End Using
        Assert.Equal({"<connect />", "<resize height='600' width='490' x='1920' y='0' />"}, texts)
    End Sub

    ' X100 Evaluation keeps the navigator object when the navigator's program cannot be started (its start is only
    ' logged), and sends it sizes on every resize of its window: those come back at once instead of each waiting for a
    ' pipe that no navigator opens.
    <Fact>
    Public Sub CommandsToANavigatorThatCouldNotStartReturnAtOnce()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Solrato.X100.HelpNavigator.exe")
        If File.Exists(exe) Then File.Move(exe, exe & ".away")
        Try
            Using owner As New Form
                Dim navigator As New Solrato.X100.HelpNavigator.HelpNavigator(owner, "x100evaluation.htm", 1440, 480, 700, False, owner.Handle)
                Dim watch = Diagnostics.Stopwatch.StartNew()
                navigator.ResizeNavigator(1440, 0, 480, 700)
                navigator.ExitTutorial()
                navigator.ShowNavigator("Welcome.htm", "")
                navigator.CloseNavigator()
                Assert.InRange(watch.ElapsedMilliseconds, 0, 1000)
            End Using
        Finally
            If File.Exists(exe & ".away") Then File.Move(exe & ".away", exe)
        End Try
    End Sub

    ' The navigator connects once its start page is loaded, shows the topic page it is asked for and answers a close.
    <Fact>
    Public Sub NavigatorShowsTheRequestedTopic()
        Assert.Equal("webkit", Environment.GetEnvironmentVariable("MONO_BROWSER_ENGINE"))
        Dim help = Path.Combine(Path.GetDirectoryName(GetType(HelpNavigatorTests).Assembly.Location), "Help")
        Dim toNavigator = "MainApplicationOutput" & Guid.NewGuid().ToString("N"), fromNavigator = "MainApplicationInput" & Guid.NewGuid().ToString("N")
        Dim texts As New Concurrent.ConcurrentQueue(Of String)
        Using main As New ServerPipe(fromNavigator, False)
            AddHandler main.TextReceived, Sub(text) texts.Enqueue(text)
            main.Start()
            Dim navigator As New Solrato.X100.HelpNavigator.MainForm(Path.Combine(help, "x100evaluation.htm"), toNavigator, fromNavigator, 0, 480, 700, False)
            navigator.Show()
            WaitFor(Function() texts.Contains("<connect />"))
            Dim browser = navigator.Controls.OfType(Of WebBrowser)().Single()
            Assert.EndsWith("/Help/x100evaluation.htm", browser.Url.AbsolutePath)

            Dim topic = Path.Combine(help, "Welcome.htm")
            Send(toNavigator, "<showHelp contentPage='" & topic & "' tutorialPage='' mainPage='' forceShowTopic='False' />")
            WaitFor(Function() Not browser.IsBusy AndAlso browser.Url.AbsolutePath.EndsWith("/Help/Welcome.htm"))
            Assert.Equal("Welcome", browser.Document.Title)
            Assert.True(browser.CanGoBack)

            Send(toNavigator, "<close />")
            WaitFor(Function() navigator.IsDisposed AndAlso texts.Contains("<close />"))
        End Using
    End Sub

End Class
