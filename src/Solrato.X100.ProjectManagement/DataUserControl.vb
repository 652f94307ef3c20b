' Lists project items (results, evaluation results, templates) and workflows from the database
' service layer in a sortable, grouped list view. The user can open, delete, export, import and
' edit search keys for the selected entry. InitializeData must run first: it records which data
' types are allowed, builds the columns and primes the filter panel. Each FilterChanged from the
' filter control clears the list, fetches project items by filter and allowed types, appends
' workflows when allowed, then sorts, groups and resizes. Each row's Tag holds its
' ProjectItemNoLob or WorkflowNoLob, which the action handlers read from the first selected row;
' opening is handed to the host through the OpenProjectItem and OpenWorkflow events.
Option Strict On


Imports System.IO
Imports Solrato.X100.DatabaseInterface
Imports Solrato.Windows.Forms

Public Class DataUserControl
    ''' <summary>
    ''' Allowed data types, set once in InitializeData. ViewDataOfType reads it, and
    ''' FillFilesInDeluxListView reads it when the filter has no data type, to decide which item
    ''' types may be fetched at all.
    ''' </summary>
    Private _viewDataOfType As ViewDataTypes


    ''' <summary>
    ''' Both constants include the leading dot, because FileInfo.Extension returns the dot and the
    ''' import loop compares against them directly; they also serve as DefaultExt in the export
    ''' dialogs.
    ''' </summary>
    Private Const X100AWObjectExtension As String = ".X100AWObject"
    Private Const X100FObjectExtension As String = ".X100FObject"

