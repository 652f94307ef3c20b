' Shows a modal picker that lists either database project items or the files of a folder, and
' returns the user's choice through ByRef arguments. Each shared DoModal overload creates a fresh
' dialog, fills its list through an InitializeData overload, shows it, copies the selection out
' only when the result is OK, and then disposes it. The filter overload queries the item service,
' wraps each row as a ProjectItemNoLob and passes the list to the list-based loader, so both
' database paths build their columns in one place. The button handlers read the Tag of the first
' selected row, store it in fields and set DialogResult, which closes the dialog.
Option Explicit On
Option Strict On

Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.SharedModules
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.DatabaseInterface.Enumerations
Imports System.IO
Imports Solrato.X100.DatabaseInterface.ProjectItemDataSetNoLob
Imports Solrato.X100.DatabaseInterface.ProjectFolderDataSet
Imports Solrato.X100.SecurityManagement
Imports Solrato.TraceLogManagement
Imports Solrato.ExceptionManagement
Imports System.IO.Path

''' <summary>
''' Class OpenDialogBox (the database open dialog; its file keeps the name SimpleOpenDialogBox)
''' </summary>
Public Class OpenDialogBox
    ''' <summary>
    ''' Selection state written by the button handlers and read by DoModal after ShowDialog returns.
    ''' In file mode the project item stays Nothing, and in item mode the file name stays empty.
    ''' </summary>
    Dim _selectedProjectItem As ProjectItemNoLob = Nothing
    Dim _selectedFileName As String = ""
    Dim _helpTopic As String
    ''' <summary>
    ''' True only when the Evaluate button closed the dialog; the Open button and double-click set
    ''' it to False.
    ''' </summary>
    Dim _openInEvaluation As Boolean

    ''' <summary>
    ''' Lists the project items of one data type, of every user and folder (X100 Evaluation's
    ''' Open Run and Append Run). The ByRef result is assigned only on OK.
    ''' </summary>
    Public Shared Function DoModal(ByVal parent As Form, ByVal title As String, ByVal dataType As ViewDataTypes, ByRef projectItem As ProjectItemNoLob, ByVal helpTopic As String) As DialogResult
        ' Only the data type is set on this new filter before it is passed on.
        Dim filter As New Filter()
        filter.SetDataType(dataType)
        Return DoModal(parent, title, filter, projectItem, helpTopic)
    End Function

    ''' <summary>
    ''' The query runs inside InitializeData before the dialog is shown, so a query failure reaches
    ''' the caller before any window appears. The Evaluate button is hidden, so only an item comes
    ''' back.
    ''' </summary>
    Public Shared Function DoModal(ByVal parent As Form, ByVal title As String, ByVal filter As Filter, ByRef projectItem As ProjectItemNoLob, ByVal helpTopic As String) As DialogResult
        Dim dialogBox As OpenDialogBox = New OpenDialogBox
        dialogBox.InitializeData(filter)
        dialogBox.Text = title
        dialogBox._helpTopic = helpTopic
        dialogBox._evaluateButton.Visible = False

        ' An MDI child takes its icon from its container, so the dialog uses the MDI parent's icon
        ' instead.
        If (parent.IsMdiChild) Then
            dialogBox.Icon = parent.MdiParent.Icon
        Else
            dialogBox.Icon = parent.Icon
        End If

        dialogBox.ShowDialog(parent)

        ' On Cancel or close, the ByRef argument keeps whatever value the caller passed in.
        If dialogBox.DialogResult = DialogResult.OK Then
            projectItem = dialogBox._selectedProjectItem
        End If

        ' The result is read before Dispose, which discards the form along with its selection
        ' fields.
        Dim result As DialogResult = dialogBox.DialogResult
        dialogBox.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' method used for open dialog
    ''' the subrecord and blob data should have already been set
    ''' on the reocrds that are passed in
    ''' </summary>
    ''' <param name="parent">Parent form</param>
    ''' <param name="title">Form title</param>
    ''' <param name="projectItems">List projectItem</param>
    ''' <param name="helpTopic">help topic</param>
    ''' <param name="projectItem">out var of select projectItem</param>
    ''' <param name="openInEvaluation">out var of openInEvaluation</param>
    Public Shared Function DoModal(ByVal parent As Form, ByVal title As String, ByVal projectItems As List(Of ProjectItemNoLob), ByVal helpTopic As String, ByRef projectItem As ProjectItemNoLob, ByRef openInEvaluation As Boolean) As DialogResult
        ' Shows a list the caller already built, with the Evaluate button visible.
        ' openInEvaluation reports which button was used and, like projectItem, is assigned only
        ' on OK.
        Dim dialogBox As OpenDialogBox = New OpenDialogBox
        dialogBox.InitializeData(projectItems)
        dialogBox.Text = title
        dialogBox._helpTopic = helpTopic
        dialogBox._evaluateButton.Visible = True

        If (parent.IsMdiChild) Then
            dialogBox.Icon = parent.MdiParent.Icon
        Else
            dialogBox.Icon = parent.Icon
        End If

        dialogBox.ShowDialog(parent)
        If dialogBox.DialogResult = DialogResult.OK Then
            projectItem = dialogBox._selectedProjectItem
            openInEvaluation = dialogBox._openInEvaluation
        End If

        Dim result As DialogResult = dialogBox.DialogResult
        dialogBox.Dispose()
        Return result
    End Function

    Public Shared Function DoModal(ByVal parent As Form, ByVal title As String, ByVal path As String, ByVal helpTopic As String, ByRef selectedFileName As String) As DialogResult
        Dim dialogBox As OpenDialogBox = New OpenDialogBox
        Dim directoryFiles As New List(Of String)
        ' GetFiles returns full paths. The full path becomes the row Tag and the returned name,
        ' while the list shows only the bare name. There is no handler here, so a missing
        ' directory throws out of DoModal.
        For Each fileName As String In Directory.GetFiles(path)
            directoryFiles.Add(fileName)
        Next
        dialogBox.InitializeData(directoryFiles)
        dialogBox.Text = title
        dialogBox._helpTopic = helpTopic
        dialogBox._evaluateButton.Visible = False
        ' Unlike the other overloads, the icon comes from parent itself even when parent is an MDI
        ' child.
        dialogBox.Icon = parent.Icon
        dialogBox.ShowDialog(parent)
        If dialogBox.DialogResult = DialogResult.OK Then
            selectedFileName = dialogBox._selectedFileName
        End If

        Dim result As DialogResult = dialogBox.DialogResult
        dialogBox.Dispose()
        Return result
    End Function


    Private Sub InitializeData(ByVal filter As Filter)
        ' Call the stored procedure to get the projectitems matching the filter criteria.
        Dim projectItemAccess As ProjectItemService = New ProjectItemService
        ' When the filter leaves folder or user unset, the service receives -1 for them. In the
        ' same way, SearchDefault is passed when no data type is set.
        Dim projectId As Int64 = -1
        Dim userId As Int64 = -1
        Dim itemType As ProjectItemType = ProjectItemType.SearchDefault

        If filter.IsFilteredOnDataType Then
            ' Data types without a case keep SearchDefault. Workflows return before any query, so
            ' this code adds no rows or columns to the list.
            Select Case filter.DataType
                Case ViewDataTypes.Templates
                    itemType = ProjectItemType.Template
                Case ViewDataTypes.EvaluationResults
                    itemType = ProjectItemType.EvaluationResult
                Case ViewDataTypes.Results
                    itemType = ProjectItemType.Result
                Case ViewDataTypes.Workflows
                    Return
            End Select
        End If
        If filter.IsFilteredOnUser Then
            userId = filter.User.UserId
        End If
        If filter.IsFilteredOnFolder Then
            projectId = filter.Folder.ProjectId
        End If

        ' Search keys stay Nothing unless the filter uses them.
        Dim searchKeys As Specialized.StringCollection = Nothing
        If filter.IsFilteredOnSearchKeys Then
            searchKeys = filter.SearchKeys()
        End If

        Dim itemDataSet As ProjectItemDataSetNoLob = projectItemAccess.GetAllProjectItems(projectId, itemType, searchKeys, filter.GetMetaDataList, filter.ItemName, userId, filter.FromDate, filter.ToDate)
        Dim coll As DataRowCollection = itemDataSet.PROJECTITEM.Rows
        Dim projectItemsList As List(Of ProjectItemNoLob) = New List(Of ProjectItemNoLob)

        For Each row As PROJECTITEMRow In coll
            Dim projectItem As ProjectItemNoLob = New ProjectItemNoLob(row)
            projectItemsList.Add(projectItem)
        Next

        ' Hands off to the list overload so that item-mode columns and icons are built only there.
        InitializeData(projectItemsList)
    End Sub

    Public Sub InitializeData(ByVal projectItems As List(Of ProjectItemNoLob))
        Dim itemDataSet As ProjectItemDataSet = New ProjectItemDataSet

        Try
            _dataDeluxListView.BeginUpdate()
            ' Every header is added again after Clear, so each load starts from fresh columns.
            _dataDeluxListView.Clear()
            Dim header As ColumnHeader = _dataDeluxListView.Columns.Add("Name")
            header.Tag = DataColumns.Name
            ' These follow the usual ListView width conventions: -2 sizes the column to its header
            ' text, and -1 sizes it to its widest entry.
            header.Width = -2

            header = _dataDeluxListView.Columns.Add("Modified")
            header.Tag = DataColumns.ModifiedDate
            header.Width = -1
            ' Sorting newest first and grouping by modified date are configured before any rows
            ' are added, while updates are suspended.
            _dataDeluxListView.SortListAccordingTo(DataColumns.ModifiedDate, False, System.Windows.Forms.SortOrder.Descending)
            _dataDeluxListView.GroupListAccordingTo(DataColumns.ModifiedDate, "Modified")

            header = _dataDeluxListView.Columns.Add("Created By")
            header.Tag = DataColumns.CreatedBy
            header.Width = -1

            Dim iconFileName As String
            For Each projItem As ProjectItemNoLob In projectItems
                Dim projectItem As ProjectItemNoLob = projItem
                iconFileName = ""

                ' Types without a case keep the empty icon key set above.
                Select Case projectItem.Type
                    Case ProjectItemType.Result
                        iconFileName = "blr.ico"
                    Case ProjectItemType.Template
                        iconFileName = "blw.ico"
                    Case ProjectItemType.EvaluationResult
                        iconFileName = "bme.ico"
                    Case ProjectItemType.WorkflowLibrary
                        iconFileName = "bme.ico"
                End Select

                Dim item As ListViewItem = New ListViewItem(projectItem.Name, iconFileName)
                ' The item object is stored in Tag. The click handlers test the Tag's type to tell
                ' item rows apart from file rows.
                item.Tag = projectItem
                _dataDeluxListView.Items.Add(item)
                ' Sub-items follow the column order: Modified, then Created By.
                item.SubItems.Add(projectItem.ModifiedDate.ToString)
                item.SubItems.Add(projectItem.CreatedByUser.FullName)
            Next
        Finally
            ' EndUpdate sits in Finally so the control resumes drawing even if a row throws, for
            ' example when CreatedByUser is Nothing.
            _dataDeluxListView.EndUpdate()
        End Try
    End Sub

    Public Sub InitializeData(ByVal fileNames As List(Of String))
        Dim itemDataSet As ProjectItemDataSet = New ProjectItemDataSet

        Try
            _dataDeluxListView.BeginUpdate()
            ' Only a Name column is built here, with no sort or grouping, so rows keep the order
            ' of the list passed in.
            _dataDeluxListView.Clear()
            Dim header As ColumnHeader = _dataDeluxListView.Columns.Add("Name")
            header.Tag = DataColumns.Name
            header.Width = -2

            Dim iconFileName As String
            For Each fileName As String In fileNames
                iconFileName = ""
                iconFileName = "blw.ico"

                Dim item As ListViewItem = New ListViewItem(Path.GetFileNameWithoutExtension((fileName)), iconFileName)
                item.Tag = fileName
                _dataDeluxListView.Items.Add(item)
            Next
        Finally
            _dataDeluxListView.EndUpdate()
        End Try
    End Sub

    Private Sub _openButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _openButton.Click
        Try
            ' With nothing selected, the click is ignored and the dialog stays open.
            If _dataDeluxListView.SelectedItems.Count = 0 Then Return
            If TypeOf _dataDeluxListView.SelectedItems.Item(0).Tag Is ProjectItemNoLob Then
                _selectedProjectItem = CType(_dataDeluxListView.SelectedItems.Item(0).Tag, ProjectItemNoLob)
            ElseIf TypeOf _dataDeluxListView.SelectedItems.Item(0).Tag Is String Then
                _selectedFileName = CStr(_dataDeluxListView.SelectedItems.Item(0).Tag)
            End If
            _openInEvaluation = False
            ' Setting DialogResult on a modal form closes it and makes ShowDialog return to
            ' DoModal.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' Errors are shown to the user and the dialog stays open.
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _evaluateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _evaluateButton.Click
        Try
            If _dataDeluxListView.SelectedItems.Count = 0 Then Return
            If TypeOf _dataDeluxListView.SelectedItems.Item(0).Tag Is ProjectItemNoLob Then
                _selectedProjectItem = CType(_dataDeluxListView.SelectedItems.Item(0).Tag, ProjectItemNoLob)
            ElseIf TypeOf _dataDeluxListView.SelectedItems.Item(0).Tag Is String Then
                _selectedFileName = CStr(_dataDeluxListView.SelectedItems.Item(0).Tag)
            End If
            ' Works the same as Open except for this flag, which the list-based DoModal passes
            ' back.
            _openInEvaluation = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' The Help button passes True, while activation passes False; both use the topic that
            ' DoModal stored.
            ProjectManager.Instance.ShowHelp(Me, _helpTopic, True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub SimpleOpenDialogBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' Runs on every activation, not only the first.
            ProjectManager.Instance.ShowHelp(Me, _helpTopic, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _dataDeluxListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _dataDeluxListView.DoubleClick
        Try
            ' Double-click reuses the Open path, so it always reports openInEvaluation as False.
            _openButton_Click(Me, Nothing)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
