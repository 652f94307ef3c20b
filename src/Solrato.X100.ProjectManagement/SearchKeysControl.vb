Imports System.Windows.Forms

''' <summary>
''' The user controller class 
''' </summary>
Public Class SearchKeysControl
    Inherits UserControl


#Region "Members"
    ''' <summary>
    ''' At most one of these is set, because each EditSearchKeysForObject overload clears the other.
    ''' </summary>
    Private _projectItemNoLob As ProjectItemNoLob
    Private _workflow As WorkflowNoLob
#End Region

#Region "Construtor"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Adds a project item with search key to the structure used for representing it on the screen
    ''' </summary>
    ''' <param name="projectItemNoLob">Project item to be added with its search keys</param>
    ''' <remarks>This is the keyword handling carried out through the application and 
    ''' forms part of the inherent design of the system.</remarks>
    Public Sub EditSearchKeysForObject(ByVal projectItemNoLob As ProjectItemNoLob)
        Me._projectItemNoLob = projectItemNoLob
        Me._workflow = Nothing
        Me.InitializeUserControl()
    End Sub

    ''' <summary>
    ''' Required when modifying search keys of the project item or active assay
    ''' </summary>
    ''' <param name="workflow">Project item or active assay to be modified with search key</param>
    Public Sub EditSearchKeysForObject(ByVal workflow As WorkflowNoLob)
        Me._projectItemNoLob = Nothing
        Me._workflow = workflow
        Me.InitializeUserControl()
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Fills the list with all search keys and checks the ones that are added to the current project item
    ''' or guided assay.
    ''' </summary>
    Private Sub InitializeUserControl()
        Dim keysTable As DatabaseInterface.KeywordsDataSet.KEYWORDSDataTable = Nothing
        ' Rebuilding reads the checked state back from the database. Any ticks not yet passed to
        ' SubmitChanges are lost whenever this runs, including after Add and Edit.
        Me._keysCheckedListBox.Items.Clear()
        If Not Me._projectItemNoLob Is Nothing Then
            keysTable = New DatabaseInterface.DataServiceLayer.ProjectItemKeywordsService(). _
                GetAllKeywordsProjectItemBelongsTo(Me._projectItemNoLob.ProjectItemId).KEYWORDS
        ElseIf Not Me._workflow Is Nothing Then
            keysTable = New DatabaseInterface.DataServiceLayer.GuidedAssayKeywordsService(). _
                GetAllKeywordsGuidedAssayBelongsTo(Me._workflow.WorkflowId).KEYWORDS
        End If

        Dim keywordsService As New DatabaseInterface.DataServiceLayer.KeywordsService
        For Each key As DatabaseInterface.KeywordsDataSet.KEYWORDSRow In keywordsService.GetAllKeywords(Nothing, -1, _
            DateTime.MinValue, New DateTime(3155378975990000000)).KEYWORDS

            Dim isChecked As Boolean = False
            ' A key is ticked when it appears among the keys already mapped to the current target.
            If Not keysTable Is Nothing AndAlso Not keysTable.FindByKEYWORDID(key.KEYWORDID) Is Nothing Then isChecked = True
            ' Items are built from the row only, without its data set.
            Me._keysCheckedListBox.Items.Add(New SearchKey(key), isChecked)
        Next
        ' Sorting uses ToString, so the keys are listed by name.
        Me._keysCheckedListBox.Sorted = True
    End Sub

    ''' <summary>
    ''' Stores the checked state of every search key in the list
    ''' </summary>
    Public Sub SubmitChanges()

        ' Every listed key is written, ticked or not, so this also removes mappings the user
        ' unticked. Each key costs at least one service call.
        For i As Integer = 0 To Me._keysCheckedListBox.Items.Count - 1
            If Me._keysCheckedListBox.CheckedIndices.Contains(i) Then
                SetCheckedState(CType(Me._keysCheckedListBox.Items(i), SearchKey).SearchKeyId, True)
            Else
                SetCheckedState(CType(Me._keysCheckedListBox.Items(i), SearchKey).SearchKeyId, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Method used to set a search key either checked or unchecked as per user requirement
    ''' </summary>
    ''' <param name="keyId">Unique identifier for the search key</param>
    ''' <param name="checked">Specifies whether the item associated with the search key has been selected by the user
    ''' or not.</param>
    ''' <remarks>Two classes are used here because the service layers always return only one specific data type
    ''' row and the search key can be added to any item belonging to two different data service layers
    ''' which cannot be returned by one class.
    ''' The first and second ‘if statements’ are used to add a selected search key to the category of 
    ''' project item and guided assay.
    ''' The third and fourth ‘if statement’ are used to remove a selected search key from the category
    ''' of project item and guides assay, after the user has cancelled the checked state of the selected
    ''' search key.</remarks>
    Private Sub SetCheckedState(ByVal keyId As Long, ByVal [checked] As Boolean)

        ' Adds and removals are guarded by a lookup, so a mapping is never inserted twice or
        ' removed when absent. With no target set, nothing happens.
        If Not Me._projectItemNoLob Is Nothing Then

            Dim projectItemKeyService As New DatabaseInterface.DataServiceLayer.ProjectItemKeywordsService
            If [checked] Then
                If Not projectItemKeyService.IsKeywordAddedToProjectItem(Me._projectItemNoLob.ProjectItemId, keyId) Then
                    projectItemKeyService.AddProjectItemToKeyword(Me._projectItemNoLob.ProjectItemId, keyId)
                End If
            Else
                If projectItemKeyService.IsKeywordAddedToProjectItem(Me._projectItemNoLob.ProjectItemId, keyId) Then
                    projectItemKeyService.RemoveProjectItemFromKeyword(Me._projectItemNoLob.ProjectItemId, keyId)
                End If
            End If
        ElseIf Not Me._workflow Is Nothing Then

            Dim assayKeyService As New DatabaseInterface.DataServiceLayer.GuidedAssayKeywordsService
            If [checked] Then
                If Not assayKeyService.IsKeywordAddedToGuidedAssay(Me._workflow.WorkflowId, keyId) Then
                    assayKeyService.AddGuidedAssayToKeyword(Me._workflow.WorkflowId, keyId)
                End If

            Else
                If assayKeyService.IsKeywordAddedToGuidedAssay(Me._workflow.WorkflowId, keyId) Then
                    assayKeyService.RemoveGuidedAssayFromKeyword(Me._workflow.WorkflowId, keyId)
                End If
            End If
        End If

    End Sub
#End Region

#Region "Event Handlers"


    ''' <summary>
    ''' An event handler for adding a new search key
    ''' </summary>
    ''' <param name="sender">Search key to be added</param>
    ''' <param name="e">Actions to be carried out when adding a new search key</param>
    ''' <remarks>A new instance of the search key dialogue box is created when the user clicks on the
    ''' ‘Add’ button and the list of search keys is initialized to the user control.
    ''' </remarks>
    Private Sub _addButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addButton.Click
        Try
            Dim searchKey As SearchKey = Nothing
            ' Cancel leaves the list untouched. On OK the list is rebuilt to show the new key.
            If SearchKeyItemDialogBox.DoModal(Me.FindForm(), searchKey) <> DialogResult.OK Then
                Return
            End If

            Me.InitializeUserControl()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' An event handler for editing a search key
    ''' </summary>
    ''' <param name="sender">Search key to be edited</param>
    ''' <param name="e">Actions to be carried out when editing a search key</param>
    ''' <remarks>A new instance of the search key dialogue box is created when the user clicks on the ‘Edit’
    ''' button and the list of search keys is initialized to the user control</remarks>
    Private Sub _editButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editButton.Click
        Try
            ' The key is reloaded by id so it carries the data set that Save updates, while the
            ' list item holds only its row. SelectedItem is set here because this button is
            ' enabled only while an item is selected.
            Dim searchKey As New SearchKey(CType(Me._keysCheckedListBox.SelectedItem, SearchKey).SearchKeyId)
            If SearchKeyItemDialogBox.DoModal(Me.FindForm(), searchKey) <> DialogResult.OK Then
                Return
            End If

            Me.InitializeUserControl()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' An event handler for deleting a search key
    ''' </summary>
    ''' <param name="sender">Search key to be deleted</param>
    ''' <param name="e">Actions to be carried out when deleting a search key</param>
    ''' <remarks>Any search key selected by the user is deleted when the user clicks the ‘OK’ button displayed
    ''' in the dialogue box and the search key is removed from all the categories where it was added.
    ''' Once the search key has been successfully deleted, the list of search keys is cleared and the list
    ''' list is reinitialized to the user control. A ‘SearchKeyUpdated’ event is also raised.
    ''' If the user does not click the ‘OK’ button and instead clicks on the ‘Cancel’ button displayed in
    ''' the dialogue box, the search key remains associated with all the categories where it was added.
    ''' </remarks>
    Private Sub _deleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteButton.Click
        Try
            Dim keywordsService As New DatabaseInterface.DataServiceLayer.KeywordsService
            ' The key is loaded before the prompt. Cancelling returns before any database change.
            Dim searchKey As New SearchKey(CType(Me._keysCheckedListBox.SelectedItem, SearchKey).SearchKeyId)
            If MessageBox.Show("This will delete the search key and the possibility to find the data using this key.", _
               "Solrato X100", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.OK Then Return

            keywordsService.DeleteKeywordAndMapping(searchKey.SearchKeyId)
            Me.InitializeUserControl()
            ' Raised after the list is rebuilt and passed the key object that was loaded for
            ' deletion.
            ProjectManager.Instance.RaiseSearchKeyUpdated(New SearchKeyUpdatedEventArgs(UpdateType.Delete, _
                searchKey))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' An event handler for changes in selected search keys
    ''' </summary>
    ''' <param name="sender">Changes made to the selected search key</param>
    ''' <param name="e">Actions to be carried out with the changes in search key</param>
    Private Sub _keysCheckedListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _keysCheckedListBox.SelectedIndexChanged
        Try
            ' Edit and Delete start disabled and then follow the selection.
            Me._addButton.Enabled = True
            Me._editButton.Enabled = (Not Me._keysCheckedListBox.SelectedItem Is Nothing)
            Me._deleteButton.Enabled = (Not Me._keysCheckedListBox.SelectedItem Is Nothing)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

#End Region

End Class
