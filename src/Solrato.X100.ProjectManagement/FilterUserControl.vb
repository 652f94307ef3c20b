' A user control that lets the user narrow the data shown elsewhere in two ways: a quick filter
' tree of users and their project folders, and an advanced tab of combo boxes, date pickers and a
' keyword checklist. RefreshFilterContents fills every advanced list from the database services
' and rebuilds the tree. Each list tries to keep its earlier selection across a refresh. The tree
' selection or the advanced criteria are turned into a Filter and published through FilterChanged
' when a node is selected, when Search is clicked, and when the tab changes. Database errors go to
' a dedicated dialog, and all other exceptions go to ExceptionManager.
Imports Solrato.X100.SecurityManagement
Imports Solrato.ExceptionManagement
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.SharedModules
Imports System.Drawing

Public Class FilterUserControl

#Region " Properties "

    ''' <summary>
    ''' Gets the selected <see cref="Project"/> from the group tree.
    ''' That is gets the Project folder selected by the user.
    ''' If no folder is selected, then null/nothing is returned.
    ''' </summary>
    Public ReadOnly Property SelectedProject() As Project
        Get
            ' While the advanced tab is showing this returns Nothing, even if a folder is still
            ' selected in the hidden tree.
            If Not _tabControl.SelectedTab Is _quickTabPage Then Return Nothing

            ' User nodes and the root node also give Nothing, because only nodes whose Filter is
            ' on a folder yield a Project.
            Return GetSelectedProject(_quickFilterTreeView)
        End Get
    End Property

#End Region

#Region " Events "

    ''' <summary>
    ''' Event raised when something is selected in the quickfilter tree view while the quick filter tab is active.
    ''' </summary>
    Public Event FilterChanged As EventHandler(Of FilterChangedEventArgs)

#End Region

