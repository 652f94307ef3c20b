Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Main

' The X100 Evaluation program's jobs (part 009) on a made .blr, through X100ItemTestRunner (items from bin/),
' with the user checked in against the database stand-in as at the program's start.
Public Class X100MainTests
    Implements IDisposable, IClassFixture(Of DatabaseServerFixture)

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New(fixture As DatabaseServerFixture)
        Solrato.X100.DatabaseInterface.DataAccessLayer.ConnectionStringHandler.AssignSelectedConnectionName("DatabaseTests")
        Solrato.X100.SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(Solrato.X100.SecurityManagement.SecurityManager.ApplicationType.Evaluation)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    Private Shared ReadOnly Property BinFolder As String
        Get
            Return Path.GetDirectoryName(GetType(X100MainTests).Assembly.Location)
        End Get
    End Property

    ' The default method that ships in bin/System gives an opened result file its Report Point Table.
    Private Shared Sub ApplyDefaultMethod(manager As EvaluationManager, main As Form)
        manager.OpenMethod(main, Path.Combine(BinFolder, "System", "X100Default.evalmethod"), True)
    End Sub

    <Fact>
    Public Sub OpenedResultFileGetsTheDefaultMethodsItems()
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                ApplyDefaultMethod(manager, main)
                Assert.Equal({"Report Point Table"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub AppendedResultIsASecondResultFile()
        Dim blr = X100ItemTestRunner.MakeResultFile(_folder)
        Dim second = Path.Combine(_folder, "second.blr")
        File.Copy(blr, second)
        X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.AppendFile(main, second)
                Assert.Equal(2, manager.GetResultFileProperties().Count)
            End Sub)
    End Sub

    ' Save As writes a .x100Eval file that opens again with its items and notebook; Close leaves nothing open.
    <Fact>
    Public Sub SavedEvaluationFileOpensAgainWithItsItemsAndNotebook()
        Dim saved = Path.Combine(_folder, "saved.x100Eval")
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                ApplyDefaultMethod(manager, main)
                manager.EvaluationFileNotebook = "checked"
                Assert.True(manager.SaveFileAs(Nothing, saved))
                Assert.Equal(saved, manager.OpenFileName)
                Assert.False(manager.IsDirty)
                manager.CloseFile()
                Assert.False(manager.IsFileOpen)
                Assert.Equal(0, manager.EvaluationItems.Count)
            End Sub)
        X100ItemTestRunner.Run(saved,
            Sub(manager, main)
                Assert.Equal("Report Point Table", manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single().Name)
                Assert.Equal("checked", manager.EvaluationFileNotebook)
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportsWriteTheWorkbookAndTheReportPointTable()
        Dim xls = Path.Combine(_folder, "results.xls"), rpt = Path.Combine(_folder, "table.rpt")
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                ApplyDefaultMethod(manager, main)
                manager.ExportToExcel(xls)
                manager.ExportReportTable(rpt)
            End Sub)
        Assert.True(New FileInfo(xls).Length > 0)
        Dim lines = File.ReadAllLines(rpt)
        Assert.StartsWith("Cycle" & vbTab, lines(0))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "Binding" & vbTab) AndAlso l.Contains(vbTab & "151" & vbTab))
    End Sub

    ' File Properties (the main program's dialog) shows the result file; closing it keeps the notebook.
    <Fact>
    Public Sub FilePropertiesDialogClosedKeepsTheNotebook()
        Dim dialogs = X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                manager.EvaluationFileNotebook = "kept"
                Dim result = GetType(MainForm).Assembly.GetType("Solrato.X100.Evaluation.Main.FilePropertiesDialog").
                    GetMethod("DoModal", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).Invoke(Nothing, {main, manager})
                Assert.NotEqual(DialogResult.OK, result)
                Assert.Equal("kept", manager.EvaluationFileNotebook)
            End Sub)
        Assert.Contains("Properties", dialogs)
    End Sub

    ' The keyword table lists each sample injection's keywords, so the cycle carries those of "Sample 1".
    <Fact>
    Public Sub KeywordTableAndCustomReportPointsOpenTheirDialogs()
        Dim blr = X100ItemTestRunner.MakeResultFile(_folder, X100ItemTestRunner.Description.Replace("keyword AssayStepPurpose = Sample", "keyword AssayStepPurpose = Sample" & vbLf & "keyword Sample_1_Sample = Analyte B"))
        Dim left = Integer.MinValue
        Dim dialogs = X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                Assert.True(manager.KeywordTableAvailable)
                manager.KeywordTable(main)
                manager.CustomReportPoints()
            End Sub,
            Function(dialog)
                If dialog.Text = "Keyword Table" Then left = dialog.Left
                Return False
            End Function)
        Assert.Equal({"Keyword Table", "Custom Report Points"}, dialogs.Where(Function(d) d.StartsWith("Keyword") OrElse d.StartsWith("Custom")))
        ' Wider than the main window, the Keyword Table opens on the screen all the same (Mono centred it off its left edge).
        Assert.True(left >= Screen.PrimaryScreen.WorkingArea.Left)
    End Sub

    ' The explorer's rename and remove, as MainForm passes them on to the manager.
    <Fact>
    Public Sub ExplorerRenamesAndRemovesAnItem()
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                ApplyDefaultMethod(manager, main)
                manager.ChangeEvaluationItemName("Report Point Table", "RPT A", False)
                Assert.Equal("RPT A", manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single().Name)
                Assert.True(manager.DeleteEvaluationItem(main, "RPT A", True))
                Assert.Equal(0, manager.EvaluationItems.Count)
            End Sub)
    End Sub

    ' Ctrl+Alt+S: a wrong password leaves the program out of service mode.
    <Fact>
    Public Sub ServiceLoginRefusesAWrongPassword()
        Assert.False(ServiceModeLoginDialogBox.ServiceModeLogin("wrong password"))
        Dim level = GetType(MainForm).Assembly.GetType("Solrato.X100.Evaluation.Main.X100EvalGlobal").GetProperty("ServiceModeLevel").GetValue(Nothing)
        Assert.Equal(ServiceModeLevels.None, level)
    End Sub

    ' Print: the printer dialog gives back the printer and the parts chosen (file properties, keyword table, items).
    <Fact>
    Public Sub PrinterDialogGivesBackThePrinterAndTheChosenParts()
        Dim asm = GetType(MainForm).Assembly
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                ApplyDefaultMethod(manager, main)
                Dim config = Activator.CreateInstance(asm.GetType("Solrato.X100.Evaluation.Main.PrinterDialogConfiguration"), True)
                config.containsFileProperties = True
                config.containsKeywordTable = True
                Dim items = config.evaluationItems
                items.GetType().GetField("evalItems", flags).SetValue(items, manager.EvaluationItems)
                items.GetType().GetField("allowCurrentWindow", flags).SetValue(items, False)
                Dim selection = items.GetType().GetField("selection", flags)
                selection.SetValue(items, [Enum].Parse(selection.FieldType, "All"))
                Dim dialog = CType(Activator.CreateInstance(asm.GetType("Solrato.X100.Evaluation.Main.PrinterDialog"), True), Form)
                AddHandler dialog.Shown, Sub() dialog.BeginInvoke(Sub()
                                                                      CType(dialog.Controls.Find("_keywordTableCheckBox", True)(0), CheckBox).Checked = False
                                                                      CType(dialog.Controls.Find("_okButton", True)(0), Button).PerformClick()
                                                                  End Sub)
                Dim args As Object() = {main, "", config}
                Assert.Equal(DialogResult.OK, dialog.GetType().GetMethod("DoModal", flags).Invoke(dialog, args))
                Assert.Equal("Print to File", args(1))
                Assert.True(config.containsFileProperties)
                Assert.False(config.containsKeywordTable)
                Assert.Equal("All", selection.GetValue(items).ToString())
            End Sub)
    End Sub

    ' The explorer sized for its shortest names keeps Edit beside Remove (Mono's wider font pushed it into the overflow).
    <Fact>
    Public Sub NarrowExplorerKeepsEditBesideRemove()
        Dim asm = GetType(MainForm).Assembly
        Using form As New Form(), panel = CType(Activator.CreateInstance(asm.GetType("Solrato.X100.Evaluation.Main.EvaluationExplorerPanel"), True), Control)
            form.Controls.Add(panel)
            form.Show()
            Dim strip = CType(panel.Controls.Find("_editRemoveButtonToolStrip", True)(0), ToolStrip)
            panel.GetType().GetMethod("ResizeExplorer").Invoke(panel, {0})
            ' An added item shows Remove, then Edit (AddEvalItemToEvaluationExplorer).
            strip.Items("_removeToolStripButton").Visible = True
            strip.Items("_removeDisabledToolStripButton").Visible = False
            panel.GetType().GetMethod("ActivateEditButton").Invoke(panel, {Activator.CreateInstance(asm.GetType("Solrato.X100.Evaluation.Main.EvaluationItemUIProperties"), "Sensorgram", "Sensorgram", "Sensorgram", True, True, True, True)})
            strip.PerformLayout()
            Assert.Equal(ToolStripItemPlacement.Main, strip.Items("_editToolStripButton").Placement)
        End Using
    End Sub

    ' The title names the checked-in user and the file; opening and appending result files from the file system is a
    ' service function offered from level 2 upward (Ctrl+Alt+S).
    <Fact>
    Public Sub FileSystemOpenAndAppendAreOfferedFromServiceLevelTwo()
        Dim level = GetType(MainForm).Assembly.GetType("Solrato.X100.Evaluation.Main.X100EvalGlobal").GetProperty("ServiceModeLevel")
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                Using form As New MainForm()
                    GetType(MainForm).GetProperty("_evaluationManager", flags).SetValue(form, manager)
                    Dim openItem = CType(GetType(MainForm).GetProperty("_openMenuItem", flags).GetValue(form), ToolStripItem)
                    Dim appendItem = CType(GetType(MainForm).GetProperty("_appendFileMenuItem", flags).GetValue(form), ToolStripItem)
                    Try
                        level.SetValue(Nothing, ServiceModeLevels.User)
                        form.UpdateUI()
                        Assert.False(openItem.Available OrElse appendItem.Available)
                        Assert.EndsWith(" @ Solrato X100 Evaluation Software - [x100.blr]", form.Text)
                        level.SetValue(Nothing, ServiceModeLevels.Advanced)
                        form.UpdateUI()
                        Assert.True(openItem.Available AndAlso appendItem.Available)
                    Finally
                        level.SetValue(Nothing, ServiceModeLevels.None)
                    End Try
                End Using
            End Sub)
    End Sub

    ' A click on the selected item in the Evaluation Explorer starts its rename, also before the panel has seen a click
    ' (Mono's TreeView begins the edit before the panel's own MouseDown handler runs).
    <Fact>
    Public Sub ClickOnSelectedExplorerItemStartsRename()
        Dim asm = GetType(MainForm).Assembly
        Using form As New Form(), panel = CType(Activator.CreateInstance(asm.GetType("Solrato.X100.Evaluation.Main.EvaluationExplorerPanel"), True), Control)
            form.Controls.Add(panel)
            form.Show()
            Dim tree = CType(panel.Controls.Find("_treeview", True)(0), TreeView)
            Dim folder As New TreeNode("Report Point Table"), item As New TreeNode("Report Point Table") With {
                .Tag = Activator.CreateInstance(asm.GetType("Solrato.X100.Evaluation.Main.EvaluationItemUIProperties"), "Report Point Table", "ReportPointTable", "Report Point Table", False, True, False, True)}
            tree.Nodes.Add(folder)
            folder.Nodes.Add(item)
            folder.Expand()
            tree.SelectedNode = item
            GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {New MouseEventArgs(MouseButtons.Left, 1, item.Bounds.X + 2, item.Bounds.Y + 2, 0)})
            Assert.True(item.IsEditing)
        End Using
    End Sub

    ' Appending a result applies the method again while the main window keeps the item windows disabled; the old
    ' windows close all the same (Mono ignores Close on a disabled form).
    <Fact>
    Public Sub ReappliedMethodClosesDisabledItemWindows()
        X100ItemTestRunner.Run(X100ItemTestRunner.MakeResultFile(_folder),
            Sub(manager, main)
                ApplyDefaultMethod(manager, main)
                manager.ShowEvaluationItem(main, "Report Point Table")
                Dim window = Assert.Single(main.MdiChildren)
                window.Enabled = False
                ApplyDefaultMethod(manager, main)
                Assert.False(window.Visible)
            End Sub)
    End Sub

End Class
