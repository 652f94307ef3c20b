' Shows evaluation items grouped under folder nodes in a tree, and turns user actions on them into
' OnEvaluationItemAction events instead of changing items itself. Folder nodes carry no Tag, while
' item nodes carry an EvaluationItemUIProperties in Tag; the handlers use that Tag test to tell
' the two apart and to choose which buttons and menu entries apply. The host fills the tree
' through AddFolder and AddEvalItemToEvaluationExplorer and registers creator entries through
' AddEvalItemToPopUpBaseMenu. It empties the tree with ClearItemsFromEvaluationExplorer, which
' remembers expanded folders so that the next fill can expand them again. Mouse, keyboard and
' toolbar handlers share _mySelectedNode and call UpdateUI, which swaps each action button with
' its disabled twin.
Option Strict On
Option Explicit On

Imports Solrato.X100.Evaluation.EvaluationManagement

Partial Friend Class EvaluationExplorerPanel
    Inherits System.Windows.Forms.UserControl

#Region " private declarations "

    ''' <summary>
    ''' Maps each creator MenuItem (key) to the class name it creates (value).
    ''' AddEvalItemToPopUpBaseMenu fills it, PopUpMenuClickHandler looks up by key, and
    ''' UpdatePopUpMenu searches it by value.
    ''' </summary>
    Private _classNameVsMenu_Map As New Hashtable
    ''' <summary>
    ''' Names of folders that were expanded when the tree was last cleared, stored as both key and
    ''' value. AddEvalItemToEvaluationExplorer expands a folder whose text matches and then removes
    ''' that name, so each remembered name is used once.
    ''' </summary>
    Private _folderCollection As New Hashtable
    Private _titleText As String = "Evaluation Explorer"
    ''' <summary>
    ''' Every entry appended through AddItemToPopUpBaseMenu, separators included, is also collected
    ''' here.
    ''' </summary>
    Private _customMenues As New Collection

    ''' <summary>
    ''' Index of the blank 16x16 bitmap that Init appends. Images above this index are per-item
    ''' icons, and ClearItemsFromEvaluationExplorer trims the list back down to it.
    ''' </summary>
    Private _noImageIndex As Integer
    Private _oldItemName As String 'variable to store the old name when the user changes a item's name
    ''' <summary>
    ''' Node under the pointer at the last mouse press, or the selected node after a key event.
    ''' UpdateUI and the Rename menu action work on this node rather than on _treeview.SelectedNode.
    ''' </summary>
    Private _mySelectedNode As TreeNode

    ''Flag to indicate, if the node is a new node; If yes, afterselect event should not process.
    Private _newNode As Boolean
    Private _tryToRenameItemAgain As Boolean

    ''' <summary>
    ''' Item-specific context menu entries. The shown text is the enum name followed by "...", for
    ''' example "Edit...", and both BuildDynamicPopUpMenu and PopUpMenuClickHandler match on that
    ''' exact text.
    ''' </summary>
    Private Enum popUpCustomMenuItems
        Edit
        Remove
        Rename
    End Enum
    ''' <summary>
    ''' Image list indexes used for folder nodes: image 0 when a folder is expanded and image 1 when
    ''' it is collapsed.
    ''' </summary>
    Private Const FOLDER_OPEN As Integer = 0
    Private Const FOLDER_CLOSED As Integer = 1

#End Region

#Region " events "

    ''' <summary>
    ''' The single channel through which the panel asks its host to create, show, edit, delete or
    ''' rename an item. The args carry the action, a name and a second name, which is empty except
    ''' for a rename.
    ''' </summary>
    Friend Event OnEvaluationItemAction(ByVal sender As Object, ByVal e As EvaluationExplorerEventArgs)
    ''' <summary>
    ''' Raised with (True, True) by SetDefaultSettingsOfPanelUI, (True, False) when the hide button
    ''' is clicked, and (False, False) when the lock button is clicked.
    ''' </summary>
    Friend Event OnLockStateAction(ByVal sender As Object, ByVal lockPanel As Boolean, ByVal initialize As Boolean)
    ''' <summary>
    ''' Raised when the pointer leaves the pin strip or the right panel for a spot that is not one
    ''' of the panel's own child controls listed in those handlers.
    ''' </summary>
    Friend Event OnPanelMouseLeave(ByVal sender As Object)
    Friend Event OnReziseHeight(ByVal sender As Object)

#End Region