#Region " Methods "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Initialize tooltips    
        If SecurityManager.Instance.IsCurrentUserAdministrator = True Then
            ' Administrators get the longer text because the same button also deletes a user when
            ' a user node is selected (see _deleteFolderButton_Click).
            _toolTip.SetToolTip(Me._deleteFolderButton, "Delete selected folder or user")
        Else
            _toolTip.SetToolTip(Me._deleteFolderButton, "Delete selected folder")
        End If

    End Sub

    ''' <summary>
    ''' Reloads every advanced-tab list and then rebuilds the tree. Returns True on success. On any
    ''' exception it shows a dialog and returns False, and lists refreshed before the failure keep
    ''' their new contents. displayDataOfTypes limits which entries the type combo offers.
    ''' </summary>
    Public Function RefreshFilterContents(ByVal selection As FilterSelection, _
        Optional ByVal displayDataOfTypes As ViewDataTypes = ViewDataTypes.All) As Boolean
        Try
            ' Fill data in filter texts.
            Call RefreshTypesList(displayDataOfTypes)
            Call RefreshUserList()
            Call RefreshLigandList()
            Call RefreshAnalyteList()
            Call RefreshCapturingMoleculeList()
            Call RefreshChipNameList()
            Call RefreshChipTypeList()
            Call RefreshWizardList()
            Call RefreshSearchKeysList()

            'Fill data in quick filter.
            Call RefreshQuickfilter(_quickFilterTreeView)

            Return True
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Shared so it can fill any TreeView passed in. It builds a root "Users" node, one node per
    ''' user, and each user's sorted folders below it. The node to select is chosen in this order:
    ''' the selectedFolder argument, then the folder currently selected in the tree, then the last
    ''' used project. If that folder is not found, the current user's node is selected, and failing
    ''' that the root.
    ''' </summary>
    Friend Shared Sub RefreshQuickfilter(ByVal targetTreeView As TreeView, _
        Optional ByVal includeAllUsers As Boolean = True, _
        Optional ByVal selectedFolder As Project = Nothing)
        Dim myDataRootNode As TreeNode
        Dim currentUserNode As TreeNode = Nothing
        Dim selectedFolderNode As TreeNode = Nothing

        Try
            ' The current selection must be read here, before Nodes.Clear below removes it.
            If selectedFolder Is Nothing Then selectedFolder = GetSelectedProject(targetTreeView)
            If selectedFolder Is Nothing Then selectedFolder = ProjectManager.Instance.LastUsedProject
            ' BeginUpdate is paired with EndUpdate in the Finally block, so the tree repaints even
            ' if a service call throws partway through.
            targetTreeView.BeginUpdate()
            targetTreeView.Nodes.Clear()

            '   Add users.
            myDataRootNode = targetTreeView.Nodes.Add("Users", "Users", "users.ico", "users.ico")
            ' An empty Filter on the root means "no restriction". AfterSelect casts every non-null
            ' Tag to Filter.
            myDataRootNode.Tag = New Filter

            ' Get all the users.
            Dim userService As New DatabaseInterface.DataServiceLayer.UserService()
            Dim allUsersList As New ArrayList
            For Each uRow As DatabaseInterface.UserDataSet.USERRow In userService.GetAllUsers.USER.Rows
                Dim currentUser As User = New User(uRow)
                allUsersList.Add(currentUser)
            Next
            ' ArrayList.Sort relies on the elements' IComparable implementation, so User must
            ' provide one or this throws.
            allUsersList.Sort()

            ' Populate the user nodes and add all the personal groups.
            For Each currentUser As User In allUsersList
                ' Full names are used as both key and text. The TreeNodeCollection accepts
                ' duplicate keys, so two users with the same name each get a node.
                Dim userNode As TreeNode = myDataRootNode.Nodes.Add(currentUser.FullName, currentUser.FullName, "user.ico", "user.ico")
                userNode.Tag = New Filter(currentUser)
                If currentUser.UserId = SecurityManager.Instance.CurrentUser.UserId Then
                    currentUserNode = userNode
                End If

                ' Get personal groups.
                Dim projectService As New DatabaseInterface.DataServiceLayer.ProjectService
                Dim allProjects As New ArrayList
                ' This runs one project query per user, so the tree costs one database round trip
                ' for every user row.
                For Each pRow As DatabaseInterface.ProjectDataSet.PROJECTRow In _
                projectService.GetAllProjects(Nothing, currentUser.UserId, Date.MinValue, #12/31/9999 11:59:59 PM#).PROJECT.Rows
                    Dim userProject As New Project(pRow)
                    allProjects.Add(userProject)
                Next
                ' Sort the list of projects.
                allProjects.Sort()

                ' Add the projects to the selected user.
                For Each userProject As Project In allProjects
                    Dim newProjectNode As TreeNode = userNode.Nodes.Add(userProject.Name, userProject.Name, "group.ico", "group.ico")
                    newProjectNode.Tag = New Filter(userProject)
                    If Not selectedFolder Is Nothing Then
                        ' Matching is by ProjectId rather than by reference, because
                        ' selectedFolder is a separate Project instance, for example one returned
                        ' by the create-folder dialog.
                        If userProject.ProjectId = selectedFolder.ProjectId Then
                            selectedFolderNode = newProjectNode
                        End If
                    End If
                Next

            Next
            If Not currentUserNode Is Nothing Then
                ' Remove and then Insert at 0 put the current user's node first, whatever its
                ' place in the sorted order.
                myDataRootNode.Nodes.Remove(currentUserNode)
                myDataRootNode.Nodes.Insert(0, currentUserNode)
                ' Expanding shows the current user's folders without a click.
                currentUserNode.ExpandAll()
            End If

            If Not selectedFolderNode Is Nothing Then
                targetTreeView.SelectedNode = selectedFolderNode
            ElseIf Not currentUserNode Is Nothing Then
                targetTreeView.SelectedNode = currentUserNode
            Else
                targetTreeView.SelectedNode = myDataRootNode
            End If
        Finally
            targetTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the user combo with a blank first entry that means "any user", then restores the
    ''' earlier choice.
    ''' </summary>
    Private Sub RefreshUserList()
        Dim userService As New DatabaseInterface.DataServiceLayer.UserService()
        Dim oldUserSelection As Object = _userComboBox.SelectedItem

        ' Populate the user list.
        _userComboBox.Items.Clear()
        ' Items.Add returns the new index, so the blank entry is selected as the default before
        ' the earlier choice is restored.
        _userComboBox.SelectedIndex = _userComboBox.Items.Add("")
        For Each uRow As DatabaseInterface.UserDataSet.USERRow In userService.GetAllUsers.USER.Rows
            Dim userItem As New SecurityManagement.User(uRow)
            _userComboBox.Items.Add(userItem)
        Next

        ' Restore the earlier selected user.
        If Not oldUserSelection Is Nothing AndAlso TypeOf oldUserSelection Is User Then
            ' The loop compares by UserId because every refresh creates new User objects, so the
            ' old reference is never in the new list.
            For Each item As Object In _userComboBox.Items
                If TypeOf item Is User AndAlso DirectCast(item, User).UserId = DirectCast(oldUserSelection, User).UserId Then
                    _userComboBox.SelectedItem = item
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The first entry is the ViewDataTypes.All value itself, and the others are display names. A
    ''' mask of 0 shows all four names.
    ''' </summary>
    Private Sub RefreshTypesList(ByVal displayDataTypes As ViewDataTypes)
        Dim oldSelection As Object = _typeOfDataComboBox.SelectedItem

        ' On the first call nothing is selected yet, so All becomes the selection to restore.
        If oldSelection Is Nothing Then oldSelection = ViewDataTypes.All
        _typeOfDataComboBox.Items.Clear()
        _typeOfDataComboBox.Items.Add(ViewDataTypes.All)
        ' Each flag is tested with And. For example, a mask of Results Or Templates gives All, the
        ' Results name and the Templates name, and skips the other two.
        If displayDataTypes = 0 OrElse (displayDataTypes And ViewDataTypes.Results) = ViewDataTypes.Results _
            Then _typeOfDataComboBox.Items.Add(Common.TranslateObjectTypeToName(ViewDataTypes.Results))
        If displayDataTypes = 0 OrElse (displayDataTypes And ViewDataTypes.EvaluationResults) = ViewDataTypes.EvaluationResults _
            Then _typeOfDataComboBox.Items.Add(Common.TranslateObjectTypeToName(ViewDataTypes.EvaluationResults))
        If displayDataTypes = 0 OrElse (displayDataTypes And ViewDataTypes.Workflows) = ViewDataTypes.Workflows _
            Then _typeOfDataComboBox.Items.Add(Common.TranslateObjectTypeToName(ViewDataTypes.Workflows))
        If displayDataTypes = 0 OrElse (displayDataTypes And ViewDataTypes.Templates) = ViewDataTypes.Templates _
            Then _typeOfDataComboBox.Items.Add(Common.TranslateObjectTypeToName(ViewDataTypes.Templates))

        ' Set previously selected type back, if possible.
        _typeOfDataComboBox.SelectedItem = oldSelection
    End Sub

    ''' <summary>
    ''' Like the other metadata lists: a blank "any" entry, then the distinct values stored under
    ''' this key. The old selection is restored by string equality, so it is lost only if the value
    ''' no longer exists.
    ''' </summary>
    Private Sub RefreshLigandList()
        Dim projectItemService As New DatabaseInterface.DataServiceLayer.ProjectItemService()
        Dim oldLigandSelection As String = TryCast(_ligandComboBox.SelectedItem, String)

        ' Populate the Ligand list.
        _ligandComboBox.Items.Clear()
        ' Selecting the blank entry first means the combo is never left with nothing selected when
        ' the earlier value is missing.
        _ligandComboBox.SelectedIndex = _ligandComboBox.Items.Add("")
        For Each item As String In projectItemService.GetDestinctMetaDataValues(FilterKeys.Ligand.ToString)
            _ligandComboBox.Items.Add(item)
        Next

        ' Restore the earlier selected ligand.
        _ligandComboBox.SelectedItem = oldLigandSelection
    End Sub

    ''' <summary>
    ''' Unlike the ligand list, entries that are not strings are skipped through TryCast instead of
    ''' being cast in a For Each.
    ''' </summary>
    Private Sub RefreshAnalyteList()
        Dim projectItemService As New DatabaseInterface.DataServiceLayer.ProjectItemService()
        Dim analyteNames As ArrayList = projectItemService.GetDestinctMetaDataValues(FilterKeys.Analyte.ToString())
        Dim analyteName As String
        Dim oldAnalyteNameSelection As String = TryCast(_analyteComboBox.SelectedItem, String)

        ' Populate the Analyte list.
        _analyteComboBox.Items.Clear()
        _analyteComboBox.SelectedIndex = _analyteComboBox.Items.Add("")
        For counter As Integer = 0 To analyteNames.Count - 1
            analyteName = TryCast(analyteNames.Item(counter), String)
            If Not analyteName Is Nothing Then
                _analyteComboBox.Items.Add(analyteName)
            End If
        Next

        ' Restore the earlier selected analyte.
        _analyteComboBox.SelectedItem = oldAnalyteNameSelection
    End Sub

    ''' <summary>
    ''' Capture values are filtered the same way as analytes, keeping only string entries.
    ''' </summary>
    Private Sub RefreshCapturingMoleculeList()
        Dim projectItemService As New DatabaseInterface.DataServiceLayer.ProjectItemService()
        Dim capturingMoleculeNames As ArrayList = projectItemService.GetDestinctMetaDataValues(FilterKeys.Capture.ToString())
        Dim capturingMoleculeName As String
        Dim oldCapturingMoleculeNameSelection As String = TryCast(_captureComboBox.SelectedItem, String)

        ' Populate the capturing molecule list.
        _captureComboBox.Items.Clear()
        _captureComboBox.SelectedIndex = _captureComboBox.Items.Add("")
        For counter As Integer = 0 To capturingMoleculeNames.Count - 1
            capturingMoleculeName = TryCast(capturingMoleculeNames.Item(counter), String)
            If Not capturingMoleculeName Is Nothing Then
                _captureComboBox.Items.Add(capturingMoleculeName)
            End If
        Next

        ' Restore the earlier selected capturing molecule.
        _captureComboBox.SelectedItem = oldCapturingMoleculeNameSelection
    End Sub

    ''' <summary>
    ''' Chip types follow the same blank-then-distinct-values pattern as the ligand list.
    ''' </summary>
    Private Sub RefreshChipTypeList()
        Dim projectItemService As New DatabaseInterface.DataServiceLayer.ProjectItemService()
        Dim oldChipTypeSelection As String = TryCast(_chipTypeComboBox.SelectedItem, String)

        ' Populate the ChipType list.
        _chipTypeComboBox.Items.Clear()
        _chipTypeComboBox.SelectedIndex = _chipTypeComboBox.Items.Add("")
        For Each item As String In projectItemService.GetDestinctMetaDataValues(FilterKeys.ChipType.ToString)
            _chipTypeComboBox.Items.Add(item)
        Next

        ' Restore the earlier selected ChipType.
        _chipTypeComboBox.SelectedItem = oldChipTypeSelection
    End Sub

    ''' <summary>
    ''' Chip names follow the same pattern as well.
    ''' </summary>
    Private Sub RefreshChipNameList()
        Dim projectItemService As New DatabaseInterface.DataServiceLayer.ProjectItemService()
        Dim oldChipNameSelection As String = TryCast(_chipNameComboBox.SelectedItem, String)

        ' Populate the ChipName list.
        _chipNameComboBox.Items.Clear()
        _chipNameComboBox.SelectedIndex = _chipNameComboBox.Items.Add("")
        For Each item As String In projectItemService.GetDestinctMetaDataValues(FilterKeys.ChipName.ToString)
            _chipNameComboBox.Items.Add(item)
        Next

        ' Restore the earlier selected ChipName.
        _chipNameComboBox.SelectedItem = oldChipNameSelection
    End Sub

    ''' <summary>
    ''' The wizard list renames one stored value and removes duplicates, so its entries can differ
    ''' from the raw metadata.
    ''' </summary>
    Private Sub RefreshWizardList()
        Dim projectItemService As New DatabaseInterface.DataServiceLayer.ProjectItemService()
        Dim oldWizardSelection As String = TryCast(_wizardComboBox.SelectedItem, String)

        ' Populate the Wizard list.
        _wizardComboBox.Items.Clear()
        _wizardComboBox.SelectedIndex = _wizardComboBox.Items.Add("")
        For Each item As String In projectItemService.GetDestinctMetaDataValues(FilterKeys.WizardName.ToString)
            If item.Equals("Concentration Analysis") = True Then
                ' After renaming, stored values "Concentration Analysis" and "Concentration
                ' (calibrated)" both map to one text. The Contains check below keeps a single
                ' entry.
                item = "Concentration (calibrated)" ' Ensure correct name of the deprecated wizard.
            End If
            ' Add item if not already existing in list.
            If Not _wizardComboBox.Items.Contains(item) Then
                _wizardComboBox.Items.Add(item)
            End If
        Next

        ' Restore the earlier selected Wizard.
        _wizardComboBox.SelectedItem = oldWizardSelection
    End Sub

    ''' <summary>
    ''' Rebuilds the keyword checklist and re-checks keys that were checked before.
    ''' </summary>
    Private Sub RefreshSearchKeysList()
        Dim keywordsService As New DatabaseInterface.DataServiceLayer.KeywordsService
        Dim oldSearchKeysSelection(-1) As SearchKey

        ' Save current selection.
        ReDim Preserve oldSearchKeysSelection(_keywordsCheckedListBox.CheckedItems.Count - 1)
        ' CopyTo needs the array sized exactly to CheckedItems.Count, which the ReDim above
        ' provides.
        _keywordsCheckedListBox.CheckedItems.CopyTo(oldSearchKeysSelection, 0)

        ' Populate the searchkeys list.
        _keywordsCheckedListBox.Items.Clear()
        For Each row As KeywordsDataSet.KEYWORDSRow In keywordsService.GetAllKeywords(Nothing, -1, Date.MinValue, #12/31/9999 11:59:59 PM#).KEYWORDS
            Dim currentSearchKey As New SearchKey(row)
            Dim isChecked As Boolean = False
            ' Keys are matched by SearchKeyId because every row produces a new SearchKey instance.
            ' Each row scans the whole old selection.
            For Each checkedSearchKey As SearchKey In oldSearchKeysSelection
                If checkedSearchKey.SearchKeyId = currentSearchKey.SearchKeyId Then
                    isChecked = True
                    Exit For
                End If
            Next
            _keywordsCheckedListBox.Items.Add(currentSearchKey, isChecked)
        Next
    End Sub

    ''' <summary>
    ''' Builds a Filter from the advanced tab. Each criterion is set only when it has a value, so
    ''' blank combo entries, unchecked dates and empty names add nothing.
    ''' </summary>
    Private Function GetFilterChangedEventArgs() As FilterChangedEventArgs
        ' The criterias set in the Advanced filter tab.
        Dim advancedFilter As New Filter
        ' This relies on the type combo always having a selection. RefreshTypesList sets one, and
        ' All is its default.
        advancedFilter.SetDataType(Common.TranslateObjectNameToType(_typeOfDataComboBox.SelectedItem.ToString))
        If _itemNameTextBox.Text.Trim.Length > 0 Then advancedFilter.SetItemName(_itemNameTextBox.Text)
        ' .Date drops the time of day, so the bound starts at midnight of the chosen day.
        If _fromDateCheckBox.Checked = True Then advancedFilter.SetFromDate(_fromDateTimePicker.Value.Date)
        If _toDateCheckBox.Checked = True Then
            Dim toDate As Date = _toDateTimePicker.Value.Date
            ' For any chosen day, the bound becomes midnight at the start of the following day.
            toDate = toDate.AddDays(1) ' Add 1 day to make this date inclusive.
            advancedFilter.SetToDate(toDate)
        End If
        ' The blank entry's ToString is empty, so it is excluded here before the cast to User.
        If Not _userComboBox.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(_userComboBox.SelectedItem.ToString) Then
            advancedFilter.SetUser(CType(_userComboBox.SelectedItem, User))
        End If
        If Not _ligandComboBox.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(_ligandComboBox.SelectedItem.ToString) Then
            advancedFilter.SetLigand(CType(_ligandComboBox.SelectedItem, String))
        End If
        If Not _analyteComboBox.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(_analyteComboBox.SelectedItem.ToString) Then
            advancedFilter.SetAnalyte(CType(_analyteComboBox.SelectedItem, String))
        End If
        If Not _captureComboBox.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(_captureComboBox.SelectedItem.ToString) Then
            advancedFilter.SetCapturingMolecule(CType(_captureComboBox.SelectedItem, String))
        End If
        If Not _chipTypeComboBox.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(_chipTypeComboBox.SelectedItem.ToString) Then
            advancedFilter.SetChipType(CType(_chipTypeComboBox.SelectedItem, String))
        End If
        If Not _chipNameComboBox.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(_chipNameComboBox.SelectedItem.ToString) Then
            advancedFilter.SetChipName(CType(_chipNameComboBox.SelectedItem, String))
        End If
        If Not _wizardComboBox.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(_wizardComboBox.SelectedItem.ToString) Then
            advancedFilter.SetWizardName(CType(_wizardComboBox.SelectedItem, String))
        End If
        If _keywordsCheckedListBox.CheckedItems.Count > 0 Then
            For Each checkedSearchKey As SearchKey In _keywordsCheckedListBox.CheckedItems
                ' Keywords are passed by their text, not their id, with one SetKeyword call for
                ' each checked key.
                advancedFilter.SetKeyword(checkedSearchKey.ToString)
            Next
        End If

        Return New FilterChangedEventArgs(advancedFilter)
    End Function

    ''' <summary>
    ''' Gets a value directly indicating if a filter is selected.
    ''' In other words - if the user has applied filters by clicking 'Search' in the UI.
    ''' </summary>
    Public Function IsFilterSelected() As Boolean
        ' The result depends only on which tab is showing. It is True on the advanced tab even if
        ' Search was never clicked and no criterion is set.
        Return (Me._tabControl.SelectedTab Is Me._advancedFilterTabPage)
    End Function

    ''' <summary>
    ''' Returns the folder only when the selected node's Tag is a Filter on a folder. It returns
    ''' Nothing for no selection, a missing or foreign Tag, the root node or user nodes.
    ''' </summary>
    Public Shared Function GetSelectedProject(ByVal quickFilterTreeView As TreeView) As Project
        If quickFilterTreeView.SelectedNode Is Nothing OrElse quickFilterTreeView.SelectedNode.Tag Is Nothing Then
            Return Nothing
        Else
            If Not TypeOf quickFilterTreeView.SelectedNode.Tag Is Filter Then
                Return Nothing
            Else
                Dim nodeFilter As Filter = CType(quickFilterTreeView.SelectedNode.Tag, Filter)
                If nodeFilter.IsFilteredOnFolder = False Then
                    Return Nothing
                Else
                    Return nodeFilter.Folder
                End If
            End If
        End If
    End Function

#End Region

#Region " DatatGrid Events "

    Private Sub _executeFilterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _executeFilterButton.Click
        Try
            ' Unlike the tab switch below, Search always sends the built Filter, even when no
            ' criterion is set.
            RaiseEvent FilterChanged(Me, Me.GetFilterChangedEventArgs())
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Publishes the selected node's Filter. It also enables New Folder only on the current user's
    ''' own node, or on a folder that user created.
    ''' </summary>
    Private Sub _quickFilterTreeView_AfterSelect(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _quickFilterTreeView.AfterSelect
        Try
            If e.Node Is Nothing OrElse e.Node.Tag Is Nothing Then
                _newFolderButton.Enabled = False
                ' A missing node or Tag sends a Nothing filter and disables folder creation.
                RaiseEvent FilterChanged(Me, New FilterChangedEventArgs(Nothing))
            Else
                Dim nodeFilter As Filter = CType(e.Node.Tag, Filter)

                If nodeFilter.IsFilteredOnUser = True Then
                    ' For example, when another user's node is selected, the ids differ and the
                    ' button is disabled.
                    _newFolderButton.Enabled = nodeFilter.User.UserId = SecurityManager.Instance.CurrentUser.UserId
                ElseIf nodeFilter.IsFilteredOnFolder = True Then
                    _newFolderButton.Enabled = nodeFilter.Folder.CreatedByUserId = SecurityManager.Instance.CurrentUser.UserId
                Else
                    ' This branch covers the root node, whose Filter is on neither a user nor a
                    ' folder.
                    _newFolderButton.Enabled = False
                End If

                RaiseEvent FilterChanged(Me, New FilterChangedEventArgs(nodeFilter))
            End If
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _newFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newFolderButton.Click
        Try
            Dim createdProject As Project = Nothing
            ' createdProject is handed to the dialog and then used as the folder to select. If it
            ' is still Nothing, RefreshQuickfilter falls back to the current selection.
            If CreateFolderDialogBox.DoModal(Me.FindForm, createdProject) <> DialogResult.OK Then Return

            ' Refresh the Quickfilter view and select the new folder in the view.
            RefreshQuickfilter(Me._quickFilterTreeView, True, createdProject)
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected user (administrators only) or the selected folder and everything in it,
    ''' then rebuilds the tree.
    ''' </summary>
    Private Sub _deleteFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteFolderButton.Click
        Try
            Dim selectedNode As TreeNode = _quickFilterTreeView.SelectedNode
            ' Users who are not administrators get no action on a user node: neither branch below
            ' matches, so the click does nothing.
            If selectedNode Is Nothing OrElse selectedNode.Tag Is Nothing Then Return

            Dim nodeFilter As Filter = CType(selectedNode.Tag, Filter)

            ' Only administrator have access to user deletion.
            If nodeFilter.IsFilteredOnUser = True AndAlso SecurityManager.Instance.IsCurrentUserAdministrator = True Then
                ' Delete selected user.
                Me.DeleteUser(nodeFilter.User)
            ElseIf nodeFilter.IsFilteredOnFolder = True Then

                ' Deletion needs an explicit Yes, and any other answer cancels it.
                If Common.MyShowMessage(Me.FindForm(), ProjectManagementMessages.DeleteFolderAndItsContent, nodeFilter.Folder.Name) <> DialogResult.Yes Then Return

                Dim projectService As New DatabaseInterface.DataServiceLayer.ProjectService
                ' The current user's id and administrator flag are passed to the service along
                ' with the folder id.
                projectService.DeleteProjectAndAllDependingObjects(nodeFilter.Folder.ProjectId, SecurityManager.Instance.CurrentUser.UserId, SecurityManager.Instance.IsCurrentUserAdministrator)

                ' The tree's selection is still the deleted folder, so the rebuild does not find
                ' it and selects the current user's node instead.
                RefreshQuickfilter(Me._quickFilterTreeView)
            End If
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refuses to let the logged-in user delete their own account, asks for confirmation, deletes
    ''' through the user service, and rebuilds the tree on success.
    ''' </summary>
    Private Sub DeleteUser(ByVal userToDelete As User)
        ' The currently logged in user cannot delete itself.
        If userToDelete.UserId.Equals(SecurityManager.Instance.CurrentUser.UserId) Then
            ' Self-deletion is refused before any confirmation is shown.
            MessageBox.Show(Me.FindForm, "Failed to delete user. The currently logged in user cannot be deleted.", "Solrato", _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If MessageBox.Show("Are you sure you want to delete the user '" & userToDelete.FullName & "'?", "Solrato", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            ' Delete user.
            Try
                Dim userService As New DatabaseInterface.DataServiceLayer.UserService
                ' Any exception from the service is reported as the user still having projects or
                ' items. The method then returns without rebuilding the tree.
                userService.DeleteUser(userToDelete.UserId)
            Catch ex As Exception
                MessageBox.Show(Me.FindForm, "Failed to delete user. Users associated with projects or project items cannot be deleted.", "Solrato", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try
            ' Remove the user from the treeview.
            RefreshQuickfilter(Me._quickFilterTreeView)
        End If
    End Sub

    ''' <summary>
    ''' Set From Date CheckBox to ON if user select date in DateTimePicker.
    ''' </summary>
    Private Sub _fromDateTimePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fromDateTimePicker.ValueChanged
        Try
            ' Checking the box makes GetFilterChangedEventArgs apply the chosen from-date.
            _fromDateCheckBox.Checked = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Set To Date CheckBox to ON if user select date in DateTimePicker.
    ''' </summary>
    Private Sub _toDateTimePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _toDateTimePicker.ValueChanged
        Try
            ' Checking the box makes GetFilterChangedEventArgs apply the chosen to-date.
            _toDateCheckBox.Checked = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-publishes the filter for the newly shown tab, so listeners always reflect the visible
    ''' tab.
    ''' </summary>
    Private Sub _tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tabControl.SelectedIndexChanged
        Try
            If Me._tabControl.SelectedTab Is Me._quickTabPage Then
                ' Force update of the item list (note that _quickFilterTreeView.AfterSelect only is thrown when
                ' the user manually changes the node selection).
                Me._quickFilterTreeView_AfterSelect(Me, New TreeViewEventArgs(Me._quickFilterTreeView.SelectedNode))

            ElseIf Me._tabControl.SelectedTab Is Me._advancedFilterTabPage Then
                ' Pass the filter only if it has been modified.
                Dim e1 As FilterChangedEventArgs = Me.GetFilterChangedEventArgs()
                ' An advanced filter with no criteria is sent as Nothing instead of an empty
                ' Filter object.
                If e1.Filter.IsFiltered = True Then
                    RaiseEvent FilterChanged(Me, e1)
                Else
                    RaiseEvent FilterChanged(Me, New FilterChangedEventArgs(Nothing))
                End If

            End If
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

#End Region

End Class
