Imports System.Data
Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.X100.Evaluation.EvaluationManagement

' Runs X100 evaluation items as the program does: the manager finds them by globbing the program folder, here bin/.
' (A class, not a module, so that its members do not clash with S200ItemTestRunner's.)
Friend NotInheritable Class X100ItemTestRunner

    ' One X100 sample cycle of flow cell 2 with the report points "Baseline" and "Binding".
    Friend Const Description As String =
        "desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf & "env ResulfFileTime=46005.25" & vbLf &
        "cycle 1" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 1" & vbLf &
        "curve Sensorgram Fc=2" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "rpoint 5 2 1 Baseline" & vbLf & "rpoint 25 2 0 Binding" & vbLf &
        "data" & vbLf & "0 100" & vbLf & "5 100" & vbLf & "10 100" & vbLf & "20 160" & vbLf & "25 151" & vbLf & "30 150" & vbLf & "end" & vbLf

    Friend Shared Function MakeResultFile(folder As String, Optional description As String = X100ItemTestRunner.Description) As String
        Directory.CreateDirectory(folder)
        Dim text = Path.Combine(folder, "x100.txt"), blr = Path.Combine(folder, "x100.blr")
        File.WriteAllText(text, description)
        Dim tool = Process.Start(New ProcessStartInfo(Path.Combine(BinFolder, "native", "mkblr"), """" & text & """ """ & blr & """") With {.UseShellExecute = False})
        tool.WaitForExit()
        Assert.Equal(0, tool.ExitCode)
        Return blr
    End Function

    Private Shared ReadOnly Property BinFolder As String
        Get
            Return Path.GetDirectoryName(GetType(X100ItemTestRunner).Assembly.Location)
        End Get
    End Property

    ' Opens blr in an X100 manager whose item creators come from bin/, runs action and closes every dialog
    ' it shows (unless answer takes it: returns True); returns the closed dialogs' titles.
    Friend Shared Function Run(blr As String, action As Action(Of EvaluationManager, Form), Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Using main As New Form() With {.IsMdiContainer = True}, timer As New Timer With {.Interval = 100}
            main.Show()
            AddHandler timer.Tick, Sub()
                                       For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList()
                                           If answer IsNot Nothing AndAlso answer(dialog) Then Continue For
                                           shown.Add(dialog.Text)
                                           dialog.Close()
                                       Next
                                   End Sub
            timer.Start()
            Dim manager As New EvaluationManager(main, "X100Eval", "1.0", 1, 0, False, FitStatistics.StandardError)
            GetType(EvaluationManager).GetField("_evaluationItemCreators", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(manager,
                Activator.CreateInstance(GetType(EvaluationItemCreatorCollection), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {BinFolder}, Nothing))
            manager.OpenFile(main, blr)
            action(manager, main)
            manager.CloseFile()
        End Using
        Return shown
    End Function

End Class

Public Class X100EvaluationManagementTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' The Report Point Table item (017), found among bin/'s X100 items, shows one row per report point of the opened file.
    <Fact>
    Public Sub ReportPointTableShowsReportPointsOfOpenedResultFile()
        Dim dialogs = X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                Assert.True(manager.IsFileOpen)
                Dim item = manager.CreateEvaluationItem(main, "ReportPointTable")
                Assert.NotNull(item)
                Assert.Equal("Report Point Table", item.Name)
                Dim window As Form = Assert.Single(main.MdiChildren)
                Assert.True(window.Visible)
                Dim grid = DirectCast(window.Controls.Find("_reportPointGrid", True).Single(), Syncfusion.Windows.Forms.Grid.GridDataBoundGrid)
                Dim table = DirectCast(grid.DataSource, DataTable)
                Assert.Equal({"Baseline", "Binding"}, table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Report Point"))).ToArray())
                Assert.Equal(151.0, CDbl(table.Rows(1)(table.Columns.Cast(Of DataColumn)().First(Function(c) c.ColumnName.StartsWith("AbsResp")))), 3)
            End Sub)
        Assert.Empty(dialogs)
    End Sub

    ' Export Report Point Table (.rpt) writes the item's columns and one tab-separated line per report point.
    <Fact>
    Public Sub ExportsReportPointTableFile()
        Dim rpt = Path.Combine(_folder, "table.rpt")
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "ReportPointTable")
                manager.ExportReportTable(rpt)
            End Sub)
        Dim lines = File.ReadAllLines(rpt).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Split(ControlChars.Tab)).ToArray()
        Assert.Equal(3, lines.Length)
        Dim column = Function(name As String) Array.IndexOf(lines(0), name)
        Assert.Equal({"Baseline", "Binding"}, lines.Skip(1).Select(Function(l) l(column("Report Point"))).ToArray())
        Assert.Equal({"N/A", "51"}, lines.Skip(1).Select(Function(l) l(column("RelResp"))).ToArray())
    End Sub

    ' Save As writes the evaluation (result data, environment with the database user, items) to a file that opens again
    ' with its items; the file stays held for writing while it is open.
    <Fact>
    Public Sub SavedEvaluationFileOpensWithItsItems()
        Dim evaluation = Path.Combine(_folder, "evaluation.x100eval")
        Using New DatabaseServerFixture()
            Solrato.X100.SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(Solrato.X100.SecurityManagement.SecurityManager.ApplicationType.Evaluation)
            Dim dialogs = X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
                Sub(manager, main)
                    manager.CreateEvaluationItem(main, "ReportPointTable")
                    Assert.True(manager.SaveFileAs(Nothing, evaluation))
                    Assert.False(manager.IsDirty)
                    manager.CloseFile()
                    manager.OpenFile(main, evaluation)
                    Assert.True(manager.IsFileOpen)
                    Assert.False(manager.IsEvaluationFileOpenedAsReadOnly)
                    Assert.Equal({"Report Point Table"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
                End Sub)
            Assert.Empty(dialogs)
        End Using
    End Sub

    ' An evaluation whose project item has no Project (the item of an evaluation kept in no project: 016 stores such an
    ' item's PROJECTID as NULL and 013 then leaves Project Nothing) opens with its items, and Save writes it back.
    <Fact>
    Public Sub EvaluationItemWithoutProjectOpensAndSaves()
        Dim evaluation = Path.Combine(_folder, "evaluation.x100eval")
        Using New DatabaseServerFixture()
            Solrato.X100.SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(Solrato.X100.SecurityManagement.SecurityManager.ApplicationType.Evaluation)
            Dim dialogs = X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
                Sub(manager, main)
                    manager.CreateEvaluationItem(main, "ReportPointTable")
                    Assert.True(manager.SaveFileAs(Nothing, evaluation))
                    manager.CloseFile()
                    Dim created As New Solrato.X100.ProjectManagement.ProjectItem("Evaluation", evaluation, Nothing, Nothing, New List(Of KeyValuePair(Of String, String)), "", Solrato.X100.DatabaseInterface.Enumerations.ProjectItemType.EvaluationResult)
                    Dim item As New Solrato.X100.ProjectManagement.ProjectItem(created.ProjectItemId)
                    manager.OpenFileFromDB(main, item)
                    Assert.True(manager.IsFileOpen)
                    Assert.Same(item, manager.EvaluationProjectItem)
                    Assert.Equal({"Report Point Table"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
                    Assert.True(manager.SaveFile())
                    Assert.False(manager.IsDirty)
                End Sub)
            Assert.Empty(dialogs)
        End Using
    End Sub

    ' A method naming an item type that this install lacks (a plus-package item on a basic install) applies the rest,
    ' and the opened file stays open.
    <Fact>
    Public Sub MethodWithUnavailableItemTypeKeepsFileOpen()
        Dim method = Path.Combine(_folder, "table.evalmethod")
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "ReportPointTable")
                manager.SaveMethod(method)
                Dim doc As New Xml.XmlDocument()
                doc.Load(method)
                Dim item = DirectCast(doc.SelectSingleNode("EvaluationMethod/EvaluationItems").FirstChild, Xml.XmlElement)
                doc.SelectSingleNode("EvaluationMethod/EvaluationItems").AppendChild(item.CloneNode(True))
                item.SetAttribute("ClassName", "Solrato.X100.Evaluation.NotInstalled.Item")
                doc.Save(method)
                manager.OpenMethod(main, method, True)
                Assert.True(manager.IsFileOpen)
                Assert.Equal({"Report Point Table"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
            End Sub)
    End Sub

    ' A rename to an empty name is refused with the exception type the explorer (009) cancels its edit on.
    <Fact>
    Public Sub RenameToEmptyNameIsRefusedAsEmptyItemName()
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "ReportPointTable")
                Dim refused = Assert.Throws(Of EvaluationManagementException)(Sub() manager.ChangeEvaluationItemName("Report Point Table", " "))
                Assert.Equal(EvaluationManagementExceptionType.EmptyItemName, refused.Type)
                Assert.Equal({"Report Point Table"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
            End Sub)
    End Sub

End Class