#Region " constructor "

    ''' <summary>
    ''' Init must run after InitializeComponent because it uses the designer-created image list and
    ''' buttons.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Init()
    End Sub

#End Region

#Region " initialize "

    ''' <summary>
    ''' Puts the panel into its empty state: a boundary image is added, each action shows its
    ''' disabled twin, and the control is hidden.
    ''' </summary>
    Private Sub Init()

        ' The blank image lands after the designer's images, so its index marks where item icons
        ' begin. For example, if the designer list holds two images, the blank gets index 2 and
        ' the first item icon gets index 3.
        _treeviewImageList.Images.Add(New Bitmap(16, 16))
        ' Keeps the selected item highlighted while the tree does not have focus.
        _treeview.HideSelection = False
        _noImageIndex = _treeviewImageList.Images.Count - 1

        ''default start
        _removeToolStripButton.Visible = False
        ' Each action has an enabled button and a disabled twin, and the code keeps exactly one of
        ' each pair visible.
        _editToolStripButton.Visible = False

        _removeDisabledToolStripButton.Visible = True
        _editDisabledToolStripButton.Visible = True
        _removeDisabledToolStripButton.Enabled = False
        _editDisabledToolStripButton.Enabled = False

        ' The panel starts hidden; nothing in this control makes it visible again.
        Me.Visible = False
    End Sub
#End Region

#Region " public methodes "

    ''' <summary>
    ''' A "-" entry is shown by MenuItem as a separator. It has no handler and gets no class-name
    ''' mapping, so it never reaches PopUpMenuClickHandler.
    ''' </summary>
    Public Sub AddItemCreatorSeparator()

        AddItemToPopUpBaseMenu("-", Nothing)

    End Sub

    ''' <summary>
    ''' Only builds a detached folder node with the collapsed icon. The node enters the tree when
    ''' AddEvalItemToEvaluationExplorer adds its first item, and two calls with the same name give
    ''' two separate nodes.
    ''' </summary>
    Public Function AddFolder(ByVal folderName As String) As TreeNode

        Dim newFolderNode As New TreeNode
        newFolderNode.ImageIndex = FOLDER_CLOSED
        newFolderNode.SelectedImageIndex = FOLDER_CLOSED
        newFolderNode.Text = folderName

        Return newFolderNode

    End Function

    'update the remove button
    Private Sub UpdateUI()
        ' Nothing selected, or a folder selected: both actions fall back to their disabled twins.
        If _mySelectedNode Is Nothing OrElse _mySelectedNode.Tag Is Nothing Then
            _removeToolStripButton.Visible = False
            _removeDisabledToolStripButton.Visible = True
            _removeDisabledToolStripButton.Enabled = False

            _editToolStripButton.Visible = False
            _editDisabledToolStripButton.Visible = True
            _editDisabledToolStripButton.Enabled = False
            Return
        End If

        ' Edit follows IsEditable, while Remove is offered for any item node.
        If (CType(_mySelectedNode.Tag, EvaluationItemUIProperties).IsEditable) Then
            _editToolStripButton.Visible = True
            _editDisabledToolStripButton.Visible = False
            _editToolStripButton.Enabled = True
        Else
            _editToolStripButton.Visible = False
            _editDisabledToolStripButton.Visible = True
            _editDisabledToolStripButton.Enabled = False
        End If


        _removeToolStripButton.Visible = True
        _removeDisabledToolStripButton.Visible = False
        _removeToolStripButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Has two modes. When a class name is given, it sets Enabled on the first creator entry mapped
    ''' to that class. When no class name is given, it walks each creator entry against every item
    ''' node one level below the folders. Example: entry for class A, with items A (single-instance)
    ''' then B: A disables the entry and sets blocked, so B leaves it disabled. With B first, B
    ''' enables the entry and A then disables it. If the tree is empty, no entry changes.
    ''' </summary>
    Public Sub UpdatePopUpMenu(Optional ByVal className As String = "", Optional ByVal enabled As Boolean = True)
        Dim myMenuEntry As MenuItem
        Dim Uiprops As EvaluationItemUIProperties

        'update popup menue
        If className <> "" Then
            Dim eventEnumerator As IDictionaryEnumerator
            eventEnumerator = _classNameVsMenu_Map.GetEnumerator()
            Dim theEntry As DictionaryEntry
            While eventEnumerator.MoveNext
                theEntry = DirectCast(eventEnumerator.Current, DictionaryEntry)

                ' Hashtable enumeration order is unspecified, so if several entries map to the
                ' same class, which one changes is not fixed.
                If theEntry.Value.ToString() = className Then
                    myMenuEntry = CType(theEntry.Key, MenuItem)
                    myMenuEntry.Enabled = enabled
                    Exit While
                End If
            End While
        Else
            Dim eventEnumerator As IDictionaryEnumerator
            eventEnumerator = _classNameVsMenu_Map.GetEnumerator()
            Dim treeNode As TreeNode
            Dim theEntry As DictionaryEntry
            Dim childNode As TreeNode
            While eventEnumerator.MoveNext
                theEntry = DirectCast(eventEnumerator.Current, DictionaryEntry)
                ' blocked starts False for each creator entry, so one entry's single-instance item
                ' does not affect other entries.
                Dim blocked As Boolean = False
                For Each treeNode In _treeview.Nodes
                    For Each childNode In treeNode.Nodes
                        If Not childNode.Tag Is Nothing Then
                            Uiprops = CType(childNode.Tag, EvaluationItemUIProperties)
                            myMenuEntry = CType(theEntry.Key, MenuItem)
                            If (Uiprops.ClassName = theEntry.Value.ToString()) Then
                                myMenuEntry.Enabled = Uiprops.AllowMultipleInstances
                                blocked = blocked OrElse Not Uiprops.AllowMultipleInstances
                            ElseIf Not blocked Then
                                myMenuEntry.Enabled = enabled
                            End If
                        End If
                    Next
                Next

            End While

        End If

    End Sub

    ''' <summary>
    ''' Restores the unpinned button layout and tells the host to initialize its lock state.
    ''' </summary>
    Friend Sub SetDefaultSettingsOfPanelUI()
        _lockButton.Visible = True
        _lockButton.Enabled = True
        _hideButton.Visible = False
        RaiseEvent OnLockStateAction(Me, True, True)
    End Sub

    ' open the item with the TreeView doubleclick
    Private Sub _treeview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _treeview.DoubleClick
        ' DoubleClickOnFirstEvaluationItem also calls this handler, with e set to Nothing; the
        ' handler never reads e.
        Try
            If _treeview.SelectedNode Is Nothing Then
                Return
            End If
            ' Only nodes with children get a folder icon matching their current IsExpanded state.
            If _treeview.SelectedNode.GetNodeCount(False) > 0 Then
                If _treeview.SelectedNode.IsExpanded Then
                    _treeview.SelectedNode.ImageIndex = FOLDER_OPEN
                    _treeview.SelectedNode.SelectedImageIndex = FOLDER_OPEN
                Else
                    _treeview.SelectedNode.ImageIndex = FOLDER_CLOSED
                    _treeview.SelectedNode.SelectedImageIndex = FOLDER_CLOSED
                End If
            End If

            UpdateUI()

            'open item
            If Not _treeview.SelectedNode.Tag Is Nothing Then
                ' Folders have no Tag, so only item nodes raise ShowItem.
                RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.ShowItem, CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
            End If
        Catch ex As Exception
            ' Exceptions go to the shared exception dialog so they do not escape the event
            ' handler.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the width to 52 plus the measured pixel width of the longest name, with a floor of at
    ''' least 130. Example: a name 60 px wide gives 112, which is raised to the floor; a name 200 px
    ''' wide gives 252.
    ''' </summary>
    Public Sub ResizeExplorer(ByVal lengthOfLongestEvalItemName As Integer)
        Dim minWidth As Integer = 130
        Dim minDelta As Integer = 52

        ''45 characters for border etc..
        Me.Width = minDelta + lengthOfLongestEvalItemName

        ' minWidth leaves room for Remove and Edit side by side, which Mono's wider default font
        ' makes wider than 130 (else Edit drops into the strip's overflow).
        minWidth = System.Math.Max(minWidth, Width - _editRemoveButtonToolStrip.DisplayRectangle.Width + _removeToolStripButton.GetPreferredSize(Size.Empty).Width + _editToolStripButton.GetPreferredSize(Size.Empty).Width + 2)
        ' Width minus the strip's display width gives the space taken outside the strip. Adding
        ' the preferred widths of both buttons plus 2 gives the smallest width that keeps them on
        ' one row.
        If Me.Width < minWidth Then
            Me.Width = minWidth
        End If
    End Sub
    ''' <summary>
    ''' Returns the pixel width of the name drawn in the tree's font. SizeF.ToSize truncates the
    ''' fraction, so 87.6 becomes 87. The result is meant as input for ResizeExplorer.
    ''' </summary>
    Public Function LenghtOfNodeName(ByVal evalItemName As String) As Integer

        Dim sizeF As Drawing.SizeF
        Using g As Drawing.Graphics = CreateGraphics()
            sizeF = g.MeasureString(evalItemName, _treeview.Font)
        End Using
        Dim sizeI As Drawing.Size = sizeF.ToSize()
        Return sizeI.Width
    End Function


    ''Added code for dispalying the PopUpMenu as real PopUp Menu
    Private Sub _treeview_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _treeview.MouseDown
        Try
            ' Every mouse button records the node under the pointer, which is Nothing on empty
            ' space, so left clicks also update the state that UpdateUI reads.
            _mySelectedNode = _treeview.GetNodeAt(e.X, e.Y)
            If e.Button = MouseButtons.Right Then
                ' A TreeView does not select on right click by itself. Selecting here makes the
                ' Edit and Remove menu actions, which read SelectedNode, act on the clicked node.
                _treeview.SelectedNode = _treeview.GetNodeAt(e.X, e.Y)
                If _mySelectedNode Is Nothing Then
                    ' The menu is rebuilt and assigned during the mouse press, so the menu shown
                    ' for this click already matches the clicked node.
                    BuildDynamicPopUpMenu(Nothing)
                    _treeview.ContextMenu = _popUpBaseMenu
                    ' Returning here skips UpdateUI, so the buttons keep their earlier state.
                    Return
                ElseIf _mySelectedNode.Tag Is Nothing Then    'folder node tab is nothing. So display only default options
                    BuildDynamicPopUpMenu(Nothing)
                    _treeview.ContextMenu = _popUpBaseMenu
                Else
                    BuildDynamicPopUpMenu(_mySelectedNode.Tag)
                    _treeview.ContextMenu = _popUpBaseMenu
                End If
            End If
            UpdateUI()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''Added code for RemoveItem while giving DelButton when the node is in focus
    Private Sub _treeview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _treeview.KeyDown
        Try
            ' Keeps _mySelectedNode in step with keyboard selection before the keys are handled.
            _mySelectedNode = _treeview.SelectedNode
            ''Selected node cant be null. But whenever the Event Viewer applications screen is clicked
            ''then it not returning any selectedNode. So we have to return
            If _treeview.SelectedNode Is Nothing Then
                Return
            End If

            UpdateUI()
            ' Delete only asks the host to delete the item; the node is not removed here.
            If e.KeyData = Keys.Delete Then
                If Not _treeview.SelectedNode.Tag Is Nothing Then
                    Dim evalItemName As String = CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                    RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.DeleteItem, evalItemName, ""))
                End If

            ElseIf e.KeyData = Keys.Enter Then
                ' Enter first toggles a node that has children, then opens the node as an item if
                ' it carries a Tag.
                If _treeview.SelectedNode.GetNodeCount(False) > 0 Then
                    _treeview.SelectedNode.Toggle()
                    If _treeview.SelectedNode.IsExpanded Then
                        _treeview.SelectedNode.ImageIndex = FOLDER_OPEN
                        _treeview.SelectedNode.SelectedImageIndex = FOLDER_OPEN
                    Else
                        _treeview.SelectedNode.ImageIndex = FOLDER_CLOSED
                        _treeview.SelectedNode.SelectedImageIndex = FOLDER_CLOSED
                    End If
                End If

                'open item
                If Not _treeview.SelectedNode.Tag Is Nothing Then
                    RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.ShowItem, CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
                End If
            ElseIf e.KeyData = Keys.F2 Then
                ' F2 starts a label edit. BeforeLabelEdit then cancels it for folders and for
                ' items that cannot be renamed.
                If Not _treeview.SelectedNode.IsEditing Then
                    _treeview.SelectedNode.BeginEdit()
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The guards match the states in which UpdateUI shows this button.
    ''' </summary>
    Private Sub _editToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _editToolStripButton.Click
        Try

            If _treeview.SelectedNode Is Nothing Then
                Return
            End If

            If _treeview.SelectedNode.Tag Is Nothing Then
                Return
            End If

            RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.EditItem, CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _removeToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _removeToolStripButton.Click
        Try

            If _treeview.SelectedNode Is Nothing Then
                Return
            End If

            If _treeview.SelectedNode.Tag Is Nothing Then
                Return
            End If

            RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.DeleteItem, CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the title or the pin strip moves focus to the panel.
    ''' </summary>
    Private Sub _panelTitleToolStripLabel_Click(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
                                                Handles _pinToolStrip.Click, _
                                                        _panelTitleToolStripLabel.Click
        Try
            Me.Focus()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the first item of the first folder and runs the double-click handler, which raises
    ''' ShowItem for it. AddEvalItemToEvaluationExplorer adds a folder to the tree only after
    ''' putting an item in it.
    ''' </summary>
    Public Sub DoubleClickOnFirstEvaluationItem()
        If _treeview.Nodes.Count = 0 Then Return
        Dim folderNode As TreeNode = _treeview.Nodes(0)
        If folderNode Is Nothing Then Return
        Dim itemNode As TreeNode = folderNode.Nodes(0)
        If itemNode Is Nothing Then Return
        _treeview.SelectedNode = itemNode 'set focus
        _treeview_DoubleClick(Me, Nothing)
    End Sub

