Imports System.Windows.Forms
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.DataAccessLayer
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.ProjectManagement
Imports Solrato.X100.SecurityManagement

''' <summary>
''' The database dialogs of project management (013) on the SQL Server stand-in: File > Open Run,
''' Save As into a new folder, search keys of a run, the project list.
''' </summary>
Public Class ProjectManagementTests
    Implements IClassFixture(Of DatabaseServerFixture)

    ''' <summary>
    ''' xunit builds the fixture once for the class and hands it to each test instance. Every
    ''' instance again selects the "DatabaseTests" connection, sets the current user for the
    ''' Evaluation application and initializes the project manager before its test runs.
    ''' </summary>
    Public Sub New(fixture As DatabaseServerFixture)
        ConnectionStringHandler.AssignSelectedConnectionName("DatabaseTests")
        SecurityManager.Instance.CheckUserAndSetCurrentUser(SecurityManager.ApplicationType.Evaluation)
        ProjectManager.Instance.Initialize("Solrato X100 Evaluation Tests")
    End Sub

    ''' <summary>
    ''' Returns the text of every row in the dialog's item list, in display order.
    ''' </summary>
    Private Shared Function ItemNames(form As Form) As String()
        Return Find(Of ListView)(form, "_dataDeluxListView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Sub SelectItem(form As Form, text As String)
        ' Single throws when no row, or more than one row, carries the text, so a missing or
        ' duplicated item fails the test here.
        Find(Of ListView)(form, "_dataDeluxListView").Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = text).Selected = True
    End Sub

    ' A project item of the given type in the folder, with the given bytes as its data.
    Private Shared Function NewItem(folder As Project, name As String, type As ProjectItemType, data As Byte()) As ProjectItem
        ' GetTempFileName creates an empty file, which is filled with data and handed to
        ' CreateProjectItem as the item's content.
        Dim file = Path.GetTempFileName()
        System.IO.File.WriteAllBytes(file, data)
        Return folder.CreateProjectItem(name, type, file)
    End Function

    <Fact>
    Public Sub OpenRunListsTheRunsAndReturnsThePickedOne()
        ' A GUID in each folder name keeps this test's folder apart from folders left in the
        ' shared database by other tests or earlier runs.
        Dim folder As New Project("Open " & Guid.NewGuid().ToString("N"), "")
        NewItem(folder, "Run A", ProjectItemType.Result, New Byte() {1})
        NewItem(folder, "Run C", ProjectItemType.Result, New Byte() {3, 4, 5})
        NewItem(folder, "Evaluation B", ProjectItemType.EvaluationResult, New Byte() {2})

        Dim picked As ProjectItemNoLob = Nothing
        Dim listed As String() = Nothing
        ' Drive receives a function that shows the dialog over an owner, and steps named by window
        ' caption. Here only the Open Run dialog is expected, and its Open button closes it with
        ' Run C picked.
        Dim result = Drive(Function(owner) OpenDialogBox.DoModal(owner, "Open Run", ViewDataTypes.Results, picked, "Open_run"),
            [Step]("Open Run", Sub(form)
                                   listed = ItemNames(form)
                                   SelectItem(form, "Run C")
                                   Click(form, "_openButton")
                               End Sub))

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("Run A", listed)
        ' Asking for ViewDataTypes.Results lists the result items and leaves out the evaluation
        ' result in the same folder.
        Assert.DoesNotContain("Evaluation B", listed)
        Assert.Equal("Run C", picked.Name)
        ' A ProjectItem built from picked gives its folder and its stored bytes. {3, 4, 5}
        ' identifies Run C and no other item.
        Dim run As New ProjectItem(picked)
        Assert.Equal(folder.ProjectId, run.Project.ProjectId)
        Assert.Equal(New Byte() {3, 4, 5}, System.IO.File.ReadAllBytes(run.GetData().TempFileName))
    End Sub

    <Fact>
    Public Sub SaveAsCreatesTheNewFolderAndListsTheEvaluationsSavedThere()
        Dim folderName = "Saved " & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim name = "Evaluation 1"
        Dim project As Project = Nothing
        Dim result = Drive(Function(owner) SaveAsDialogBox.DoModal(owner, ViewDataTypes.Evaluations, name, project, Nothing),
            [Step]("Save As", Sub(form) Click(form, "_newFolderButton")),
            [Step]("New Folder", Sub(form)
                                     ' The name is typed with spaces around it, and the folder
                                     ' asserted below has none, so the dialog trims the name it
                                     ' creates.
                                     Find(Of TextBox)(form, "_projectNameTextBox").Text = "  " & folderName & " "
                                     Click(form, "_okButton")
                                 End Sub),
            [Step]("Save As", Sub(form) Click(form, "_saveButton")))

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(folderName, project.Name)
        ' name and project come back from the dialog by reference. name is unchanged because no
        ' listed item was picked.
        Assert.Equal("Evaluation 1", name)
        ' The new folder records the user set in the constructor as its creator.
        Assert.Equal(SecurityManager.Instance.CurrentUser.UserId, project.CreatedByUserId)
        ' X100 Evaluation stores the evaluation in the chosen folder (010 FileItem.SaveEvaluationFileAs).
        Dim saved As New ProjectItem(project, Nothing, name, Nothing, ProjectItemType.ItemGroup)

        Dim listed As String() = Nothing
        Dim again As String = ""
        Dim sameFolder As Project = project
        ' again starts empty and sameFolder is the new folder. Selecting the listed item copies
        ' its name into again, and saving keeps the same folder.
        result = Drive(Function(owner) SaveAsDialogBox.DoModal(owner, ViewDataTypes.Evaluations, again, sameFolder, Nothing),
            [Step]("Save As", Sub(form)
                                  listed = ItemNames(form)
                                  SelectItem(form, "Evaluation 1")
                                  Click(form, "_saveButton")
                              End Sub))
        Assert.Equal(DialogResult.OK, result)
        ' Only the evaluation just stored shows up, so the dialog lists the folder that was passed
        ' in.
        Assert.Equal({"Evaluation 1"}, listed)
        Assert.Equal("Evaluation 1", again)
        Assert.Equal(saved.Project.ProjectId, sameFolder.ProjectId)
    End Sub

    <Fact>
    Public Sub NewFolderWithATakenNameSaysSoAndStaysOpen()
        ' Constructing the project stores it, so its name is already taken when it is typed into
        ' New Folder.
        Dim taken As New Project("Taken " & Guid.NewGuid().ToString("N").Substring(0, 12), "")
        Dim name = "Evaluation 2"
        Dim project As Project = Nothing
        Dim message As String = Nothing
        Dim result = Drive(Function(owner) SaveAsDialogBox.DoModal(owner, ViewDataTypes.Evaluations, name, project, Nothing),
            [Step]("Save As", Sub(form) Click(form, "_newFolderButton")),
            [Step]("New Folder", Sub(form)
                                     Find(Of TextBox)(form, "_projectNameTextBox").Text = taken.Name
                                     Click(form, "_okButton")
                                 End Sub),
            [Step]("Database", Sub(form)
                                   message = MessageText(form)
                                   form.Close()
                               End Sub),
            [Step]("New Folder", Sub(form) Click(form, "_cancelButton")),
            [Step]("Save As", Sub(form) Click(form, "_cancelButton")))

        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal("A folder with this name already exists. Choose another name.", message)
        ' A search over the full date range finds exactly one folder with that name, so the
        ' refused attempt stored nothing.
        Assert.Single(New ProjectService().GetAllProjects(taken.Name, -1, Date.MinValue, #12/31/9999 11:59:59 PM#).PROJECT)
    End Sub

    ' Save As opens in the folder last saved into; browsing to another folder and cancelling does not change it.
    <Fact>
    Public Sub SaveAsCancelledInAnotherFolderKeepsTheFolderLastSavedInto()
        Dim used As New Project("Used " & Guid.NewGuid().ToString("N").Substring(0, 12), "")
        Dim other As New Project("Other " & Guid.NewGuid().ToString("N").Substring(0, 12), "")
        Dim name = "Evaluation 3"
        ' The first Save As starts in the used folder and saves there, which makes it the folder
        ' last saved into.
        Dim project As Project = used
        Assert.Equal(DialogResult.OK, Drive(Function(owner) SaveAsDialogBox.DoModal(owner, ViewDataTypes.Evaluations, name, project, Nothing),
            [Step]("Save As", Sub(form) Click(form, "_saveButton"))))
        ' The second dialog gets Nothing, so it opens in the remembered folder. Selecting the
        ' other folder and cancelling must leave that memory alone.
        project = Nothing
        Drive(Function(owner) SaveAsDialogBox.DoModal(owner, ViewDataTypes.Evaluations, name, project, Nothing),
            [Step]("Save As", Sub(form)
                                  Dim tree = Find(Of TreeView)(form, "_quickFilterTreeView")
                                  tree.SelectedNode = tree.Nodes.Find(other.Name, True).Single()
                                  Click(form, "_cancelButton")
                              End Sub))

        Dim opened As String = Nothing
        project = Nothing
        Drive(Function(owner) SaveAsDialogBox.DoModal(owner, ViewDataTypes.Evaluations, name, project, Nothing),
            [Step]("Save As", Sub(form)
                                  ' The third dialog also gets Nothing. The node it opens on is
                                  ' read by its Name, which is the folder's name.
                                  opened = Find(Of TreeView)(form, "_quickFilterTreeView").SelectedNode.Name
                                  Click(form, "_cancelButton")
                              End Sub))
        Assert.Equal(used.Name, opened)
    End Sub

    ' The text a message dialog box (002 MessageDialogBox) paints.
    Private Shared Function MessageText(form As Form) As String
        ' The text is read by reflection from the box's private _messageText field, since the box
        ' paints it rather than showing it in a control.
        Return CStr(form.GetType().GetField("_messageText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form))
    End Function

    <Fact>
    Public Sub SaveAsWithoutAFolderSaysSoAndStaysOpen()
        Dim name = "No folder"
        Dim project As Project = Nothing
        Dim message As String = Nothing
        Dim result = Drive(Function(owner) SaveAsDialogBox.DoModal(owner, ViewDataTypes.Evaluations, name, project, Nothing),
            [Step]("Save As", Sub(form)
                                  Dim tree = Find(Of TreeView)(form, "_quickFilterTreeView")
                                  ' The first node of the tree is selected and Save is clicked. A
                                  ' box captioned "Folder" appears instead of a save, and after
                                  ' the cancel project is still Nothing.
                                  tree.SelectedNode = tree.Nodes(0)
                                  Click(form, "_saveButton")
                              End Sub),
            [Step]("Folder", Sub(form)
                                 message = MessageText(form)
                                 form.Close()
                             End Sub),
            [Step]("Save As", Sub(form) Click(form, "_cancelButton")))

        Assert.Equal(DialogResult.Cancel, result)
        Assert.Contains("Select a folder.", message)
        Assert.Null(project)
    End Sub

    <Fact>
    Public Sub SearchKeyIsCreatedAddedToARunAndRemovedAgain()
        Dim folder As New Project("Keys " & Guid.NewGuid().ToString("N"), "")
        ' The dialog works on a ProjectItemNoLob, built here from the id of the run just stored.
        Dim run = New ProjectItemNoLob(NewItem(folder, "Keyed run", ProjectItemType.Result, New Byte() {9}).ProjectItemId)
        Dim keyName = "Key " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim itemKeywords As New ProjectItemKeywordsService()

        ' Add opens New Search Key, and OK returns to the list. There the new key is found by name
        ' and checked, and OK applies it to the run.
        Dim result = Drive(Function(owner) SearchKeysDialogBox.DoModal(owner, run),
            [Step]("Set Search Keys For 'Keyed run'", Sub(form) Click(form, "_addButton")),
            [Step]("New Search Key", Sub(form)
                                         Find(Of TextBox)(form, "_nameTextBox").Text = keyName
                                         Find(Of TextBox)(form, "_descriptionTextBox").Text = "made by the test"
                                         Click(form, "_okButton")
                                     End Sub),
            [Step]("Set Search Keys", Sub(form)
                                          Dim keys = Find(Of CheckedListBox)(form, "_keysCheckedListBox")
                                          ' FindIndex gives -1 when the key is missing from the
                                          ' list, and SetItemChecked then throws, so a key that
                                          ' was not listed fails the test here.
                                          keys.SetItemChecked(keys.Items.Cast(Of SearchKey)().ToList().FindIndex(Function(k) k.Name = keyName), True)
                                          Click(form, "_okButton")
                                      End Sub))
        Assert.Equal(DialogResult.OK, result)
        ' The key is looked up by its unique name over the full date range. Single fails if the
        ' dialog stored none or more than one.
        Dim key = New KeywordsService().GetAllKeywords(keyName, -1, Date.MinValue, #12/31/9999 11:59:59 PM#).KEYWORDS.Single()
        Assert.Equal("made by the test", key.DESCRIPTION)
        Assert.True(itemKeywords.IsKeywordAddedToProjectItem(run.ProjectItemId, key.KEYWORDID))
        Dim search As New Specialized.StringCollection From {keyName}
        ' A project item search by the key returns exactly this run, showing that the link to the
        ' run was stored.
        Assert.Equal({"Keyed run"}, New ProjectItemService().GetAllProjectItems(keywords:=search).PROJECTITEM.Select(Function(r) r.NAME).ToArray())

        Dim wasChecked As Boolean
        result = Drive(Function(owner) SearchKeysDialogBox.DoModal(owner, run),
            [Step]("Set Search Keys", Sub(form)
                                          Dim keys = Find(Of CheckedListBox)(form, "_keysCheckedListBox")
                                          Dim index = keys.Items.Cast(Of SearchKey)().ToList().FindIndex(Function(k) k.Name = keyName)
                                          ' wasChecked shows that the second dialog opened with
                                          ' the key already ticked for this run, before it is
                                          ' unticked.
                                          wasChecked = keys.GetItemChecked(index)
                                          keys.SetItemChecked(index, False)
                                          Click(form, "_okButton")
                                      End Sub))
        Assert.Equal(DialogResult.OK, result)
        Assert.True(wasChecked)
        Assert.False(itemKeywords.IsKeywordAddedToProjectItem(run.ProjectItemId, key.KEYWORDID))
        ' Unticking and OK removes the link, so the same search now finds no items.
        Assert.Empty(New ProjectItemService().GetAllProjectItems(keywords:=search).PROJECTITEM)
    End Sub

    <Fact>
    Public Sub DeletedSearchKeyIsGoneFromTheRunsItWasOn()
        Dim folder As New Project("Delete keys " & Guid.NewGuid().ToString("N"), "")
        Dim run = New ProjectItemNoLob(NewItem(folder, "Run with key", ProjectItemType.Result, New Byte() {1}).ProjectItemId)
        Dim key As New SearchKey("Gone " & Guid.NewGuid().ToString("N").Substring(0, 8), "")
        Dim itemKeywords As New ProjectItemKeywordsService()
        ' The key and its link to the run are made in code, so only the deletion goes through the
        ' dialog.
        itemKeywords.AddProjectItemToKeyword(run.ProjectItemId, key.SearchKeyId)

        Dim listedAfter As String() = Nothing
        Dim result = Drive(Function(owner) SearchKeysDialogBox.DoModal(owner, run),
            [Step]("Set Search Keys", Sub(form)
                                          Dim keys = Find(Of CheckedListBox)(form, "_keysCheckedListBox")
                                          keys.SelectedIndex = keys.Items.Cast(Of SearchKey)().ToList().FindIndex(Function(k) k.Name = key.Name)
                                          Click(form, "_deleteButton")
                                      End Sub),
            [Step]("Solrato X100", Sub(form) form.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()),
            [Step]("Set Search Keys", Sub(form)
                                          listedAfter = Find(Of CheckedListBox)(form, "_keysCheckedListBox").Items.Cast(Of SearchKey)().Select(Function(k) k.Name).ToArray()
                                          Click(form, "_cancelButton")
                                      End Sub))

        ' The dialog is then cancelled, yet the key is gone from the list, from the keywords and
        ' from the run, so deletion takes effect at once, not on OK.
        Assert.Equal(DialogResult.Cancel, result)
        Assert.DoesNotContain(key.Name, listedAfter)
        Assert.Empty(New KeywordsService().GetAllKeywords(key.Name).KEYWORDS)
        Assert.Empty(itemKeywords.GetAllKeywordsProjectItemBelongsTo(run.ProjectItemId).KEYWORDS)
    End Sub

    ' A run's wizard result is stored as XML text and read back when the run is opened in its workflow.
    <Fact>
    Public Sub WizardResultOfARunIsReadBackWithItsValuesTypesAndRuntimeParameters()
        Dim folder As New Project("Results " & Guid.NewGuid().ToString("N"), "")
        ' The value holds a quote, an ampersand and angle brackets, all of which XML text must
        ' escape. Reading back the same string shows they survive storage.
        Dim result As New WizardResult("Wizard", "Ligand 'A' & <B>")
        result.AddSubResult(New WizardResult("Flow rate", 30))
        result.AddRuntimeParameterCommand(True, "Capture")
        result.AddRuntimeParameterCommand(True, "Regeneration")
        Dim file = Path.GetTempFileName()
        ' The wizard result is stored as the text returned by its ToString.
        Dim run As New ProjectItem("Run", file, folder, Nothing, New List(Of KeyValuePair(Of String, String)), result.ToString(), ProjectItemType.Result)

        Dim read = New ProjectItem(run.ProjectItemId).WizardResult
        Assert.Equal("Ligand 'A' & <B>", read.Value)
        ' 30 was added as an Integer and comes back as IntegerResult, so the value's type survives
        ' the text.
        Assert.Equal(ResultType.IntegerResult, read.GetResult("Flow rate").Type)
        ' The commands are sorted before comparing, so the order in which they are read back is
        ' not relied on.
        Assert.Equal({"Capture", "Regeneration"}, read.GetRuntimeParameterCommands(True).OrderBy(Function(c) c).ToArray())
    End Sub

    <Fact>
    Public Sub FolderWithAResultAndAWorkflowIsListedSortedAndGroupedByModified()
        Dim folder As New Project("Workflow " & Guid.NewGuid().ToString("N"), "")
        Dim run = NewItem(folder, "Run", ProjectItemType.Result, New Byte() {1})
        Dim metaData As New List(Of KeyValuePair(Of String, String)) From {New KeyValuePair(Of String, String)("Ligand", "L1"), New KeyValuePair(Of String, String)("Analyte", "A1")}
        ' A kinetics guided assay is created in the same folder and the run is mapped to it, so
        ' the folder holds both a result and a workflow.
        Dim assay = New GuidedAssayService().CreateGuidedAssay(folder.ProjectId, "Assay", metaData, "", WorkflowPurpose.Kinetics.ToString, SecurityManager.Instance.CurrentUser.UserId, Nothing, Nothing)
        Call New ProjectItemMapService().AddProjectItemToGuidedAssay(run.ProjectItemId, assay, True)

        Dim listed As String() = Nothing
        ' The data view is hosted in a plain form captioned "Projects". InitializeData runs inside
        ' the function given to Drive, just before the form is shown modally.
        Dim view As New DataUserControl With {.Dock = DockStyle.Fill}
        Using form As New Form With {.Text = "Projects"}
            form.Controls.Add(view)
            Drive(Function(owner)
                      view.InitializeData(False)
                      Return form.ShowDialog(owner)
                  End Function,
                [Step]("Projects", Sub(f)
                                       Dim tree = Find(Of TreeView)(f, "_quickFilterTreeView")
                                       tree.SelectedNode = tree.Nodes.Find(folder.Name, True).Single()
                                       listed = Find(Of ListView)(f, "_dataDeluxListView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " / " & i.Group.Header).ToArray()
                                       f.Close()
                                   End Sub))
        End Using
        ' Both items were changed today, so both fall in the "Modified: Today" group, with the
        ' assay listed before the run.
        Assert.Equal({"Assay / Modified: Today", "Run / Modified: Today"}, listed)
    End Sub

End Class
