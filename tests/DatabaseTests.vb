Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.DataAccessLayer
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.SecurityManagement

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer) on a free port with a new database made from
''' bin/Schema.sql, and points the connections file the program reads at it: "DatabaseTests" logs in
''' as sa (a sysadmin), "DatabaseTestsUser" as an ordinary SQL login.
''' </summary>
Public Class DatabaseServerFixture
    Implements IDisposable

    ''' <summary>
    ''' The server process, started once per fixture. Dispose kills it and waits for it to exit.
    ''' </summary>
    Private ReadOnly _server As Process
    ''' <summary>
    ''' A unique temp folder that holds the server's SQLite database file. Dispose deletes it.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    ''' <summary>
    ''' This connections file lives in the machine-wide application data folder and is read by the
    ''' program itself. The fixture therefore overwrites it and restores its previous contents
    ''' afterwards.
    ''' </summary>
    Private ReadOnly _connections As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Solrato/Solrato X100/connections.config")
    ''' <summary>
    ''' Stays Nothing when no connections file existed before the run. Dispose then deletes the file
    ''' instead of rewriting it.
    ''' </summary>
    Private ReadOnly _savedConnections As String

    Public Sub New()
        Dim bin = Path.GetDirectoryName(GetType(DatabaseServerFixture).Assembly.Location)
        ' Binding to port 0 lets the operating system pick a free port. The listener is stopped
        ' right away so that the server script can bind that same port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Directory.CreateDirectory(_folder)
        ' The script gets the port, a database path inside _folder, the schema to build the
        ' database from and a certificate. Every path is quoted so that spaces stay inside one
        ' argument.
        _server = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" --port {1} --db ""{2}"" --schema ""{3}"" --cert ""{4}""",
            Path.Combine(bin, "../stubs/SqlServer/sqlserver.py"), port, Path.Combine(_folder, "X100.sqlite"), Path.Combine(bin, "Schema.sql"), Path.Combine(bin, "sqlserver.pem"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' ReadLine blocks until the server prints its first line. Connections are therefore made
        ' only after it reports that it is listening; any other first line fails the fixture.
        Assert.StartsWith("listening on", _server.StandardOutput.ReadLine())

        Directory.CreateDirectory(Path.GetDirectoryName(_connections))
        If File.Exists(_connections) Then _savedConnections = File.ReadAllText(_connections)
        Dim entry = "  <add name=""{0}"" connectionString=""User id='{1}';Password='pw';Data Source=127.0.0.1," & port & ";Initial Catalog=X100;Integrated Security=false;MultipleActiveResultSets=True;Encrypt=True;"" providerName=""System.Data.SqlClient"" />"
        ' The trailing empty string in String.Join ends the file with a newline after the closing
        ' tag. Both entries use the same template and differ only in name and login.
        File.WriteAllText(_connections, String.Join(vbLf, "<?xml version=""1.0"" encoding=""utf-8""?>", "<connectionString>",
                                                    String.Format(entry, "DatabaseTests", "sa"), String.Format(entry, "DatabaseTestsUser", "x100"), "</connectionString>", ""))
        ' Selecting the name here makes every service call in the tests use the sa connection
        ' unless a test switches it.
        ConnectionStringHandler.AssignSelectedConnectionName("DatabaseTests")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections are dropped before the server is killed, so no later code picks up a
        ' connection to a dead port.
        SqlConnection.ClearAllPools()
        If _savedConnections Is Nothing Then File.Delete(_connections) Else File.WriteAllText(_connections, _savedConnections)
        ' Clearing the selected name means no later code keeps pointing at the removed entry.
        ConnectionStringHandler.AssignSelectedConnectionName(String.Empty)
        _server.Kill()
        ' Waiting for the exit makes sure the process is gone before its database folder is
        ' deleted on the next line.
        _server.WaitForExit()
        Directory.Delete(_folder, True)
    End Sub
End Class

''' <summary>The project database jobs of 016 and 023 against the SQL Server stand-in.</summary>
Public Class DatabaseTests
    Implements IClassFixture(Of DatabaseServerFixture)

    ''' <summary>
    ''' xUnit creates a new instance for every test, so this runs before each one. It reselects the
    ''' sa connection, which OnlyASysadminLoginIsAdministrator leaves switched to the ordinary
    ''' login.
    ''' </summary>
    Public Sub New(fixture As DatabaseServerFixture)
        ConnectionStringHandler.AssignSelectedConnectionName("DatabaseTests")
    End Sub

    ''' <summary>
    ''' Runs the start-up user check and returns the resulting user id, which the tests pass as the
    ''' owner of everything they create. The database is shared by every test in the class, so each
    ''' test uses its own project names.
    ''' </summary>
    Private Shared Function CurrentUserId() As Long
        SecurityManager.Instance.CheckUserAndSetCurrentUser(SecurityManager.ApplicationType.Evaluation)
        Return SecurityManager.Instance.CurrentUser.UserId
    End Function

    <Fact>
    Public Sub UserCheckAtStartAddsTheOperatingSystemUserOnce()
        SecurityManager.Instance.CheckUserAndSetCurrentUser(SecurityManager.ApplicationType.Evaluation)
        Dim first = SecurityManager.Instance.CurrentUser
        SecurityManager.Instance.CheckUserAndSetCurrentUser(SecurityManager.ApplicationType.Evaluation)

        Assert.Equal(UCase(Environment.UserName), first.Name)
        Assert.Equal(first.UserId, SecurityManager.Instance.CurrentUser.UserId)
        Assert.Equal(1, New UserService().GetAllUsers().USER.Where(Function(u) u.NAME = first.Name).Count())
    End Sub

    <Fact>
    Public Sub ProjectItemWithBlobIsCreatedReadUpdatedAndDeleted()
        Dim userId = CurrentUserId()
        Dim projects As New ProjectService()
        Dim items As New ProjectItemService()
        Dim projectId = projects.CreateProject("Crud folder", "items with data", userId)
        ' 100000 bytes following i Mod 251, a pattern that repeats every 251 bytes. A truncated or
        ' shifted blob therefore fails the comparison.
        Dim blob = Enumerable.Range(0, 100000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim meta As New List(Of KeyValuePair(Of String, String)) From {New KeyValuePair(Of String, String)("Ligand", "Lysozyme")}

        Dim itemId = items.CreateProjectItem(projectId, "Run 1", meta, blob, ProjectItemType.EvalData, userId, "<Results><Chi2>0.5</Chi2></Results>")
        Dim item = items.GetProjectItem(itemId)
        Assert.Equal("Run 1", item.PROJECTITEM(0).NAME)
        ' DATABLOB is read through the row's column-name indexer and cast back to a byte array, so
        ' the whole blob is compared byte for byte.
        Assert.Equal(blob, CType(item.PROJECTITEM(0)("DATABLOB"), Byte()))
        Assert.Contains("<Chi2>0.5</Chi2>", item.PROJECTITEM(0).RESULTS)
        Assert.Equal("Lysozyme", items.GetMetaDataForProjectItem(itemId).PROJECTITEMMETADATA(0).VALUE)

        item.PROJECTITEM(0).NAME = "Run 1 fitted"
        item.PROJECTITEM(0)("DATABLOB") = New Byte() {1, 2, 3}
        items.UpdateProjectItem(item)
        Dim updated = items.GetProjectItem(itemId).PROJECTITEM(0)
        Assert.Equal("Run 1 fitted", updated.NAME)
        Assert.Equal(New Byte() {1, 2, 3}, CType(updated("DATABLOB"), Byte()))
        Assert.False(updated.IsMODIFIEDDATENull())

        Dim project = projects.GetProject(projectId)
        project.PROJECT(0).DESCRIPTION = "renamed"
        projects.UpdateProject(project)
        Assert.Equal("renamed", projects.GetProject(projectId).PROJECT(0).DESCRIPTION)

        items.DeleteProjectItem(itemId)
        ' Reading a deleted id gives an empty table rather than an exception.
        Assert.Equal(0, items.GetProjectItem(itemId).PROJECTITEM.Count)
        projects.DeleteProject(projectId)
        Assert.Equal(0, projects.GetProject(projectId).PROJECT.Count)
    End Sub

    <Fact>
    Public Sub ProjectItemsAreFoundByTheirKeywords()
        Dim userId = CurrentUserId()
        Dim items As New ProjectItemService()
        Dim projectId = New ProjectService().CreateProject("Keyword folder", Nothing, userId)
        Dim tagged = items.CreateProjectItem(projectId, "Tagged", Nothing, New Byte() {7}, ProjectItemType.EvalData, userId, Nothing)
        ' The untagged item shares the project, so the keyword search below must filter it out.
        items.CreateProjectItem(projectId, "Untagged", Nothing, New Byte() {8}, ProjectItemType.EvalData, userId, Nothing)
        Dim keywordId = New KeywordsService().CreateKeyword("Kinetics", "kinetic runs", userId)
        Dim itemKeywords As New ProjectItemKeywordsService()
        itemKeywords.AddProjectItemToKeyword(tagged, keywordId)

        Assert.Equal({"Tagged"}, itemKeywords.GetAllProjectItemsKeywordBelongsTo(keywordId).PROJECTITEM.Select(Function(r) r.NAME).ToArray())
        Assert.Equal({"Kinetics"}, itemKeywords.GetAllKeywordsProjectItemBelongsTo(tagged).KEYWORDS.Select(Function(r) r.NAME).ToArray())
        Assert.True(itemKeywords.IsKeywordAddedToProjectItem(tagged, keywordId))
        Dim search As New Specialized.StringCollection From {"Kinetics"}
        ' The keywords argument narrows GetAllProjectItems to items carrying "Kinetics", leaving
        ' only "Tagged".
        Assert.Equal({"Tagged"}, items.GetAllProjectItems(projectId, keywords:=search).PROJECTITEM.Select(Function(r) r.NAME).ToArray())
    End Sub

    <Fact>
    Public Sub OnlyASysadminLoginIsAdministrator()
        Assert.True(SecurityManager.Instance.IsCurrentUserAdministrator)
        ConnectionStringHandler.AssignSelectedConnectionName("DatabaseTestsUser")
        ' Only the selected connection name changes between the two checks. The constructor
        ' restores the sa selection for the next test.
        Assert.False(SecurityManager.Instance.IsCurrentUserAdministrator)
    End Sub

    <Fact>
    Public Sub SystemEventIsLoggedAndReadBack()
        Dim userId = CurrentUserId()
        Dim events As New SystemEventLogService()
        ' The event is stored under 4711, the key used to read it back. The count check below
        ' relies on no other test in the class logging under 4711.
        Dim eventId = events.CreateSystemEvent("RunStart", 4711, userId, -1, "<Result>ok</Result>", SystemEventStatus.Completed)

        Dim logged = events.GetSystemEvents(4711)
        Assert.Equal(1, logged.SYSTEMEVENTLOG.Count)
        Dim row = logged.SYSTEMEVENTLOG(0)
        Assert.Equal(eventId, row.SYSTEMEVENTLOGID)
        Assert.Equal("RunStart", row.SYSTEMEVENT)
        Assert.Equal(CInt(SystemEventStatus.Completed), row.STATUS)
        Assert.Equal(UCase(Environment.UserName), row.USERNAME)
        ' The event time only has to fall within 5 minutes of the local clock, which allows for
        ' any difference between the server's clock and the test's.
        Assert.True(System.Math.Abs((row.EVENTTIME - Date.Now).TotalMinutes) < 5)
    End Sub

    <Fact>
    Public Sub DuplicateNameAndDeletedParentReachTheCallerAsTheirExceptionTypes()
        Dim userId = CurrentUserId()
        Dim projects As New ProjectService()
        Dim projectId = projects.CreateProject("Twice", Nothing, userId)
        Dim items As New ProjectItemService()
        items.CreateProjectItem(projectId, "Same", Nothing, New Byte() {1}, ProjectItemType.EvalData, userId, Nothing)

        ' A second project named "Twice" is refused with its own exception type rather than a raw
        ' SQL error.
        Dim duplicate = Assert.Throws(Of DatabaseInterfaceException)(Sub() projects.CreateProject("Twice", Nothing, userId))
        Assert.Equal(DatabaseInterfaceExceptionType.CreateProjectFailedNameExists, duplicate.Type)
        Dim sameItem = Assert.Throws(Of DatabaseInterfaceException)(Sub() items.CreateProjectItem(projectId, "Same", Nothing, New Byte() {2}, ProjectItemType.EvalData, userId, Nothing))
        Assert.Equal(DatabaseInterfaceExceptionType.CreateProjectItemFailedNameExists, sameItem.Type)
        Dim parent = Assert.Throws(Of DatabaseInterfaceException)(Sub() projects.DeleteProject(projectId))
        Assert.Equal(DatabaseInterfaceExceptionType.ProjectChildRecordProjectItemProjectId, parent.Type)
        Assert.Equal(1, projects.GetProject(projectId).PROJECT.Count)
    End Sub

    <Fact>
    Public Sub ProjectItemExportedWithMetaDataIsImportedIntoAnotherFolderUnchanged()
        Dim userId = CurrentUserId()
        Dim projects As New ProjectService()
        Dim items As New ProjectItemService()
        ' 50000 bytes with period 253, so any truncation or offset during export or import shows
        ' up in the comparison.
        Dim blob = Enumerable.Range(0, 50000).Select(Function(i) CByte(i Mod 253)).ToArray()
        Dim meta As New List(Of KeyValuePair(Of String, String)) From {New KeyValuePair(Of String, String)("Ligand", "Lysozyme"), New KeyValuePair(Of String, String)("Chip", "CM5")}
        Dim itemId = items.CreateProjectItem(projects.CreateProject("Export from", Nothing, userId), "Exported run", meta, blob, ProjectItemType.Result, userId, "<Results/>")
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".X100FObject")

        items.ExportProjectItemWithMetaDataToFile(items.GetProjectItemWithMetaData(itemId), file)
        ' The import goes into a newly created project, so it cannot clash with the exported
        ' item's own name.
        Dim importedId = items.ImportProjectItemWithMetaDataFromFile(file, projects.CreateProject("Import into", Nothing, userId), userId)
        System.IO.File.Delete(file)

        Dim imported = items.GetProjectItem(importedId).PROJECTITEM(0)
        Assert.Equal("Exported run", imported.NAME)
        Assert.Equal(blob, CType(imported("DATABLOB"), Byte()))
        ' The key=value pairs are sorted so the comparison does not depend on the order in which
        ' the metadata rows come back.
        Assert.Equal({"Chip=CM5", "Ligand=Lysozyme"}, items.GetMetaDataForProjectItem(importedId).PROJECTITEMMETADATA.Select(Function(r) r.KEY & "=" & r.VALUE).OrderBy(Function(t) t).ToArray())
    End Sub

    <Fact>
    Public Sub ProjectItemWithBracketsInItsNameImportedIntoItsOwnFolderGetsANumberedName()
        Dim userId = CurrentUserId()
        Dim items As New ProjectItemService()
        Dim projectId = New ProjectService().CreateProject("Import back", Nothing, userId)
        Dim itemId = items.CreateProjectItem(projectId, "Run [pH 7.4]", Nothing, New Byte() {1}, ProjectItemType.Result, userId, Nothing)
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".X100FObject")

        items.ExportProjectItemWithMetaDataToFile(items.GetProjectItemWithMetaData(itemId), file)
        Dim importedId = items.ImportProjectItemWithMetaDataFromFile(file, projectId, userId)
        System.IO.File.Delete(file)

        ' Importing into the folder that already holds "Run [pH 7.4]" appends " (1)", and the
        ' brackets in the name stay as they were.
        Assert.Equal("Run [pH 7.4] (1)", items.GetProjectItem(importedId).PROJECTITEM(0).NAME)
    End Sub

    ' A file holding some other object than an exported project item is refused before that object is made.
    <Fact>
    Public Sub ProjectItemFileHoldingAnotherObjectIsRefusedWithoutMakingIt()
        Dim userId = CurrentUserId()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".X100FObject")
        Using stream As New FileStream(file, FileMode.Create)
            ' Serializes an object of the tests' own type in place of an export.
            Call New BinaryFormatter().Serialize(stream, New NotAnExport())
        End Using
        ' The flag is reset after serializing, so it can only become true during the import below.
        NotAnExport.Made = False

        Dim failed = Assert.Throws(Of DatabaseInterfaceException)(Sub() Call New ProjectItemService().ImportProjectItemWithMetaDataFromFile(file, New ProjectService().CreateProject("Refused import", Nothing, userId), userId))
        System.IO.File.Delete(file)

        Assert.Equal(DatabaseInterfaceExceptionType.ImportFailed, failed.Type)
        ' Made stays false only if the import rejected the file before BinaryFormatter finished
        ' building the NotAnExport object.
        Assert.False(NotAnExport.Made)
    End Sub

    <Fact>
    Public Sub AssayWorkflowFileHoldingAnotherObjectIsRefusedWithoutMakingIt()
        Dim userId = CurrentUserId()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".X100AWObject")
        Using stream As New FileStream(file, FileMode.Create)
            Call New BinaryFormatter().Serialize(stream, New NotAnExport())
        End Using
        NotAnExport.Made = False

        Assert.Throws(Of DatabaseInterfaceException)(Sub() Call New GuidedAssayService().ImportGuidedAssayFromFile(file, New ProjectService().CreateProject("Refused workflow import", Nothing, userId), userId))
        System.IO.File.Delete(file)

        Assert.False(NotAnExport.Made)
    End Sub

    ' An export that cannot write its file (here: its folder is gone) says so, as the project item export does.
    <Fact>
    Public Sub AssayWorkflowExportThatCannotWriteItsFileFails()
        Dim userId = CurrentUserId()
        Dim workflows As New GuidedAssayService()
        Dim gaId = workflows.CreateGuidedAssay(New ProjectService().CreateProject("Workflow export nowhere", Nothing, userId), "Unwritten", Nothing, "", "Kinetics", userId, "<Properties/>", "<Results/>")
        ' The path sits inside a Guid-named folder that is never created, so writing the export
        ' file cannot succeed.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "Unwritten.X100AWObject")

        Dim failed = Assert.Throws(Of DatabaseInterfaceException)(Sub() workflows.ExportGuidedAssayToFile(workflows.GetGuidedAssayWithProjectItems(gaId), file))
        Assert.Equal(DatabaseInterfaceExceptionType.ExportFailed, failed.Type)
    End Sub

    <Fact>
    Public Sub AssayWorkflowExportedWithItsProjectItemIsImportedIntoAnotherFolderUnchanged()
        Dim userId = CurrentUserId()
        Dim projects As New ProjectService()
        Dim items As New ProjectItemService()
        Dim workflows As New GuidedAssayService()
        Dim projectId = projects.CreateProject("Workflow export from", Nothing, userId)
        Dim blob = Enumerable.Range(0, 50000).Select(Function(i) CByte(i Mod 253)).ToArray()
        Dim itemId = items.CreateProjectItem(projectId, "Mapped run", Nothing, blob, ProjectItemType.Result, userId, "<Results/>")
        Dim meta As New List(Of KeyValuePair(Of String, String)) From {New KeyValuePair(Of String, String)("Ligand", "Lysozyme"), New KeyValuePair(Of String, String)("Chip", "CM5")}
        Dim gaId = workflows.CreateGuidedAssay(projectId, "Kinetic workflow", meta, "two cycles", "Kinetics", userId, "<Properties/>", "<Results/>")
        ' Links the item to the workflow. This is the only link, so the import must bring the item
        ' along through it.
        Call New ProjectItemMapService().AddProjectItemToGuidedAssay(itemId, gaId, True)
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".X100AWObject")

        workflows.ExportGuidedAssayToFile(workflows.GetGuidedAssayWithProjectItems(gaId), file)
        Dim importedId = workflows.ImportGuidedAssayFromFile(file, projects.CreateProject("Workflow import into", Nothing, userId), userId)
        System.IO.File.Delete(file)

        Dim imported = workflows.GetGuidedAssay(importedId).GA(0)
        ' Name, description and purpose are compared in one array, in the order they were passed
        ' to CreateGuidedAssay.
        Assert.Equal({"Kinetic workflow", "two cycles", "Kinetics"}, {imported.NAME, imported.DESCRIPTION, imported.PURPOSE})
        Assert.Equal({"Chip=CM5", "Ligand=Lysozyme"}, workflows.GetMetaDataForGuidedAssay(importedId).GUIDEDASSAYMETADATA.Select(Function(r) r.KEY & "=" & r.VALUE).OrderBy(Function(t) t).ToArray())
        ' Single also asserts that exactly one item is mapped to the imported workflow.
        Dim mapped = New ProjectItemMapService().GetAllProjectItemsGuidedAssayBelongsTo(importedId, True).PROJECTITEM.Single()
        Assert.Equal(blob, CType(items.GetProjectItem(mapped.PROJECTITEMID).PROJECTITEM(0)("DATABLOB"), Byte()))
    End Sub

End Class

''' <summary>An object of the tests' own, standing for anything in a file that is not an export.</summary>
<Serializable>
Public Class NotAnExport
    ''' <summary>
    ''' Shared across all instances, so the import tests can see whether deserialization ever built
    ''' an object.
    ''' </summary>
    Public Shared Made As Boolean

    <OnDeserialized>
    Private Sub Deserialized(context As StreamingContext)
        ' BinaryFormatter calls this OnDeserialized method only once it has finished building the
        ' object.
        Made = True
    End Sub
End Class