#End Region

#Region " pop up menu "

    ''' <summary>
    ''' The new entry is appended at the end of the menu and mapped to its class. A click on it then
    ''' raises CreateItem with that class name through PopUpMenuClickHandler.
    ''' </summary>
    Public Sub AddEvalItemToPopUpBaseMenu(ByVal displayText As String, _
                                          ByVal className As String)

        Dim eventHandler As New EventHandler(AddressOf Me.PopUpMenuClickHandler)
        Dim newMenuItem As MenuItem = AddItemToPopUpBaseMenu(displayText, eventHandler)

        _classNameVsMenu_Map.Add(newMenuItem, className)
    End Sub

    ''' <summary>
    ''' Item entries sit at the top of the menu in the order Edit..., Remove..., Rename..., then a
    ''' separator, above the creator entries. For an item, i walks that block, inserting missing
    ''' entries and dropping disallowed ones. Example: the menu holds only "Add X" and the item is
    ''' editable but not renamable. Edit... is inserted at 0, Remove... at 1, Rename... is skipped,
    ''' and "-" is inserted at 2, giving Edit..., Remove..., -, Add X.
    ''' </summary>
    Private Sub BuildDynamicPopUpMenu(ByVal menuTag As Object)
        Dim uiprop As EvaluationItemUIProperties

        Dim i As Integer = 0
        Dim appendSymbol As String = "..."

        Dim myMenuEntry As MenuItem

        If (Not menuTag Is Nothing) Then
            uiprop = CType(menuTag, EvaluationItemUIProperties)
            'Edit menu options
            If (((_popUpBaseMenu.MenuItems(i).Text <> popUpCustomMenuItems.Edit.ToString() + appendSymbol) _
                And uiprop.IsEditable)) Then
                myMenuEntry = New MenuItem(popUpCustomMenuItems.Edit.ToString() + appendSymbol, New EventHandler(AddressOf Me.PopUpMenuClickHandler))
                _popUpBaseMenu.MenuItems.Add(i, myMenuEntry)
                i = i + 1
            ElseIf ((_popUpBaseMenu.MenuItems(i).Text = popUpCustomMenuItems.Edit.ToString() + appendSymbol) _
                    And Not uiprop.IsEditable) Then
                _popUpBaseMenu.MenuItems.Remove(_popUpBaseMenu.MenuItems(i))
            ElseIf (_popUpBaseMenu.MenuItems(i).Text = popUpCustomMenuItems.Edit.ToString() + appendSymbol) Then
                i = i + 1
            End If
            'Remove menu options
            If ((_popUpBaseMenu.MenuItems(i).Text <> popUpCustomMenuItems.Remove.ToString() + appendSymbol)) Then
                myMenuEntry = New MenuItem(popUpCustomMenuItems.Remove.ToString() + appendSymbol, New EventHandler(AddressOf Me.PopUpMenuClickHandler))
                _popUpBaseMenu.MenuItems.Add(i, myMenuEntry)
            End If
            i = i + 1
            'Rename menu options
            If ((_popUpBaseMenu.MenuItems(i).Text <> popUpCustomMenuItems.Rename.ToString() + appendSymbol) _
                And uiprop.IsRenameAble) Then
                myMenuEntry = New MenuItem(popUpCustomMenuItems.Rename.ToString() + appendSymbol, New EventHandler(AddressOf Me.PopUpMenuClickHandler))
                _popUpBaseMenu.MenuItems.Add(i, myMenuEntry)
                i = i + 1
            ElseIf ((_popUpBaseMenu.MenuItems(i).Text = popUpCustomMenuItems.Rename.ToString() + appendSymbol) _
                    And Not uiprop.IsRenameAble) Then
                _popUpBaseMenu.MenuItems.Remove(_popUpBaseMenu.MenuItems(i))
            ElseIf (_popUpBaseMenu.MenuItems(i).Text = popUpCustomMenuItems.Rename.ToString() + appendSymbol) Then
                i = i + 1
            End If
            'add separator
            If (_popUpBaseMenu.MenuItems(i).Text <> "-") Then
                myMenuEntry = New MenuItem("-")
                _popUpBaseMenu.MenuItems.Add(i, myMenuEntry)
            End If
        Else
            ' Entries whose text does not start with "Add" are treated as item-specific and
            ' removed, so creator display texts need that prefix to stay in the menu.
            For Each mi As MenuItem In _popUpBaseMenu.MenuItems
                If Not (_popUpBaseMenu.MenuItems(i).Text.StartsWith("Add")) Then
                    _popUpBaseMenu.MenuItems.Remove(_popUpBaseMenu.MenuItems(i))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Each call appends the item's icon as a new image, even when the icon is the same as before.
    ''' The image list shrinks again only in ClearItemsFromEvaluationExplorer.
    ''' </summary>
    Public Sub AddEvalItemToEvaluationExplorer(ByVal theEvaluationItemUIProperties As EvaluationItemUIProperties, _
                    ByVal evaluationItem As EvaluationManagement.EvaluationItemBase, ByVal folder As TreeNode, ByVal shouldFolderBeExpanded As Boolean)
        Try


            _treeviewImageList.Images.Add(evaluationItem.Icon)
            ' The new icon is always last in the list, so its index is Count - 1.
            Dim imageListIndex As Integer = _treeviewImageList.Images.Count - 1

            Dim itemNode As New TreeNode
            itemNode.Text = evaluationItem.Name
            itemNode.ImageIndex = imageListIndex
            itemNode.SelectedImageIndex = imageListIndex
            itemNode.Tag = theEvaluationItemUIProperties

            folder.Nodes.Add(itemNode)

            'add folder to treeview if folder is not yet in the treeview
            If Not _treeview.Nodes.Contains(folder) Then
                ' Contains compares node objects, not text, so a second folder node with the same
                ' name becomes a separate top-level folder.
                _treeview.Nodes.Add(folder)
            End If

            'when evaluation explorer contents are reset then expand folder that where expanded before
            If _folderCollection.Contains(folder.Text) Then
                _treeview.Nodes(_treeview.Nodes.IndexOf(folder)).Expand()
                folder.ImageIndex = FOLDER_OPEN
                folder.SelectedImageIndex = FOLDER_OPEN
                _folderCollection.Remove(folder.Text)
            End If

            'when result data package is unpacked then display expanded folders
            If shouldFolderBeExpanded Then
                _treeview.Nodes(_treeview.Nodes.IndexOf(folder)).Expand()
                folder.ImageIndex = FOLDER_OPEN
                folder.SelectedImageIndex = FOLDER_OPEN
            End If

            ' Makes the next non-keyboard AfterSelect clear this flag instead of raising ShowItem.
            _newNode = True

            ' The buttons now reflect the item just added, even though the selection has not
            ' changed, until the next UpdateUI.
            _removeToolStripButton.Visible = True
            _removeDisabledToolStripButton.Visible = False
            _removeToolStripButton.Enabled = True

            ActivateEditButton(theEvaluationItemUIProperties)
            ActivatePinButtons()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub


    ''' <summary>
    ''' IsEditable chooses which twin is visible and also sets Enabled. The visible Edit button is
    ''' therefore enabled, and the disabled twin stays disabled.
    ''' </summary>
    Public Sub ActivateEditButton(ByVal theEvaluationItemUIProperties As EvaluationItemUIProperties)
        If theEvaluationItemUIProperties.IsEditable Then
            _editToolStripButton.Visible = True
            _editDisabledToolStripButton.Visible = False
            _editToolStripButton.Enabled = theEvaluationItemUIProperties.IsEditable
        Else
            _editToolStripButton.Visible = False
            _editDisabledToolStripButton.Visible = True
            _editDisabledToolStripButton.Enabled = theEvaluationItemUIProperties.IsEditable
        End If
    End Sub

    ''' <summary>
    ''' The Load handler disables the lock button, and adding the first item enables it again.
    ''' </summary>
    Private Sub ActivatePinButtons()
        If Not _lockButton.Enabled Then
            _lockButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Searches one level below each folder by node text. Nodes that are already selected are
    ''' skipped. Setting SelectedNode from code gives a non-keyboard AfterSelect, so this can raise
    ''' ShowItem unless _newNode is set. Only the Edit button is refreshed here.
    ''' </summary>
    Public Sub ActivateItemInEvaluationExplorer(ByVal name As String)
        For Each tn As TreeNode In Me._treeview.Nodes
            For Each n As TreeNode In tn.Nodes
                If n.Text = name _
                AndAlso tn.TreeView.SelectedNode IsNot n Then
                    tn.TreeView.SelectedNode = n
                    ActivateEditButton(CType(n.Tag, EvaluationItemUIProperties))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Remembers expanded folder names, drops every node, trims the image list and resets the
    ''' buttons. The popup menu and the class-name map are left unchanged.
    ''' </summary>
    Public Sub ClearItemsFromEvaluationExplorer()


        'when the evaluation explorer contents is cleared then save the name of the open folders
        For Each treeNode As TreeNode In _treeview.Nodes
            If treeNode.IsExpanded Then
                _folderCollection.Add(treeNode.Text, treeNode.Text)
            End If
        Next

        _treeview.Nodes.Clear()

        ' Removes images from the end until only the designer images and the blank remain.
        ' Example: with _noImageIndex = 2 and 7 images, indexes 6 to 3 are removed, leaving 3
        ' images.
        While _treeviewImageList.Images.Count > _noImageIndex + 1
            _treeviewImageList.Images.RemoveAt(_treeviewImageList.Images.Count - 1)
        End While

        _removeToolStripButton.Visible = False
        _removeDisabledToolStripButton.Visible = True
        _removeDisabledToolStripButton.Enabled = False

        _editToolStripButton.Visible = False
        _editDisabledToolStripButton.Visible = True
        _editDisabledToolStripButton.Enabled = False

    End Sub

#End Region

#Region " private methodes "

    ''' <summary>
    ''' Dispatches on the entry text. Edit and Remove read SelectedNode, while Rename reads
    ''' _mySelectedNode; after a right click in _treeview_MouseDown both refer to the clicked node.
    ''' Any other entry is treated as a creator entry.
    ''' </summary>
    Private Sub PopUpMenuClickHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim evalItemName As String
            Dim menuItem As MenuItem = CType(sender, MenuItem)
            Dim menuText As String = menuItem.Text
            If menuText = String.Concat(popUpCustomMenuItems.Edit.ToString(), "...") Then
                evalItemName = CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.EditItem, evalItemName, ""))
            ElseIf menuText = String.Concat(popUpCustomMenuItems.Rename.ToString(), "...") Then
                If Not _mySelectedNode.IsEditing Then
                    _mySelectedNode.BeginEdit()
                End If
            ElseIf menuText = String.Concat(popUpCustomMenuItems.Remove.ToString(), "...") Then
                evalItemName = CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.DeleteItem, evalItemName, ""))
            Else
                'Otherwise Execute Menu
                evalItemName = Me._classNameVsMenu_Map(menuItem).ToString()
                ' The value found in the map is a class name, which is passed on as the item to
                ' create.
                DoCreateItem(evalItemName)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' For CreateItem, the name slot of the args carries the class name.
    ''' </summary>
    Private Sub DoCreateItem(ByVal className As String)
        Dim e As New EvaluationExplorerEventArgs(EvaluationItemAction.CreateItem, className, "")
        RaiseEvent OnEvaluationItemAction(Me, e)
    End Sub

    ''' <summary>
    ''' MenuItems.Add appends at the end and returns the new entry, so callers can map it.
    ''' </summary>
    Private Function AddItemToPopUpBaseMenu(ByVal menuName As String, ByVal eventHandler As EventHandler) As MenuItem

        Dim newMenuItem As MenuItem = _popUpBaseMenu.MenuItems.Add(menuName, eventHandler)
        _customMenues.Add(newMenuItem)
        Return newMenuItem
    End Function

    ''' <summary>
    ''' Stops the tree from redrawing while the host adds many items. Each call must be paired with
    ''' EndUpdateTreeView.
    ''' </summary>
    Public Sub BeginUpdateTreeView()
        _treeview.BeginUpdate()
    End Sub

    Public Sub EndUpdateTreeView()
        _treeview.EndUpdate()
    End Sub

