' Shows a modal dialog that asks for a name and a destination folder for saving an item of a given
' data type. The shared DoModal builds the dialog, seeds the name and folder, shows it, and then
' writes the typed name and the chosen folder back through ByRef parameters, recording the folder
' as the last used project on OK. Selecting a node in the quick filter tree lists existing items
' of the dialog's data type under that filter, and choosing an item copies its name into the name
' box. Save checks the name length and that a folder is chosen before setting OK. The folder is
' captured on FormClosed into a field that DoModal reads once ShowDialog returns.
Imports Solrato.Framework
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.Enumerations
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.SecurityManagement

Public Class SaveAsDialogBox
#Region " Fields "

    ''' <summary>
    ''' When set, this workflow's project replaces the caller's default folder in InitializeDialog.
    ''' </summary>
    Private _partOfWorkflow As Workflow = Nothing
    ''' <summary>
    ''' Decides which kind of item FillFilesInDeluxListView queries and whether the workflow list is
    ''' filled as well.
    ''' </summary>
    Private _dataType As ViewDataTypes
    Private _listOfKeywords As List(Of Long)
    ''' <summary>
    ''' The folder selected when the dialog closed. Read on FormClosed: under Mono the tree loses its
    ''' selection with its handle once the modal dialog has closed.
    ''' </summary>
    Private _selectedProject As Project = Nothing

#End Region

#Region " Constructor(s) "

    ''' <summary>
    ''' Private, so code outside the class gets the dialog only through the shared DoModal
    ''' overloads.
    ''' </summary>
    Private Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region " Set Dialog - Wiring of Events "

    ''' <summary>
    ''' Uses the title "Save As", so the help handlers pick the workflow help topic rather than the
    ''' results one.
    ''' </summary>
    Public Overloads Shared Function DoModal(ByVal parent As System.Windows.Forms.Form, ByVal dataType As ViewDataTypes, ByRef name As String, _
        ByRef project As Project, Optional ByVal partOfWorkflow As Workflow = Nothing) As System.Windows.Forms.DialogResult

        Return DoModal(parent, "Save As", dataType, name, project, partOfWorkflow)

    End Function

    ''' <summary>
    ''' Name and project are overwritten even when the user cancels, so callers must check the
    ''' returned result before using them.
    ''' </summary>
    Public Overloads Shared Function DoModal(ByVal parent As System.Windows.Forms.Form, ByVal dialogTitle As String, ByVal dataType As ViewDataTypes, ByRef name As String, _
        ByRef project As Project, Optional ByVal partOfWorkflow As Workflow = Nothing) As System.Windows.Forms.DialogResult


        ' Create instance of dialog box.
        Using dlg As New SaveAsDialogBox

        ' Both fields are set before InitializeDialog, which reads _partOfWorkflow to choose the
        ' default folder.
        dlg._partOfWorkflow = partOfWorkflow
        dlg._dataType = dataType


        ' Set dialog title.
        dlg.Text = dialogTitle

        'initialize dialog
        dlg.InitializeDialog(name, project)

        'show dialog
        dlg.ShowDialog(parent)

        'get results
        Dim newName As String = dlg._nameTextBox.Text
        ' Read from the field filled in FormClosed, not from the tree, which may no longer hold a
        ' selection here.
        Dim selectedProject As Project = dlg._selectedProject

        name = newName
        project = selectedProject

        ' Remember the selected folder as the last used project.
        If dlg.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Only an OK result updates the last used project, which at this point equals the
            ' folder just captured.
            ProjectManager.Instance.LastUsedProject = project
        End If

        ' The result is read inside Using, before the dialog is disposed.
        Return dlg.DialogResult
        End Using


    End Function


    ''' <summary>
    ''' A workflow's project takes precedence over defaultProject. Columns are built first so the
    ''' list already has them when a tree selection fills it.
    ''' </summary>
    Private Sub InitializeDialog(ByVal defaultName As String, Optional ByVal defaultProject As Project = Nothing)

        If _partOfWorkflow IsNot Nothing Then
            defaultProject = _partOfWorkflow.Project
        End If

        CreateAllFilesColumns()

        ' Initialize quick filter tree.
        FilterUserControl.RefreshQuickfilter(_quickFilterTreeView, True, defaultProject)

        ' Set name field to name of file.
        _nameTextBox.Text = defaultName

    End Sub


    ''' <summary>
    ''' Returns Nothing when no node is selected, the node has no tag, or its filter is not on a
    ''' folder, for example a user-only filter; the tag is assumed to hold a Filter.
    ''' </summary>
    Private Function GetSelectedProject() As Project

        If (_quickFilterTreeView.SelectedNode Is Nothing) OrElse (_quickFilterTreeView.SelectedNode.Tag Is Nothing) Then
            Return Nothing
        End If

        Dim f As Filter = CType(_quickFilterTreeView.SelectedNode.Tag, Filter)

        If Not f.IsFilteredOnFolder() Then
            Return Nothing
        End If

        Return f.Folder

    End Function


    ''' <summary>
    ''' Templates and any other type yield Nothing.
    ''' </summary>
    Private Function GetImageFromDataType(ByVal dataType As ViewDataTypes) As System.Drawing.Image

        Select Case dataType
            Case ViewDataTypes.EvaluationResults
                Return _filesImageList.Images("bme.ico")
            Case ViewDataTypes.Results
                Return _filesImageList.Images("ble.ico")
            Case ViewDataTypes.Templates
                Return Nothing
            Case ViewDataTypes.Workflows
                Return _filesImageList.Images("workflow.ico")
        End Select

        Return Nothing

    End Function


    ''' <summary>
    ''' Appends rows without clearing the list, relying on FillFilesInDeluxListView having cleared
    ''' it first. A failing row shows an error and the loop moves on to the next row.
    ''' </summary>
    Private Sub FillWorkflowListView(ByVal filter As Filter)

        Dim service As New GuidedAssayService
        Dim ds As GaDataSetNoLob
        Try
            _dataDeluxListView.BeginUpdate()


            If filter Is Nothing Then
                ' Date.MinValue through the last second of 9999 spans every date, so no date
                ' restriction applies.
                ds = service.GetAllGuidedAssays(Nothing, Nothing, Nothing, Nothing, Nothing, -1, Date.MinValue, #12/31/9999 11:59:59 PM#)
            Else

                ' Stays -1 unless the filter is on a user, the same value the unfiltered call
                ' above passes.
                Dim userId As Long = -1
                Dim folderIdList As ArrayList = Nothing

                If filter.IsFilteredOnUser() Then
                    userId = filter.User.UserId
                End If

                If filter.IsFilteredOnFolder() Then
                    folderIdList = New ArrayList
                    folderIdList.Add(filter.Folder.ProjectId)
                End If

                ' Only the first page of 100 rows is requested, newest modification first, so a
                ' filtered view shows at most 100 workflows.
                ds = service.GetAllGuidedAssaysPaged(100, 1, SortOrder.ModifiedDateDesc, folderIdList, Nothing, Nothing, filter.ItemName, Nothing, userId, Date.MinValue, #12/31/9999 11:59:59 PM#)

            End If

            For Each row As GaDataSetNoLob.GARow In ds.GA.Rows
                Try
                    Dim wf As New WorkflowNoLob(row)
                    Dim lvi As New ListViewItem(wf.Name, "workflow.ico")
                    lvi.Tag = wf
                    lvi.SubItems.Add(wf.ModifiedDate.ToString)
                    lvi.SubItems.Add(wf.CreatedByUserFullName)
                    lvi.SubItems.Add(wf.Type)
                    _dataDeluxListView.Items.Add(lvi)
                Catch ex As Exception
                    ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)

                End Try
            Next

        Finally
            _dataDeluxListView.EndUpdate()

        End Try

    End Sub

    ''' <summary>
    ''' Clear removes columns as well as items. Width -2 sizes the Name column to its header, and -1
    ''' sizes the others to their content; each column is tagged with its DataColumns value.
    ''' </summary>
    Private Sub CreateAllFilesColumns()

        'setup an empty project item collection 
        Dim dic As New ProjectItemDataSet
        Try
            _dataDeluxListView.BeginUpdate()
            _dataDeluxListView.Clear()


            Dim c1 As ColumnHeader = _dataDeluxListView.Columns.Add("Name")
            c1.Tag = DataColumns.Name
            c1.Width = -2

            Dim c2 As ColumnHeader = _dataDeluxListView.Columns.Add("Modified")
            c2.Tag = DataColumns.ModifiedDate
            c2.Width = -1

            Dim c3 As ColumnHeader = _dataDeluxListView.Columns.Add("Created By")
            c3.Tag = DataColumns.CreatedBy
            c3.Width = -1

            Dim c4 As ColumnHeader = _dataDeluxListView.Columns.Add("Type")
            c4.Tag = DataColumns.Type
            c4.Width = -1

        Finally
            _dataDeluxListView.EndUpdate()

        End Try

    End Sub


    ''' <summary>
    ''' Clears items, groups and sorter before querying. For Workflows it returns once the list is
    ''' empty, and Finally still calls EndUpdate, leaving FillWorkflowListView to add the rows.
    ''' </summary>
    Friend Sub FillFilesInDeluxListView(ByVal filter As Filter)

        Try

            Dim piService As New ProjectItemService
            _dataDeluxListView.BeginUpdate()
            _dataDeluxListView.Items.Clear()
            _dataDeluxListView.Groups.Clear()
            ' Removing the sorter stops the list from re-sorting as each item is added; SortList
            ' and GroupList order the items once at the end.
            _dataDeluxListView.ListViewItemSorter = Nothing

            ' Create dataset containing required projects.
            Dim result As ProjectItemDataSetNoLob

            ' Both ids stay -1 when the filter is not on a user or a folder respectively.
            Dim userId As Long = -1
            Dim folderId As Long = -1
            Dim type As ProjectItemType

            If filter.IsFilteredOnUser() Then
                userId = filter.User.UserId
            End If

            If filter.IsFilteredOnFolder() Then
                folderId = filter.Folder.ProjectId
            End If

            Select Case _dataType
                Case ViewDataTypes.EvaluationResults
                    type = ProjectItemType.EvaluationResults
                Case ViewDataTypes.Results
                    type = ProjectItemType.Results
                Case ViewDataTypes.Templates
                    type = ProjectItemType.EvaluationTemplate
                Case ViewDataTypes.Workflows
                    ' Workflows are listed by FillWorkflowListView.
                    Return
            End Select

            Dim projectItems As DataRowCollection = piService.GetAllProjectItems(folderId, type, Nothing, Nothing, Nothing, userId, Date.MinValue, #12/31/9999 11:59:59 PM#).ProjectItem.Rows


            ' Fill list of projects.
            For Each workflowsDataRow As ProjectItemDataSetNoLob.PROJECTITEMRow In projectItems
                Dim piwf As New ProjectItemNoLob(workflowsDataRow)

                Dim templateImage As String = ""
                ' Items of any other type get an empty image key and so show no icon.
                Select Case piwf.Type
                    Case ProjectItemType.Results
                        templateImage = "blr.ico"
                    Case ProjectItemType.EvaluationTemplate
                        templateImage = "blw.ico"
                    Case ProjectItemType.EvaluationResults
                        templateImage = "bme.ico"
                End Select

                Dim lvi As New ListViewItem(piwf.Name, templateImage)
                _dataDeluxListView.Items.Add(lvi)

                lvi.Tag = piwf
                lvi.SubItems.Add(piwf.ModifiedDate.ToString())
                lvi.SubItems.Add(piwf.CreatedByUserFullName)
                lvi.SubItems.Add(piwf.TypeAsText)
            Next
            ' Sort list of projects.
            _dataDeluxListView.SortList()
            _dataDeluxListView.GroupList()
        Finally
            _dataDeluxListView.EndUpdate()
        End Try
    End Sub

#End Region

#Region " Set Specific Dialog - Wiring of Events "

    ''' <summary>
    ''' Each failed check shows a message, focuses the offending control and returns without setting
    ''' DialogResult, so the dialog stays open.
    ''' </summary>
    Private Sub _saveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveButton.Click
        Try

            ' Trim white space at the beginning and end of the new name.
            _nameTextBox.Text = _nameTextBox.Text.Trim()

            ' Retrieve name into local variable.
            Dim name As String = _nameTextBox.Text

            ' The length is checked after trimming: a name of only spaces counts as 0 characters,
            ' and 100 or more characters is rejected while 99 passes.
            Select Case name.Length
                Case 0
                    ' If name is an empty string, display friendly message.
                    Common.MyShowMessage(Me, ProjectManagementMessages.MissingFileName)
                    _nameTextBox.Focus()
                    Return
                Case Is >= 100
                    Common.MyShowMessage(Me, ProjectManagementMessages.FileNameToLong)
                    _nameTextBox.Focus()
                    Return
            End Select

            ' Make sure a project is selected.
            If GetSelectedProject() Is Nothing Then
                Common.MyShowMessage(Me, ProjectManagementMessages.AFolderMustBeSelected)
                _quickFilterTreeView.Focus()
                Return
            End If

            ' Setting DialogResult on a modal form closes it, which raises FormClosed and captures
            ' the folder.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Only an exact title of "Save Results As", possible through the second DoModal
            ' overload, selects the results topic.
            If Me.Text.Equals("Save Results As") Then
                ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_SaveAs", "gs_ProjectManagement_SaveResult", True)
            Else
                ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_SaveAs", "gs_ProjectManagement_SaveWorkflowAs", True)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each selection refills the list for the node's filter, updates the New Folder button and
    ''' shows the chosen folder name.
    ''' </summary>
    Private Sub _quickFilterTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _quickFilterTreeView.AfterSelect

        ' If there is no selected node with a filter, return.

        Try
            Dim node As TreeNode = _quickFilterTreeView.SelectedNode

            If (node Is Nothing) OrElse (node.Tag Is Nothing) Then
                Return
            End If


            ' Retrieves quickfilterinfo from selected node
            Dim filter As Filter = CType(node.Tag(), Filter)

            ' Display workflow projects within selected project.
            FillFilesInDeluxListView(filter)

            If filter.IsFilteredOnUser() Then
                ' New Folder is enabled only when the filter's user, or the creator of the
                ' filtered folder, is the current user; a filter on neither disables it.
                _newFolderButton.Enabled = (filter.User.UserId = SecurityManager.Instance.CurrentUser.UserId)
            ElseIf filter.IsFilteredOnFolder() Then
                _newFolderButton.Enabled = (filter.Folder.CreatedByUserId = SecurityManager.Instance.CurrentUser.UserId)
            Else
                _newFolderButton.Enabled = False
            End If
            'Add the WF to the workflow list 
            If Me._dataType = ViewDataTypes.Workflows Then
                ' For Workflows the list was just cleared by FillFilesInDeluxListView, so it ends
                ' up holding only workflows.
                FillWorkflowListView(filter)
            End If

            ' Read-only is lifted only while Text and Image are set, then restored.
            _selectedGroupImageTextBox.ControlReadOnly = False

            ' Display name of selected folder.
            If filter.IsFilteredOnFolder() Then
                _selectedGroupImageTextBox.Text = filter.Folder.Name
                _selectedGroupImageTextBox.Image = Me._filterImageList.Images("group.ico")
            Else
                _selectedGroupImageTextBox.Text = ""
                _selectedGroupImageTextBox.Image = Nothing
            End If
            _selectedGroupImageTextBox.ControlReadOnly = True

            ' An empty list is sized to its headers, since sizing to content would collapse the
            ' columns.
            If _dataDeluxListView.Items.Count > 0 Then
                _dataDeluxListView.AutoResizeColumns(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
            Else
                _dataDeluxListView.AutoResizeColumns(System.Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
            End If

        Catch ex As DatabaseInterface.DatabaseInterfaceException
            DatabaseInterface.DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me, ex)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The first selected item's name is copied into the name box, so saving reuses that existing
    ''' name.
    ''' </summary>
    Private Sub _dataDeluxListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dataDeluxListView.SelectedIndexChanged
        Try
            If _dataDeluxListView.SelectedItems.Count > 0 Then
                _nameTextBox.Text = _dataDeluxListView.SelectedItems(0).Text
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub


    ''' <summary>
    ''' After a folder is created, the tree is rebuilt with the project returned by the folder
    ''' dialog as its default; a cancelled dialog leaves the tree as it is.
    ''' </summary>
    Private Sub _newFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newFolderButton.Click
        Try
            Dim project As Project = Nothing
            If CreateFolderDialogBox.DoModal(Me, project) = System.Windows.Forms.DialogResult.OK Then
                FilterUserControl.RefreshQuickfilter(_quickFilterTreeView, True, project)
            End If

        Catch ex As DatabaseInterface.DatabaseInterfaceException
            DatabaseInterface.DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me, ex)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Each activation points help at the same topic the help button uses, but passes False as the
    ''' last argument instead of True.
    ''' </summary>
    Private Sub SaveAsDialogBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If Me.Text.Equals("Save Results As") Then
                ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_SaveAs", "gs_ProjectManagement_SaveResult", False)
            Else
                ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_SaveAs", "gs_ProjectManagement_SaveWorkflowAs", False)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' FormClosed runs before ShowDialog returns, so the field is set when DoModal reads it; on
    ''' Cancel it holds whatever folder was selected, or Nothing.
    ''' </summary>
    Private Sub SaveAsDialogBox_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        _selectedProject = GetSelectedProject()
    End Sub

#End Region

End Class
