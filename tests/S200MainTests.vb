Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.Main

Public Class S200MainTests

    Private Shared Function Invoke(typeName As String, target As Object, method As String, ParamArray args As Object()) As Object
        Dim t = GetType(MainForm).Assembly.GetType("Solrato.S200.Evaluation.Main." & typeName)
        Return t.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ' A command-line file name in quotes keeps its spaces; the rest of the line stays for the next token.
    <Fact>
    Public Sub CommandLineTokenHonoursQuotes()
        Dim form = FormatterServices.GetUninitializedObject(GetType(MainForm))
        Dim args As Object() = {"""/data/My Run/a.blr"" -s"}
        Dim token = GetType(MainForm).GetMethod("GetQuotedString", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
        Assert.Equal("/data/My Run/a.blr", token)
        Assert.Equal(" -s", args(0))
    End Sub

    ' A second backup of the same file gets the _b2 suffix instead of overwriting the first.
    <Fact>
    Public Sub BackupKeepsEarlierCopies()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim backup = Path.Combine(folder, "backup")
        Directory.CreateDirectory(backup)
        Try
            Dim bme = Path.Combine(folder, "run.bme")
            File.WriteAllText(bme, "1")
            Invoke("Util", Nothing, "Backup", backup, bme, Nothing)
            Invoke("Util", Nothing, "Backup", backup, bme, Nothing)
            Assert.Equal({"run.bme", "run_b2.bme"}, Directory.GetFiles(backup).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    ' A click on the selected item in the Evaluation Explorer starts its rename, also when the node last clicked
    ' was a folder (Mono's TreeView begins the edit before the panel's own MouseDown handler runs).
    <Fact>
    Public Sub ClickOnSelectedItemStartsRename()
        Dim asm = GetType(MainForm).Assembly
        Using form As New Form(), panel = CType(Activator.CreateInstance(asm.GetType("Solrato.S200.Evaluation.Main.NavigationPanel"), True), Control)
            form.Controls.Add(panel)
            form.Show()
            Dim tree = CType(panel.Controls.Find("_treeview", True)(0), TreeView)
            Dim folder As New TreeNode("Kinetics"), item As New TreeNode("Kinetic Screen") With {
                .Tag = Activator.CreateInstance(asm.GetType("Solrato.S200.Evaluation.Main.EvaluationItemUIProperties"), "Kinetic Screen", "KineticScreen", "Kinetics", True, True, True, True, True)}
            tree.Nodes.Add(folder)
            folder.Nodes.Add(item)
            folder.Expand()
            panel.GetType().GetField("_mySelectedNode", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(panel, folder)
            tree.SelectedNode = item
            GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {New MouseEventArgs(MouseButtons.Left, 1, item.Bounds.X + 2, item.Bounds.Y + 2, 0)})
            Assert.True(item.IsEditing)
        End Using
    End Sub

    ' After a folder, a click on an editable item shows Remove and Edit side by side (Mono left Edit at its
    ' overflow bounds, under Remove).
    <Fact>
    Public Sub ExplorerRemoveAndEditDoNotOverlap()
        Dim asm = GetType(MainForm).Assembly
        Using form As New Form(), panel = CType(Activator.CreateInstance(asm.GetType("Solrato.S200.Evaluation.Main.NavigationPanel"), True), Control)
            panel.Width = 213
            form.Controls.Add(panel)
            form.Show()
            Dim tree = CType(panel.Controls.Find("_treeview", True)(0), TreeView)
            Dim strip = CType(panel.Controls.Find("_editRemoveButtonToolStrip", True)(0), ToolStrip)
            Dim folder As New TreeNode("Kinetics"), item As New TreeNode("Kinetic Screen") With {
                .Tag = Activator.CreateInstance(asm.GetType("Solrato.S200.Evaluation.Main.EvaluationItemUIProperties"), "Kinetic Screen", "KineticScreen", "Kinetics", True, True, True, True, True)}
            tree.Nodes.Add(folder)
            folder.Nodes.Add(item)
            folder.Expand()
            For Each node In {folder, item}
                GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 2, node.Bounds.Y + 2, 0)})
            Next
            Assert.False(strip.Items("_removeToolStripButton").Bounds.IntersectsWith(strip.Items("_editToolStripButton").Bounds))
        End Using
    End Sub

End Class