#Region " Events "

    ''' <summary>
    ''' Raised by the Open and Open-in-evaluation handlers; the host decides how the item is
    ''' actually opened, based on the OpenProjectItemWith value in the event args.
    ''' </summary>
    Public Event OpenProjectItem(ByVal sender As Object, ByVal e As OpenProjectItemEventArgs)
    ''' <summary>
    ''' Raised by the Open handler when the selected row holds a WorkflowNoLob, wrapped in a full
    ''' Workflow object.
    ''' </summary>
    Public Event OpenWorkflow(ByVal sender As Object, ByVal e As OpenWorkflowEventArgs)
    Public Event ShowHelp(ByVal sender As Object, ByVal e As HelpNavigator.HelpNavigatorEventArgs)

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Sets the level of access to the DataControl at initialization (before data is populated).
    ''' </summary>
    ''' <param name="hideAllOpenButtons">Whether any of the open buttons should be hidden or not.</param>
    ''' <param name="showFilterPanel">Optional. A flag stating whether the filter should be visible or not. Default
    ''' is to show the filter panel.</param>
    ''' <param name="showDataOfType">Optional. A flag expressed as an integer determining what type of data is
    ''' allowed to be shown.</param>
    ''' <returns>Returns True if no filter was selected.</returns>
    ''' <remarks>NOTE: Currently this is used by the Report Management software where the filter panel
    ''' should be hidden and only results should be allowed to be shown. This feature if output-data only should
    ''' be phased out when the Report Management module is reworked and the current user is always defaulted
    ''' in the filter.</remarks>
    Public Function InitializeData(ByVal hideAllOpenButtons As Boolean, Optional ByVal showFilterPanel As Boolean = True, Optional ByVal showDataOfType As ViewDataTypes = ViewDataTypes.All) As Boolean

        ' Must be stored before the filter is refreshed, since a refresh can lead to
        ' FilterChanged, whose fill methods consult this field through ViewDataOfType.
        _viewDataOfType = showDataOfType

        'Create the columns for the list
        CreateAllFilesColumns(False)

        ' With the filter panel visible, the function result is whatever RefreshFilterContents
        ' returns for the current-user preset. With it hidden, the result is never assigned and
        ' stays at the Boolean default False.
        _filterUserControl.Visible = showFilterPanel
        If showFilterPanel Then
            InitializeData = _filterUserControl.RefreshFilterContents(FilterSelection.CurrentUser, showDataOfType)
        Else
            ' Hiding the split container would hide the list too, so the list view is re-parented
            ' directly onto this control to stay visible.
            _splitContainer.Visible = False
            _dataDeluxListView.Parent = Me
        End If
        _buttonsPanel.Visible = Not hideAllOpenButtons
        If hideAllOpenButtons Then
            ' Only the bottom padding is zeroed, so no empty strip remains where the hidden
            ' buttons panel used to be; left, top and right are copied unchanged.
            _splitContainer.Panel2.Padding = New Padding(_splitContainer.Panel2.Padding.Left, _splitContainer.Panel2.Padding.Top, _splitContainer.Panel2.Padding.Right, 0)
        End If
    End Function

    ''' <summary>
    ''' Clears the presented data.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearData()
        ' Removes only the rows; the columns, groups and sort settings built by
        ' CreateAllFilesColumns stay in place.
        _dataDeluxListView.Items.Clear()
    End Sub

    ''' <summary>
    ''' Fill all the ProjectItems in the ListView (the workflows will follow at a later stage)
    ''' </summary>
    Public Sub FillData(ByVal filter As Filter)
        ' Only project items are loaded here, never workflows; the FilterChanged path is the one
        ' that also appends workflows.
        _dataDeluxListView.Items.Clear()
        'Fill with files
        FillFilesInDeluxListView(filter, False)
        ' Sorting and grouping run after all rows are added, so they reflect the complete result
        ' set rather than each insertion.
        _dataDeluxListView.SortList()
        _dataDeluxListView.GroupList()
        If _dataDeluxListView.Items.Count > 0 Then
            ' Content-based width is used when there are rows; with an empty list, header width
            ' keeps the columns from collapsing to nothing.
            _dataDeluxListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        Else
            _dataDeluxListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' For testsuites
    ''' </summary>
    Public Function IsFilterSelected() As Boolean
        ' Passes straight through to the filter control's own flag.
        Return _filterUserControl.IsFilterSelected
    End Function


    ''' <summary>
    ''' Returns the Tag of the first selected row (a ProjectItemNoLob or WorkflowNoLob) or Nothing
    ''' when nothing is selected or the row carries no Tag.
    ''' </summary>
    Public ReadOnly Property SelectedItem() As Object
        'Returns the item selected
        Get
            If _dataDeluxListView.SelectedItems.Count = 0 Then
                Return Nothing
            ElseIf _dataDeluxListView.SelectedItems(0).Tag Is Nothing Then
                Return Nothing
            Else
                Return _dataDeluxListView.SelectedItems(0).Tag
            End If
        End Get
    End Property

    ''' <summary>
    ''' Fill all GuidedAssays in the listview
    ''' </summary>
    Private Sub FillWorkflowListView(ByVal filter As Filter)
        'Fetch all GuidedAssays
        Dim guidedAssayService As New DataServiceLayer.GuidedAssayService()
        ' Filled either by an unfiltered fetch or by one narrowed from the filter; every row of
        ' its GA table becomes one list row.
        Dim gas As GaDataSetNoLob

        If filter Is Nothing Then
            ' A Nothing filter fetches every workflow: user id -1 means no user restriction, and
            ' the date range runs from Date.MinValue to the largest representable date.
            gas = guidedAssayService.GetAllGuidedAssays(Nothing, Nothing, Nothing, Nothing, Nothing, -1, Date.MinValue, #12/31/9999 11:59:59 PM#)
        Else
            'Default is to show all users
            Dim selectedUserId As Long = -1

            ' Stays Nothing unless a folder is chosen, and then it holds just that one project id;
            ' the service takes a list, but the filter only ever supplies one folder.
            Dim selectedProjectList As ArrayList = Nothing

            Dim searchKeys As System.Collections.Specialized.StringCollection

            ' we should return no data uf filtered by evaluation result or template
            If filter.IsFilteredOnDataType Then
                ' A data-type filter other than Workflows means workflows must not appear, so the
                ' method leaves without adding anything.
                Select Case filter.DataType
                    Case ViewDataTypes.Workflows
                        ' which is the only allowed
                    Case Else
                        Exit Sub
                End Select
            End If

            If filter.IsFilteredOnUser Then
                ' Replaces the -1 "all users" default with the selected user's id.
                selectedUserId = filter.User.UserId
            End If
            If filter.IsFilteredOnFolder Then
                selectedProjectList = New ArrayList
                selectedProjectList.Add(filter.Folder.ProjectId)
            End If
            ' Search keys are passed only when the filter actually uses them; otherwise Nothing is
            ' sent.
            searchKeys = Nothing
            If filter.IsFilteredOnSearchKeys Then
                searchKeys = filter.SearchKeys
            End If

            gas = guidedAssayService.GetAllGuidedAssays(selectedProjectList, filter.ItemName, searchKeys, filter.GetMetaDataList, _
                            Nothing, selectedUserId, filter.FromDate, filter.ToDate)

        End If

        'Get all GuidedAssays one by one
        For Each ga As GaDataSetNoLob.GARow In gas.GA.Rows
            ' Each row is converted inside its own Try, so a row that fails shows an error dialog
            ' and the loop carries on with the next row instead of abandoning the fill.
            Try
                Dim guidedAssay As New WorkflowNoLob(ga)
                ' The sub-items must follow the column order built by CreateAllFilesColumns
                ' without the project column: Modified, Created By, Type, then the workflow's own
                ' name under the Workflow column.
                Dim lvi As New ListViewItem(guidedAssay.Name, "workflow.ico")
                lvi.Tag = guidedAssay
                lvi.SubItems.Add(guidedAssay.ModifiedDate.ToString)
                lvi.SubItems.Add(guidedAssay.CreatedByUserFullName)
                lvi.SubItems.Add(guidedAssay.Type)
                lvi.SubItems.Add(guidedAssay.Name)
                _dataDeluxListView.Items.Add(lvi)
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the column set from scratch. Each column's Tag is a DataColumns value, which the
    ''' list view's sort and group settings refer to. Fill methods add sub-items positionally, so
    ''' the order here must match theirs. Callers in this control pass False, so there is no Project
    ''' column.
    ''' </summary>
    Private Sub CreateAllFilesColumns(ByVal includeProjectsColumn As Boolean)
        Try
            _dataDeluxListView.BeginUpdate()
            ' Clear on the list view removes columns as well as items, which is why the columns
            ' can be re-added here without duplicates.
            _dataDeluxListView.Clear()
            _dataDeluxListView.Columns.Add("Name").Tag = DataColumns.Name
            _dataDeluxListView.Columns.Add("Modified").Tag = DataColumns.ModifiedDate
            ' The sort and group settings are set up by column tag: newest modification first,
            ' grouped under the Modified header text.
            _dataDeluxListView.SortListAccordingTo(DataColumns.ModifiedDate, False, System.Windows.Forms.SortOrder.Descending)
            _dataDeluxListView.GroupListAccordingTo(DataColumns.ModifiedDate, "Modified")
            _dataDeluxListView.Columns.Add("Created By").Tag = DataColumns.CreatedBy
            _dataDeluxListView.Columns.Add("Type").Tag = DataColumns.Type
            If includeProjectsColumn Then
                _dataDeluxListView.Columns.Add("Project").Tag = DataColumns.FolderName
            End If
            _dataDeluxListView.Columns.Add("Workflow").Tag = DataColumns.AssayWorkflowName
        Finally
            ' Runs in Finally so the list view always leaves update mode, even if adding a column
            ' throws.
            _dataDeluxListView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which project-item queries to run and appends their rows. A Nothing filter loads
    ''' every item. If the filter names a data type, one query runs for that type. With no data
    ''' type, one query runs for all types, or one query per type allowed by _viewDataOfType. It
    ''' never clears the list itself; callers do that first.
    ''' </summary>
    Friend Sub FillFilesInDeluxListView(ByVal filter As Filter, ByVal includeProjectColumn As Boolean)
        Dim projectItemService As New DataServiceLayer.ProjectItemService
        Dim projectItemRows As DataRowCollection

        If filter Is Nothing Then
            ' -1 for folder and user means no restriction, paired with the open-ended date range.
            projectItemRows = projectItemService.GetAllProjectItems(-1, Enumerations.ProjectItemType.All, Nothing, _
                Nothing, Nothing, -1, Date.MinValue, #12/31/9999 11:59:59 PM#).PROJECTITEM.Rows
            FillProjectItemsInListView(projectItemRows)
        Else

            'Let filter determine what to fetch
            Dim selectedFolderId As Long = -1
            Dim selectedUserId As Long = -1
            Dim datatype As DatabaseInterface.Enumerations.ProjectItemType = Enumerations.ProjectItemType.All
            Dim searchKeys As System.Collections.Specialized.StringCollection

            If filter.IsFilteredOnDataType Then
                Select Case filter.DataType
                    ' Matches only when the filter value equals both flags combined; the type
                    ' passed to the service then stays All.
                    Case ViewDataTypes.Results Or ViewDataTypes.EvaluationResults
                        ' we must display both
                    Case ViewDataTypes.Workflows
                        ' we must NOT display Results/EvaluationResults
                        Exit Sub
                    ' A data type not listed here leaves the type as All.
                    Case ViewDataTypes.EvaluationResults
                        '  only display Evaluation results
                        datatype = Enumerations.ProjectItemType.EvaluationResult
                    Case ViewDataTypes.Results
                        '  only display Results
                        datatype = Enumerations.ProjectItemType.Result
                    Case ViewDataTypes.Templates
                        '  only display templates
                        datatype = Enumerations.ProjectItemType.Template
                End Select
            End If

            If filter.IsFilteredOnUser Then
                selectedUserId = filter.User.UserId
            End If

            If filter.IsFilteredOnFolder Then
                selectedFolderId = filter.Folder.ProjectId
            End If

            searchKeys = Nothing
            If filter.IsFilteredOnSearchKeys Then
                searchKeys = filter.SearchKeys
            End If


            ' Without a data-type filter, InitializeData's restriction decides. Example: with
            ' _viewDataOfType = Results Or Templates, the EvaluationResults test fails, so two
            ' queries run. Result rows are appended, then Template rows, and the later sort mixes
            ' them.
            If Not filter.IsFilteredOnDataType Then
                ' if no data type is selected show all allowed
                If _viewDataOfType = ViewDataTypes.All Then
                    projectItemRows = projectItemService.GetAllProjectItems(selectedFolderId, _
                        Enumerations.ProjectItemType.All, searchKeys, _
                        filter.GetMetaDataList, filter.ItemName, selectedUserId, filter.FromDate, filter.ToDate).PROJECTITEM.Rows
                    FillProjectItemsInListView(projectItemRows)

                Else
                    ' Each allowed type costs a separate service call; the rows of each call are
                    ' added to the same list.
                    If ViewDataOfType(ViewDataTypes.EvaluationResults) Then
                        projectItemRows = projectItemService.GetAllProjectItems(selectedFolderId, _
                            Enumerations.ProjectItemType.EvaluationResult, searchKeys, _
                            filter.GetMetaDataList, filter.ItemName, selectedUserId, filter.FromDate, filter.ToDate).PROJECTITEM.Rows
                        FillProjectItemsInListView(projectItemRows)
                    End If

                    If ViewDataOfType(ViewDataTypes.Results) Then
                        projectItemRows = projectItemService.GetAllProjectItems(selectedFolderId, _
                            Enumerations.ProjectItemType.Result, searchKeys, _
                            filter.GetMetaDataList, filter.ItemName, selectedUserId, filter.FromDate, filter.ToDate).PROJECTITEM.Rows
                        FillProjectItemsInListView(projectItemRows)
                    End If

                    If ViewDataOfType(ViewDataTypes.Templates) Then
                        projectItemRows = projectItemService.GetAllProjectItems(selectedFolderId, _
                            Enumerations.ProjectItemType.Template, searchKeys, _
                            filter.GetMetaDataList, filter.ItemName, selectedUserId, filter.FromDate, filter.ToDate).PROJECTITEM.Rows
                        FillProjectItemsInListView(projectItemRows)
                    End If


                End If

            Else
                ' With a data-type filter the single query uses the type chosen in the Select Case
                ' above.
                projectItemRows = projectItemService.GetAllProjectItems(selectedFolderId, _
                    datatype, searchKeys, filter.GetMetaDataList(), filter.ItemName, selectedUserId, filter.FromDate, filter.ToDate).PROJECTITEM.Rows
                FillProjectItemsInListView(projectItemRows)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Wraps each row in a ProjectItemNoLob stored as the row's Tag, which the action handlers and
    ''' SelectedItem read back.
    ''' </summary>
    Private Sub FillProjectItemsInListView(ByVal noLobProjectItems As DataRowCollection)
        For Each row As ProjectItemDataSetNoLob.PROJECTITEMRow In noLobProjectItems
            Dim lvwItem As ListViewItem

            Dim projectItem As New ProjectItemNoLob(row)

            ' The image key is chosen from the item type; an unmapped type gets no image key.
            lvwItem = New ListViewItem(projectItem.Name, GetImageKeyFromDataType(projectItem.Type))
            lvwItem.Tag = projectItem
            _dataDeluxListView.Items.Add(lvwItem)

            ' Sub-item order must match the columns: Modified, Created By, Type, then the
            ' workflows the item belongs to under the Workflow column.
            lvwItem.SubItems.Add(projectItem.ModifiedDate.ToString)
            lvwItem.SubItems.Add(projectItem.CreatedByUserFullName)
            lvwItem.SubItems.Add(projectItem.TypeAsText)
            lvwItem.SubItems.Add(projectItem.BelongToWorkflows)
            'The folder name will not be added by TwoAdd one item at a time becuase it will slow down the views
            'Since the items are not sorted by project
        Next
    End Sub

    ''' <summary>
    ''' Maps a project item type to an image key in the list view's image list. AssayWorkflow and
    ''' EvaluationResult share one key, and any other type returns Nothing.
    ''' </summary>
    Private Function GetImageKeyFromDataType(ByVal dataType As Solrato.X100.DatabaseInterface.Enumerations.ProjectItemType) As String
        Select Case dataType
            Case Solrato.X100.DatabaseInterface.Enumerations.ProjectItemType.AssayWorkflow
                Return "bme.ico"
            Case Solrato.X100.DatabaseInterface.Enumerations.ProjectItemType.EvaluationResult
                Return "bme.ico"
            Case Solrato.X100.DatabaseInterface.Enumerations.ProjectItemType.Template
                Return "blw.ico"
            Case Solrato.X100.DatabaseInterface.Enumerations.ProjectItemType.Result
                Return "blr.ico"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Tests whether the allowed-types field contains every bit of dataType. All short-circuits to
    ''' True. Example: with the field set to Results Or Templates, Results gives (Results Or
    ''' Templates) And Results = Results, so True. EvaluationResults masks to zero, so False.
    ''' </summary>
    Private Function ViewDataOfType(ByVal dataType As ViewDataTypes) As Boolean

        If _viewDataOfType = ViewDataTypes.All Then
            Return True
        End If

        Return (_viewDataOfType And dataType) = dataType

    End Function

    ''' <summary>
    ''' Saves the selected project item in its native file format, with extension and filter picked
    ''' from its type. Only results, templates and evaluation results can be exported; a workflow
    ''' row gets a warning pointing to export to another database.
    ''' </summary>
    Private Sub ExportToFile()
        If _dataDeluxListView.SelectedItems.Count = 0 OrElse _dataDeluxListView.SelectedItems(0).Tag Is Nothing Then Exit Sub
        Dim obj As Object = _dataDeluxListView.SelectedItems(0).Tag

        If TypeOf obj Is ProjectItemNoLob Then


            'Export projectItem formatting file
            Dim projectItem As New ProjectItem(CType(obj, ProjectItemNoLob))

            Dim sfd As New SaveFileDialog
            With sfd
                .AddExtension = True
                .CheckPathExists = True
                .OverwritePrompt = True

                Select Case projectItem.Type
                    Case DatabaseInterface.Enumerations.ProjectItemType.Result
                        .DefaultExt = ".blr"
                        .Filter = "Solrato Result File|*.blr"
                    Case DatabaseInterface.Enumerations.ProjectItemType.Template
                        .DefaultExt = ".blw"
                        .Filter = "Solrato Wizard Template|*.blw"
                    Case DatabaseInterface.Enumerations.ProjectItemType.EvaluationResult
                        .DefaultExt = ".x100eval"
                        .Filter = "Solrato X100 Evaluation File|*.x100eval"
                    Case Else
                        ' Other types are refused before any dialog opens.
                        MessageBox.Show("File type not possible to export", "Solrato X100", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                End Select

            End With

            ' The file is written only when the user confirms the dialog; Cancel leaves nothing
            ' changed.
            If CloseableCommonDialog.ShowCommonDialog(Me.FindForm, sfd) = DialogResult.OK Then
                Dim service As New DataServiceLayer.ProjectItemService()
                projectItem.ExportData(sfd.FileName)
            End If
        Else
            MessageBox.Show("Assay Workflows are not possible to export to file. Use export to other database.", _
                "Solrato X100", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Imports one or more exported files into the folder chosen in the filter, owned by the
    ''' current user. A folder must be selected first. The file extension decides whether the
    ''' project-item or the workflow import is used.
    ''' </summary>
    Private Sub ImportFromOtherDataBase()
        Try
            Dim selectedProject As Project = _filterUserControl.SelectedProject

            If selectedProject Is Nothing Then
                Common.MyShowMessage(Me.FindForm, ProjectManagementMessages.AFolderMustBeSelected)
                Exit Sub
            End If

            Dim ofd As New OpenFileDialog
            With ofd
                .AddExtension = True
                .CheckFileExists = True
                .CheckPathExists = True
                .Multiselect = True
                ' The first filter entry accepts both export formats, so a single selection can
                ' mix project items and workflows.
                .Filter = "Solrato X100 Exported Data|*.X100FObject;*.X100AWObject" & "|" & _
                    "Solrato X100 Exported File|*.X100FObject" & "|" & _
                    "Solrato X100 Exported Assay Workflows|*.X100AWObject"
            End With

            If CloseableCommonDialog.ShowCommonDialog(Me.FindForm, ofd) = DialogResult.OK Then

                For Each filename As String In ofd.FileNames
                    Dim fileInfo As FileInfo = New FileInfo(filename)
                    ' Compared case-insensitively, so a renamed file with different letter case is
                    ' still recognised.
                    If fileInfo.Extension.Equals(X100FObjectExtension, StringComparison.InvariantCultureIgnoreCase) Then
                        Dim projectItemService As New DatabaseInterface.DataServiceLayer.ProjectItemService
                        projectItemService.ImportProjectItemWithMetaDataFromFile(filename, selectedProject.ProjectId, SecurityManagement.SecurityManager.Instance.CurrentUser.UserId)
                    ElseIf fileInfo.Extension.Equals(X100AWObjectExtension, StringComparison.InvariantCultureIgnoreCase) Then
                        Dim serivce As New DataServiceLayer.GuidedAssayService
                        serivce.ImportGuidedAssayFromFile(filename, selectedProject.ProjectId, SecurityManagement.SecurityManager.Instance.CurrentUser.UserId)
                    Else
                        Common.MyShowMessage(Me.FindForm(), ProjectManagementMessages.UnknownFileTypeOnImport)
                        ' An unrecognised extension ends the whole loop, so files after it are not
                        ' imported; files processed before it remain imported.
                        Exit Sub
                    End If
                    ' Runs after every imported file, so the list is refreshed once per file
                    ' rather than once at the end.
                    RefreshData()
                Next

            End If
        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables import only while a folder is selected. Open, Open-in-evaluation and Delete are
    ''' enabled only for exactly one selected row, according to its Tag. A workflow can be opened
    ''' and deleted; a result can be opened, evaluated and deleted; a template can be opened and
    ''' deleted. An evaluation result can be evaluated and deleted but not opened.
    ''' </summary>
    Private Sub UpdateButtonEnableState()
        ' only enable imort if a folder is selectd
        _importButton.Enabled = _filterUserControl.SelectedProject IsNot Nothing

        'Only allow single file selection
        If _dataDeluxListView.SelectedItems.Count <> 1 Then
            ' Zero or several selected rows disable every selection-based button.
            _openButton.Enabled = False
            _openInEvaluationButton.Enabled = False
            _deleteButton.Enabled = False
            Exit Sub
        End If

        With _dataDeluxListView.SelectedItems(0)
            If TypeOf .Tag Is WorkflowNoLob Then
                _openButton.Enabled = True
                _openInEvaluationButton.Enabled = False
                _deleteButton.Enabled = True
                Exit Sub
            ElseIf TypeOf .Tag Is ProjectItemNoLob Then
                Select Case DirectCast(.Tag, ProjectItemNoLob).Type
                    Case Enumerations.ProjectItemType.Result
                        _openButton.Enabled = True
                        _openInEvaluationButton.Enabled = True
                        _deleteButton.Enabled = True
                        Exit Sub
                    Case Enumerations.ProjectItemType.Template
                        _openButton.Enabled = True
                        _openInEvaluationButton.Enabled = False
                        _deleteButton.Enabled = True
                        Exit Sub
                    Case Enumerations.ProjectItemType.EvaluationResult
                        _openButton.Enabled = False
                        _openInEvaluationButton.Enabled = True
                        _deleteButton.Enabled = True
                        Exit Sub
                End Select
                'Unknown objects enable no button
                _openButton.Enabled = False
                _openInEvaluationButton.Enabled = False
                _deleteButton.Enabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Asks the filter control to reload while keeping its current selection, with no type
    ''' restriction passed.
    ''' </summary>
    Public Sub RefreshData()
        _filterUserControl.RefreshFilterContents(FilterSelection.KeepSelection, ViewDataTypes.All)
    End Sub

    ''' <summary>
    ''' Exports the selected row to a file meant for import into another database. A project item is
    ''' first re-read with its metadata by id, a workflow together with its project items. Both are
    ''' written through their service's export method.
    ''' </summary>
    Private Sub ExportToOtherDataBase()
        Try
            If _dataDeluxListView.SelectedItems.Count = 0 OrElse _dataDeluxListView.SelectedItems(0).Tag Is Nothing Then Exit Sub
            Dim obj As Object = _dataDeluxListView.SelectedItems(0).Tag

            If TypeOf obj Is ProjectItemNoLob Then
                Dim sfd As New SaveFileDialog
                With sfd
                    .AddExtension = True
                    .CheckPathExists = True
                    ' The extension constant already includes the dot, which is the form
                    ' DefaultExt accepts.
                    .DefaultExt = X100FObjectExtension
                    .OverwritePrompt = True
                    .Filter = "Solrato X100 Exported File|*.X100FObject"
                End With

                If CloseableCommonDialog.ShowCommonDialog(Me.FindForm, sfd) = DialogResult.OK Then
                    Dim projectItemService As New DataServiceLayer.ProjectItemService
                    ' Fetched fresh by id, because the list's lightweight object does not carry
                    ' the metadata needed for the export file.
                    Dim projectItemWIthMetadata As ProjectItemWithMetaDataDataSet = _
                        projectItemService.GetProjectItemWithMetaData(CType(obj, ProjectItemNoLob).ProjectItemId)

                    projectItemService.ExportProjectItemWithMetaDataToFile(projectItemWIthMetadata, sfd.FileName)
                End If
            ElseIf TypeOf obj Is WorkflowNoLob Then


                Dim assayWorkflow As WorkflowNoLob = CType(obj, WorkflowNoLob)

                Dim sfd As New SaveFileDialog
                With sfd
                    .AddExtension = True
                    .CheckPathExists = True
                    .DefaultExt = X100AWObjectExtension
                    .OverwritePrompt = True
                    .Filter = "Solrato X100 Exported Assay Workflow|*.X100AWObject"
                End With

                If CloseableCommonDialog.ShowCommonDialog(Me.FindForm, sfd) = DialogResult.OK Then
                    Dim assayWorkflowService As New DataServiceLayer.GuidedAssayService
                    ' The workflow is re-read with its project items by id so they are exported
                    ' with it.
                    Dim GuidedAssayWithProjectItems As GaWithProjectItems = assayWorkflowService.GetGuidedAssayWithProjectItems(assayWorkflow.WorkflowId)

                    assayWorkflowService.ExportGuidedAssayToFile(GuidedAssayWithProjectItems, sfd.FileName)
                End If
            End If
        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

#Region " UI Control Events "

    ''' <summary>
    ''' Reloads the whole list whenever the filter changes. The sorter is detached during filling so
    ''' each added row doesn't trigger a re-sort. Items and groups are cleared, project items then
    ''' workflows are filled, and finally the sorter is restored, the list sorted, grouped and
    ''' resized, and the filter text and buttons updated.
    ''' </summary>
    Private Sub _filterUserControl_FilterChanged(ByVal sender As Object, ByVal e As FilterChangedEventArgs) Handles _filterUserControl.FilterChanged
        Try
            _dataDeluxListView.BeginUpdate()

            'Disable the sorting when filling items
            Dim oldListViewItemSorter As System.Collections.IComparer = _dataDeluxListView.ListViewItemSorter
            ' The original comparer is kept in a local so it can be reattached on both the
            ' Nothing-filter exit and the normal path.
            _dataDeluxListView.ListViewItemSorter = Nothing


            _dataDeluxListView.Items.Clear()
            'Remove anygroups there are
            _dataDeluxListView.Groups.Clear()

            If e.Filter Is Nothing Then
                ' With no filter the list stays empty; buttons and label are reset and the sorter
                ' restored before leaving. EndUpdate still runs in Finally.
                _dataDeluxListView_SelectedIndexChanged(Me, Nothing)
                _filterTextLabel.Text = ""
                Me.UpdateButtonEnableState()
                _dataDeluxListView.ListViewItemSorter = oldListViewItemSorter
                Exit Sub
            End If

            'Fill with Files and projects
            FillFilesInDeluxListView(e.Filter, False)

            ' fill with guided assays if user want to view them
            If ViewDataOfType(ViewDataTypes.Workflows) Then
                ' When _viewDataOfType is All, ViewDataOfType always returns True, so workflows
                ' are always considered; FillWorkflowListView may still return nothing for a
                ' non-workflow data-type filter.
                FillWorkflowListView(e.Filter)
            End If

            'Enable the sorting again and sotr
            _dataDeluxListView.ListViewItemSorter = oldListViewItemSorter
            _dataDeluxListView.SortList()

            'Group the list according to the sort column
            _dataDeluxListView.GroupList()

            If _dataDeluxListView.Items.Count > 0 Then
                _dataDeluxListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            Else
                _dataDeluxListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            End If
            ' The label shows the filter's own text form, so it always describes the filter that
            ' produced the current rows.
            _filterTextLabel.Text = e.Filter.ToString
            Me.UpdateButtonEnableState()

        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch exp As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exp)
        Finally
            ' Finally guarantees the list view leaves update mode even when a fetch throws and the
            ' error dialog is shown.
            _dataDeluxListView.EndUpdate()
        End Try

    End Sub

    Private Sub _dataDeluxListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _dataDeluxListView.DoubleClick
        Try
            ' Double-click runs the same logic as the Open button, so both open an item in exactly
            ' the same way.
            _openButton_Click(Me, Nothing)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _openButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _openButton.Click
        Try
            If _dataDeluxListView.SelectedItems.Count = 0 OrElse _dataDeluxListView.SelectedItems(0).Tag Is Nothing Then Exit Sub
            Dim obj As Object = _dataDeluxListView.SelectedItems(0).Tag

            If TypeOf obj Is ProjectItemNoLob Then
                Dim projectItem As New ProjectItem(CType(obj, ProjectItemNoLob))
                ' Items without stored data are refused with a message instead of being passed to
                ' the host.
                If projectItem.IsDataEmpty Then
                    Common.MyShowMessage(Me.FindForm, ProjectManagementMessages.ProjectItemIsEmpty)
                    Exit Sub
                End If

                ' Project items open with the control software; the Open-in-evaluation handler
                ' raises the same event with the evaluation software instead.
                RaiseEvent OpenProjectItem(Me, New OpenProjectItemEventArgs(projectItem, OpenProjectItemWith.ControlSoftware))
            ElseIf TypeOf obj Is WorkflowNoLob Then
                RaiseEvent OpenWorkflow(Me, New OpenWorkflowEventArgs(New Workflow(CType(obj, WorkflowNoLob))))
            End If
        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch exp As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exp)
        End Try
    End Sub

    ''' <summary>
    ''' Only project items are handled; for a workflow row nothing happens.
    ''' </summary>
    Private Sub _openInEvaluationButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _openInEvaluationButton.Click
        Try
            If _dataDeluxListView.SelectedItems.Count = 0 OrElse _dataDeluxListView.SelectedItems(0).Tag Is Nothing Then Exit Sub
            Dim obj As Object = _dataDeluxListView.SelectedItems(0).Tag

            If TypeOf obj Is ProjectItemNoLob Then
                Dim projectItem As New ProjectItem(CType(obj, ProjectItemNoLob))
                If projectItem.IsDataEmpty Then
                    Common.MyShowMessage(Me.FindForm, ProjectManagementMessages.ProjectItemIsEmpty)
                    Exit Sub
                End If

                RaiseEvent OpenProjectItem(Me, New OpenProjectItemEventArgs(New ProjectItem(CType(obj, ProjectItemNoLob)), OpenProjectItemWith.EvaluationSoftware))
            Else
            End If
        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch exp As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exp)
        End Try
    End Sub

    Private Sub _importButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _importButton.Click
        Try
            ' ImportFromOtherDataBase catches its own exceptions, so this outer handler only sees
            ' errors raised outside that method's Try.
            ImportFromOtherDataBase()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected row's item from the database and then removes only that row from the
    ''' list, without refetching. A user who is not an administrator may delete only items they
    ''' created, and the user must answer Yes to the confirmation.
    ''' </summary>
    Private Sub _deleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deleteButton.Click
        Try

            Dim currentUser As SecurityManagement.User = SecurityManagement.SecurityManager.Instance.CurrentUser

            If _dataDeluxListView.SelectedItems.Count = 0 OrElse _dataDeluxListView.SelectedItems(0).Tag Is Nothing Then Exit Sub

            Dim item As ListViewItem = _dataDeluxListView.SelectedItems(0)
            Dim anObject As Object = item.Tag

            If TypeOf anObject Is ProjectItemNoLob Then
                ' The creator check uses the creator's user id on the row object, compared with
                ' the current user's id.
                If Not SecurityManagement.SecurityManager.Instance.IsCurrentUserAdministrator AndAlso CType(anObject, ProjectItemNoLob).CreatedByUser.UserId <> currentUser.UserId Then
                    Common.MyShowMessage(Me.FindForm, ProjectManagementMessages.NotEnoughPriviligiesToDelete)
                    Exit Sub
                End If

                If Common.MyShowMessage(Me.FindForm, ProjectManagementMessages.DeleteProjectItem, CType(anObject, ProjectItemNoLob).Name) <> DialogResult.Yes Then
                    Exit Sub
                End If

                Dim projectItemService As New DataServiceLayer.ProjectItemService()
                projectItemService.DeleteProjectItemAndMapping(CType(anObject, ProjectItemNoLob).ProjectItemId)
            ElseIf TypeOf anObject Is WorkflowNoLob Then
                If Not SecurityManagement.SecurityManager.Instance.IsCurrentUserAdministrator AndAlso CType(anObject, WorkflowNoLob).CreatedBy.UserId <> currentUser.UserId Then
                    Common.MyShowMessage(Me.FindForm, ProjectManagementMessages.NotEnoughPriviligiesToDelete)
                    Exit Sub
                End If
                If Common.MyShowMessage(Me.FindForm, ProjectManagementMessages.DeleteAssayWorkflow, CType(anObject, WorkflowNoLob).Name) <> DialogResult.Yes Then
                    Exit Sub
                End If
                Dim assayWorkFlowService As New DataServiceLayer.GuidedAssayService()
                assayWorkFlowService.DeleteGuidedAssayAndMapping(CType(anObject, WorkflowNoLob).WorkflowId)
            Else
                Exit Sub
            End If

            ' Reached only after a successful delete; any exception skips this line, so the row
            ' stays in the list.
            _dataDeluxListView.Items.Remove(item)
        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch exp As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exp)
        End Try
    End Sub

    Private Sub _toOtherDatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _toOtherDatabaseToolStripMenuItem.Click
        Try
            ExportToOtherDataBase()
        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _toFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _toFileToolStripMenuItem.Click
        Try
            ExportToFile()
        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _searchKeyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _searchKeyToolStripMenuItem.Click
        Try

            If _dataDeluxListView.SelectedItems.Count = 0 OrElse _dataDeluxListView.SelectedItems(0).Tag Is Nothing Then Exit Sub
            Dim obj As Object = _dataDeluxListView.SelectedItems(0).Tag

            ' The search-key dialog is shown modally for either row type; workflows and project
            ' items use separate DoModal overloads.
            If TypeOf obj Is ProjectItemNoLob Then
                SearchKeysDialogBox.DoModal(Me.FindForm(), CType(obj, ProjectItemNoLob))
            ElseIf TypeOf obj Is WorkflowNoLob Then
                SearchKeysDialogBox.DoModal(Me.FindForm(), CType(obj, WorkflowNoLob))
            End If

        Catch exp As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), exp)
        Catch exp As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exp)
        End Try
    End Sub

    Private Sub _dataDeluxListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _dataDeluxListView.SelectedIndexChanged
        Try
            ' Any change of selection re-evaluates which buttons apply to the new selection.
            Me.UpdateButtonEnableState()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

#End Region

End Class