#End Region

#Region " Rename item "
    'method is called before the user is able to change the name of a treeview item
    'The method resets the old error property of the item and if its not renamable it cancels the process 
    Private Sub _treeview_BeforeLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles _treeview.BeforeLabelEdit

        Try

            ' The check uses e.Node: Mono's TreeView begins the edit of a click on the selected
            ' node in its own MouseDown handler, before _treeview_MouseDown sets _mySelectedNode.
            If e.Node.Tag Is Nothing OrElse Not CType(e.Node.Tag, EvaluationItemUIProperties).IsRenameAble Then
                ' Folders have no Tag and are always cancelled; items are cancelled when
                ' IsRenameAble is False.
                e.CancelEdit = True
                Return
            End If

            'rename is allowed so we store the old name
            _oldItemName = e.Node.Text
        Catch ex As Exception
            ' Errors here are shown as a stack-trace message box rather than through the shared
            ' exception dialog.
            MsgBox(ex.StackTrace, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    'the method is called after the user updates the item name; 
    'it checks if the new name is allowed and if it is not renames the item to the old name; otherwise displays the new name
    Private Sub _treeview_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles _treeview.AfterLabelEdit

        ' e.Label is Nothing when the edit ends without a new text. Otherwise the host validates
        ' the new name in its RenameItem handler. RaiseEvent calls handlers synchronously, so an
        ' exception thrown by the host arrives in the Catch blocks below.
        Try

            'Ask the evaluation manager if the name is vaild or not
            If e.Label Is Nothing Then Return

            RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.RenameItem, _oldItemName, e.Label))
            ' The Tag's name is updated only after the host handler returns without throwing, so
            ' later ShowItem, EditItem and DeleteItem events carry the new name.
            CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName = e.Label
            Return
        Catch ex As EvaluationManagementException
            If ex.Type = Global.Solrato.X100.Evaluation.EvaluationManagement.EvaluationManagementExceptionType.DuplicateItemName _
               Or ex.Type = Global.Solrato.X100.Evaluation.EvaluationManagement.EvaluationManagementExceptionType.EmptyItemName Then
                ' Duplicate or empty names cancel the edit, which puts the old text back in the
                ' node. Other management exception types return without cancelling.
                e.CancelEdit = True
            End If
            Return

        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.Exclamation)
            ' Any other error also cancels the edit, so the node keeps its old text.
            e.CancelEdit = True
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Arrow-key moves can change the selection after KeyDown has run, so KeyUp re-reads the
    ''' selection and refreshes the buttons.
    ''' </summary>
    Private Sub _treeview_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _treeview.KeyUp

        Try
            _mySelectedNode = _treeview.SelectedNode
            UpdateUI()


        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Mouse and programmatic selections of an item raise ShowItem; keyboard selections only
    ''' refresh the buttons through KeyUp. A set _newNode swallows one such selection and is then
    ''' cleared.
    ''' </summary>
    Private Sub _treeview_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _treeview.AfterSelect

        Try

            'fire only, when the user clicks on the item e.g. dont fire for keyboard movements
            If Not e.Action = System.Windows.Forms.TreeViewAction.ByKeyboard Then

                If Not _newNode Then
                    ' Folders have no Tag and open nothing.
                    If Not _treeview.SelectedNode.Tag Is Nothing Then
                        RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.ShowItem, CType(_treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
                    End If
                Else
                    _newNode = False
                End If
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try

    End Sub

#End Region

    'to hide the Panel if Eval Method module is opend
    Private Sub EvaluationExplorerPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lock button stays disabled until the first item is added or
        ' SetDefaultSettingsOfPanelUI runs.
        _hideButton.Visible = False
        _lockButton.Enabled = False
    End Sub

    ''' <summary>
    ''' The hide and lock buttons swap visibility, so each click brings back the other button.
    ''' </summary>
    Private Sub _hideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _hideButton.Click
        Try
            _hideButton.Visible = False
            _lockButton.Visible = True
            RaiseEvent OnLockStateAction(Me, True, False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _lockButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _lockButton.Click
        Try
            _hideButton.Visible = True
            _lockButton.Visible = False
            RaiseEvent OnLockStateAction(Me, False, False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _pinToolStrip_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pinToolStrip.MouseLeave
        Try
            ' GetChildAtPoint returns the direct child under the pointer, or Nothing. Moving onto
            ' the button strip or the right panel does not count as leaving the panel.
            Dim theControl As Control = Me.GetChildAtPoint( _
                                         Me.PointToClient(Cursor.Position))
            If Not theControl Is Me._editRemoveButtonToolStrip And Not theControl Is Me._rightPanel Then
                RaiseEvent OnPanelMouseLeave(Me)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _rightPanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rightPanel.MouseLeave
        Try
            ' Moving onto the button strip, the pin strip or the tree does not count as leaving
            ' the panel.
            Dim theControl As Control = Me.GetChildAtPoint(Me.PointToClient(Cursor.Position))
            If Not theControl Is Me._editRemoveButtonToolStrip And _
               Not theControl Is Me._pinToolStrip And _
               Not theControl Is Me._treeview Then

                RaiseEvent OnPanelMouseLeave(Me)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
End Class
