Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms
Imports Logon
Imports Solrato.X100.DatabaseInterface.DataAccessLayer

Public Class LogonTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, so the account file and the script of one
    ''' test never collide with another's, and Dispose removes it recursively.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly _domain As String = Environment.UserDomainName

    ' A sign-in account file for the advapi32 stand-in: the user "analyst" with the password "S3cret pw".
    Public Sub New()
        Directory.CreateDirectory(_folder)
        ' Only the password's SHA-256 is written, as lowercase hex: each byte of the UTF-8 hash
        ' becomes two characters through "x2", after the domain-qualified name and a colon.
        Dim hash = String.Concat(SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes("S3cret pw")).Select(Function(b) b.ToString("x2")))
        File.WriteAllText(Path.Combine(_folder, "accounts"), "# test accounts" & vbLf & _domain & "\analyst:" & hash & vbLf)
        ' Environment variables are process-wide, so any code in this process that reads
        ' SOLRATO_LOGON_ACCOUNTS during the test is pointed at this file.
        Environment.SetEnvironmentVariable("SOLRATO_LOGON_ACCOUNTS", Path.Combine(_folder, "accounts"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The variable is cleared before the folder is deleted, so nothing later in the process is
        ' sent to a file that no longer exists.
        Environment.SetEnvironmentVariable("SOLRATO_LOGON_ACCOUNTS", Nothing)
        Directory.Delete(_folder, True)
    End Sub

    ' Runs action and closes every message box it shows, noting their captions.
    Private Shared Function AnswerMessages(action As Action) As List(Of String)
        Dim shown As New List(Of String)
        ' A WinForms timer ticks on the thread running action, and only while that thread pumps
        ' messages, as a modal message box does. Each box therefore stays open for at most about
        ' one 100 ms interval.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' ToList takes a snapshot, because closing a form removes
                                       ' it from Application.OpenForms while the loop walks it.
                                       ' Only visible forms are counted, and the caption is
                                       ' recorded before each one is closed.
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                           shown.Add(box.Text)
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        ' If action shows no window, the list is empty. Leaving the Using block disposes the
        ' timer, so no tick can fire after this returns.
        Return shown
    End Function

    <Fact>
    Public Sub LogonWithWrongPasswordIsRefusedAndWithRightOneStartsEvaluation()
        ' The program to start: a script that notes its folder and arguments.
        Dim program = Path.Combine(_folder, "Solrato.X100.Evaluation.exe"), started = program & ".started"
        ' The script writes the working directory and then each argument on its own line, so the
        ' marker file shows both where and how the program was launched.
        File.WriteAllText(program, "#!/bin/sh" & vbLf & "printf '%s\n' ""$PWD"" ""$@"" > """ & started & """" & vbLf)
        ' The script needs its execute bit before it can be started, and chmod is awaited so that
        ' the logon below cannot run ahead of it.
        Process.Start(New ProcessStartInfo("chmod", "+x """ & program & """") With {.UseShellExecute = False}).WaitForExit()

        ' result starts True, so the False asserted next must come from the refused logon and not
        ' from a default value.
        Dim result = True
        ' The password differs from the stored one only in the case of its first letter, so
        ' password matching is case-sensitive. Exactly one box, captioned "Logon", is expected.
        Dim shown = AnswerMessages(Sub() result = LogonHandler.TryToVerifyLogonAndStartApplication(_domain, "analyst", "s3cret pw", "Lab 2", program))
        Assert.False(result)
        Assert.Equal(New String() {"Logon"}, shown.ToArray())
        Assert.False(File.Exists(started))

        ' The user name is upper case while the account was written in lower case, so user names
        ' are matched regardless of case, unlike the password.
        shown = AnswerMessages(Sub() result = LogonHandler.TryToVerifyLogonAndStartApplication(_domain, "ANALYST", "S3cret pw", "Lab 2", program))
        Assert.True(result)
        Assert.Empty(shown)
        ' The marker file may appear only after the call returns, so it is polled up to 100 times
        ' at 100 ms, about 10 seconds.
        Dim waited = 0
        While Not File.Exists(started) AndAlso waited < 100
            Threading.Thread.Sleep(100)
            waited += 1
        End While
        ' printf ends every line with a line feed, so the split gives the folder, "-alias", the
        ' alias and a trailing empty string. The first entry shows that the program's own folder
        ' became its working directory.
        Assert.Equal(New String() {_folder, "-alias", "Lab 2", ""}, File.ReadAllText(started).Split(ChrW(10)))
    End Sub

    <Fact>
    Public Sub ConnectionAliasIsSavedAndReadBack()
        Dim configFile = Path.Combine(_folder, "connections.config")
        File.WriteAllText(configFile, "<connectionString />")
        Dim handler As New ConnectionsConfigFileHandler(configFile)
        handler.AddOrUpdate(New DatabaseConnectionSettings("Lab 2", "127.0.0.1,14330", "X100", DatabaseConnectionSettings.SqlClientProvider, DatabaseAuthenticationType.SqlAuthentication))
        handler.AddOrUpdate(New DatabaseConnectionSettings("Office", "db.example", "X100", DatabaseConnectionSettings.SqlClientProvider, DatabaseAuthenticationType.WindowsAuthentication))
        ' Adding "Lab 2" again replaces the earlier entry rather than adding a second one. The
        ' read-back order shows the replaced entry now after "Office".
        handler.AddOrUpdate(New DatabaseConnectionSettings("Lab 2", "127.0.0.1,14331", "X100Test", DatabaseConnectionSettings.SqlClientProvider, DatabaseAuthenticationType.SqlAuthentication))

        ' A fresh handler on the same path proves that the settings were written to the file, not
        ' just kept in memory.
        Dim readBack As New ConnectionsConfigFileHandler(configFile)
        Assert.Equal(New String() {"Office", "Lab 2"}, readBack.AllSettings.Select(Function(s) s.Alias).ToArray())
        Dim lab = readBack.GetSetting("Lab 2")
        ' The later server and database of "Lab 2" are the ones read back.
        Assert.Equal(New DatabaseConnectionSettings("Lab 2", "127.0.0.1,14331", "X100Test", DatabaseConnectionSettings.SqlClientProvider, DatabaseAuthenticationType.SqlAuthentication), lab)
        ' With SQL authentication the built string sets Integrated Security=false and puts the
        ' user id and password in single quotes. The apostrophe in the password is doubled.
        Assert.Equal("Data Source=127.0.0.1,14331;Initial Catalog=X100Test;Integrated Security=false;MultipleActiveResultSets=True;Encrypt=True;User id='analyst';Password='it''s';",
                     lab.BuildConnectionStringSettingsWithCredentials(New UserCredentials("analyst", "it's")).ConnectionString)
        ' A user id kept in a stored connection string gives way to the credentials entered at logon.
        Dim stored = DatabaseConnectionSettings.FromConnectionString("Lab 3", DatabaseConnectionSettings.SqlClientProvider, DatabaseAuthenticationType.SqlAuthentication, "Data Source=db.example;User id=stored;Password=old;")
        ' Parsing the result with SqlConnectionStringBuilder checks the values as the client reads
        ' them. The stored user and password must be gone, replaced by the ones passed in.
        Dim built As New System.Data.SqlClient.SqlConnectionStringBuilder(stored.BuildConnectionStringSettingsWithCredentials(New UserCredentials("analyst", "it's")).ConnectionString)
        Assert.Equal({"analyst", "it's"}, {built.UserID, built.Password})
    End Sub

    ' Connection string keys are read in any case, as SqlConnectionStringBuilder reads them.
    <Fact>
    Public Sub ConnectionStringKeysAreReadInAnyCase()
        Dim configFile = Path.Combine(_folder, "connections.config")
        ' The keys are in lower case, or are the synonyms SERVER and DATABASE. Both forms must
        ' fill the same server and database fields, and the remaining Integrated Security part is
        ' expected as the fifth constructor argument, empty for Office.
        File.WriteAllText(configFile, "<connectionString>" &
            "<add name='Lab 2' connectionString='data source=127.0.0.1,14330;initial catalog=X100;Integrated Security=false;' providerName='System.Data.SqlClient' authenticationType='SqlAuthentication' />" &
            "<add name='Office' connectionString='SERVER=db.example;DATABASE=X100Test;' providerName='System.Data.SqlClient' authenticationType='WindowsAuthentication' /></connectionString>")
        Dim readBack As New ConnectionsConfigFileHandler(configFile)
        Assert.Equal(New DatabaseConnectionSettings("Lab 2", "127.0.0.1,14330", "X100", DatabaseConnectionSettings.SqlClientProvider, "Integrated Security=false;", DatabaseAuthenticationType.SqlAuthentication), readBack.GetSetting("Lab 2"))
        Assert.Equal(New DatabaseConnectionSettings("Office", "db.example", "X100Test", DatabaseConnectionSettings.SqlClientProvider, "", DatabaseAuthenticationType.WindowsAuthentication), readBack.GetSetting("Office"))
    End Sub

    <Fact>
    Public Sub TestConnectionIsOkWithTheServerUpAndNotOkWithItDown()
        Dim bin = Path.GetDirectoryName(GetType(LogonTests).Assembly.Location)
        ' Port 0 lets the operating system choose a free port. The listener is stopped at once so
        ' that the server process started below can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim server = "127.0.0.1," & CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' The alias is saved in the connections file the program reads, as the connection editor does.
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Solrato/Solrato X100"))
        Dim handler As New ConnectionsConfigFileHandler(ConnectionStringHandler.GetFilePathFor("connections.config"))
        handler.AddOrUpdate(New DatabaseConnectionSettings("LogonTests", server, "X100", DatabaseConnectionSettings.SqlClientProvider, DatabaseAuthenticationType.SqlAuthentication))
        Try
            Dim sqlServer = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" --port {1} --db ""{2}"" --schema ""{3}"" --cert ""{4}""",
                Path.Combine(bin, "../stubs/SqlServer/sqlserver.py"), server.Split(","c)(1), Path.Combine(_folder, "X100.sqlite"), Path.Combine(bin, "Schema.sql"), Path.Combine(bin, "sqlserver.pem"))) With {
                .UseShellExecute = False, .RedirectStandardOutput = True})
            ' Reading the first output line blocks until the server reports it is listening, so
            ' the logon cannot try to connect before the port is open.
            Assert.StartsWith("listening on", sqlServer.StandardOutput.ReadLine())
            ' A successful logon also tests the connection to the given server and database. That
            ' outcome is not the return value and is read through GetConnectionTestResult.
            Assert.True(LogonHandler.TryToVerifyLogon(_domain, "analyst", "S3cret pw", "LogonTests", server, "X100", ""))
            Dim result = LogonHandler.GetConnectionTestResult()
            Assert.Equal(ConnectionResult.ConnectionOk, result._connectionResult)
            Assert.Equal({"LogonTests", server, "X100"}, {result._connectionAlias, result._serverName, result._databaseName})

            ' After the server is killed and has exited, the same logon still succeeds, but its
            ' connection test now reports ConnectionNotOk.
            sqlServer.Kill()
            sqlServer.WaitForExit()
            Assert.True(LogonHandler.TryToVerifyLogon(_domain, "analyst", "S3cret pw", "LogonTests", server, "X100", ""))
            Assert.Equal(ConnectionResult.ConnectionNotOk, LogonHandler.GetConnectionTestResult()._connectionResult)

            ' A refused logon tries no connection.
            Assert.False(LogonHandler.TryToVerifyLogon(_domain, "analyst", "wrong", "LogonTests", server, "X100", ""))
            ' The reported result follows the latest call: a refused logon gives
            ' ConnectionNotTested rather than keeping the previous ConnectionNotOk.
            Assert.Equal(ConnectionResult.ConnectionNotTested, LogonHandler.GetConnectionTestResult()._connectionResult)
        Finally
            ' The alias is removed in Finally so that a failed assert does not leave it in the
            ' shared connections file.
            handler.Remove("LogonTests")
        End Try
    End Sub

    ' In the connection editor every connection is removed, then a new one is entered and saved (no default file to copy).
    <Fact>
    Public Sub NewConnectionIsSavedWhenNoneIsLeft()
        ' The whole shared connections file is read first so that Finally can write it back
        ' unchanged.
        Dim config = ConnectionStringHandler.GetFilePathFor("connections.config"), saved = File.ReadAllText(config)
        Dim seed = Path.Combine(Path.GetDirectoryName(GetType(LogonTests).Assembly.Location), "connections.config")
        ' The seed file beside the test assembly is moved aside, so no default file can be copied
        ' in once the last connection is gone. Finally moves it back.
        File.Move(seed, seed & ".away")
        Try
            Dim view As LogonView = Nothing
            AnswerMessages(Sub() view = New LogonView()) ' the tests' runner is no program to start: that message is closed
            ' The click handlers and controls are private to LogonView, so they are reached by
            ' reflection, and each handler is given the view itself as sender.
            Dim click = Sub(name As String) GetType(LogonView).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {view, EventArgs.Empty})
            Dim find = Function(name As String) CType(GetType(LogonView).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(view), Control)
            ' Remove is clicked until the combo box is empty, however many connections the shared
            ' file held.
            While CType(find("_editDatabaseComboBox"), ComboBox).Items.Count > 0
                click("removeButton_Click")
            End While
            find("aliasTextBox").Text = "Lab 3"
            find("serverNameTextBox").Text = "db.example"
            find("databaseIdTextBox").Text = "X100"
            click("saveButton_Click")
            Assert.Equal({"Lab 3"}, New ConnectionsConfigFileHandler(config).AllSettings.Select(Function(c) c.Alias).ToArray())
        Finally
            File.Move(seed & ".away", seed)
            ' Writing back the saved text undoes both the removals and the new "Lab 3" entry.
            File.WriteAllText(config, saved)
        End Try
    End Sub
End Class
