' Implements a side panel user control that holds a tree of folders and evaluation items plus a
' set of fixed toolbar buttons, and turns user actions into events for its host. The host fills
' the tree through AddFolder and AddEvalItemToEvaluationExplorer, registers creatable item classes
' with AddEvalItemToPopUpBaseMenu, and empties the tree with ClearItemsFromEvaluationExplorer.
' Each item node carries an EvaluationItemUIProperties in its Tag while folder nodes carry none,
' which is how the handlers tell the two apart. Mouse and key handlers record the clicked node in
' _mySelectedNode, rebuild the right-click menu and refresh the paired live/disabled Edit and
' Remove buttons. Item actions are reported through OnEvaluationItemAction with an
' EvaluationItemAction code, and the fixed buttons raise their own events.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports System.Drawing
Imports System.ComponentModel
Imports System.Linq
Imports Solrato.Framework

Partial Friend Class NavigationPanel
    Inherits UserControl

#Region " Class Members "

    ''' <summary>
    ''' Names of the per-item context menu entries. Each entry's text is the member name followed by
    ''' "...", and that text is how BuildDynamicPopUpMenu finds existing entries and how
    ''' PopUpMenuClickHandler decides what a click means.
    ''' </summary>
    Private Enum PopUpCustomMenuItems
        Edit
        Remove
        Rename
    End Enum

    ''' <summary>
    ''' Maps each creator menu entry added by AddEvalItemToPopUpBaseMenu to the class name it
    ''' creates. It is keyed by the menu item object, so PopUpMenuClickHandler can look up the class
    ''' from the sender, and UpdatePopUpMenu can find entries by class name.
    ''' </summary>
    Private ReadOnly _classNameVsMenuMap As New Dictionary(Of ToolStripItem, String)
    ''' <summary>
    ''' Texts of the folders that were expanded when ClearItemsFromEvaluationExplorer ran; key and
    ''' value are both the folder text. AddEvalItemToEvaluationExplorer re-expands a folder found
    ''' here and then removes its entry.
    ''' </summary>
    Private ReadOnly _folderCollection As New Dictionary(Of String, String)
    ''' <summary>
    ''' Records each separator and creator entry appended to the pop-up menu through this class.
    ''' </summary>
    Private ReadOnly _customMenus As New List(Of ToolStripItem)
    ''' <summary>
    ''' Label of the node at the start of a rename, captured in BeforeLabelEdit and reported as the
    ''' old name in the RenameItem event.
    ''' </summary>
    Private _oldItemName As String
    ''' <summary>
    ''' Node last clicked (set in MouseDown; Nothing after a click on empty space) or current at a
    ''' key press (set in KeyDown and KeyUp). It drives UpdateUserInterface and the Rename menu
    ''' action.
    ''' </summary>
    Private _mySelectedNode As TreeNode
    ''' <summary>
    ''' True while AddEvalItemToEvaluationExplorer runs, so that selection changes caused by adding
    ''' nodes do not raise ShowItem from AfterSelect.
    ''' </summary>
    Private _initializing As Boolean
    ''' <summary>
    ''' True between a right-button MouseDown and the matching MouseUp.
    ''' </summary>
    Private _rightMouseButtonDown As Boolean = False
    ''' <summary>
    ''' Maps item class names to their creator buttons. It is filled once in Init and used both to
    ''' address a button by class name and, searched by value, to find the class of a clicked
    ''' button.
    ''' </summary>
    Private _classNameToButtonMap As Dictionary(Of String, ToolsButton)
    ''' <summary>
    ''' Image count after Init, including the blank image added there. Per-item icons sit at indices
    ''' at or above this count and are trimmed back to it on clear.
    ''' </summary>
    Private _baseImageCount As Int32

    ''' <summary>
    ''' Image list positions used for expanded and collapsed folder nodes; _treeview_DoubleClick
    ''' uses the same values as the literals 0 and 1.
    ''' </summary>
    Private Const _FOLDER_OPEN As Int32 = 0
    Private Const _FOLDER_CLOSED As Int32 = 1

#End Region

    ''' <summary>
    ''' Designer setup runs before Init, because Init works on the designer-created controls and
    ''' image list.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Init()
    End Sub

    ''' <summary>
    ''' Puts the panel into its start state: the overlay hidden, nothing selected so Edit and Remove
    ''' show their disabled twins, the class-to-button map filled and button images set.
    ''' </summary>
    Private Sub Init()
        ' Goes through the Enabled property declared below, so this hides the overlay panel rather
        ' than changing Control.Enabled.
        Me.Enabled = True
        ' A blank 16x16 image is added before the base count is taken, so item icons are always
        ' appended after it.
        Me._treeviewImageList.Images.Add(New Bitmap(16, 16))
        _baseImageCount = Me._treeviewImageList.Images.Count
        ' Keeps the selected node highlighted while the tree does not have focus, for example
        ' while a toolbar button or the context menu is used.
        Me._treeview.HideSelection = False
        ' Edit and Remove each consist of a live button and a disabled twin; the code shows one of
        ' each pair and hides the other.
        Me._removeToolStripButton.Visible = False
        Me._editToolStripButton.Visible = False
        Me._removeDisabledToolStripButton.Visible = True
        Me._editDisabledToolStripButton.Visible = True
        Me._removeDisabledToolStripButton.Enabled = False
        Me._editDisabledToolStripButton.Enabled = False
        ' The overlay covers the whole control at its current size and is brought to the front, so
        ' when shown by Enabled = False it sits above every other child.
        Me._transparentPanel.SetBounds(0, 0, Me.Width, Me.Height)
        Me._transparentPanel.BringToFront()
        ' Keys are the class names the host passes to ButtonEnableState, ButtonImage and
        ' ButtonText, and ItemButton_Click searches this map by button to turn a click back into a
        ' key. The keyword table button is keyed as "N/A" and has its own click handler, so it is
        ' not reached through ItemButton_Click.
        _classNameToButtonMap = New Dictionary(Of String, ToolsButton) From
                {
                    {"Sensorgram", Me._sensorgramButton},
                    {"SolventCorrection", Me._solventCorrectionButton},
                    {"Plot", Me._qcPlotButton},
                    {"ResultPlot", Me._resultPlotButton},
                    {"KineticScreen", Me._kineticsButton},
                    {"AffinityScreen", Me._affinityButton},
                    {"AffinityInSolution", Me._affinityInSolutionButton},
                    {"CleanScreen", Me._cleanScreenButton},
                    {"BindingLevelScreen", Me._bindingLevelScreenButton},
                    {"Thermodynamics", Me._thermodynamicsButton},
                    {"ReportPointTable", Me._reportPointTableButton},
                    {"N/A", Me._keywordTableButton}
                }
        ' The two screening buttons share the same second caption line.
        _cleanScreenButton.SecondButtonText = "(Fragments)"
        _bindingLevelScreenButton.SecondButtonText = _cleanScreenButton.SecondButtonText

        ' The 48x48 icons are scaled to 32x32 bitmaps for the buttons. The open button gets no
        ' disabled image and is told not to draw its enabled image while disabled.
        _openButton.ButtonImage = CreateButtonImage(My.Resources.open_48x48)
        _openButton.AllowDrawEnabledImageWhenDisabled = False
        _appendButton.ButtonImage = CreateButtonImage(My.Resources.append_48x48)
        _appendButton.ButtonImageDisabled = CreateButtonImage(My.Resources.append_off_48x48)
        _keywordTableButton.ButtonImage = CreateButtonImage(My.Resources.keywordTable_48x48)
        _keywordTableButton.ButtonImageDisabled = CreateButtonImage(My.Resources.keywordTable_off_48x48)
    End Sub

    ''' <summary>
    ''' Builds a 32x32 version of the icon, using the nearest image size the icon holds, and
    ''' converts it to a bitmap.
    ''' </summary>
    Private Shared Function CreateButtonImage(ByVal icon As System.Drawing.Icon) As System.Drawing.Image
        Return New Icon(icon, 32, 32).ToBitmap
    End Function

    ''' <summary>
    ''' Declared on this class, so it hides Control.Enabled. Instead of disabling child controls,
    ''' False shows the overlay panel to block input and True hides it; the getter reports the
    ''' overlay's visibility inverted.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return Not _transparentPanel.Visible
        End Get
        Set(ByVal Value As Boolean)
            _transparentPanel.Visible = Not Value
        End Set
    End Property

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' WS_EX_COMPOSITED makes the window and its children paint bottom to top with double
            ' buffering, which reduces flicker when headers expand or buttons swap visibility.
            cp.ExStyle = cp.ExStyle Or &H2000000 'WS_EX_COMPOSITED
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Save and Print enablement is passed straight through to the buttons.
    ''' </summary>
    Friend Property SaveButtonEnabled() As Boolean
        Get
            Return Me._saveButton.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me._saveButton.Enabled = Value
        End Set
    End Property

    Friend Property PrintButtonEnabled() As Boolean
        Get
            Return Me._printButton.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me._printButton.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets the host pass a mouse-leave notice on to the pin tool strip.
    ''' </summary>
    Friend Sub CallOnMouseLeave()
        _pinToolStrip.CallOnMouseLeave()
    End Sub

    ''' <summary>
    ''' Appends a separator after the creator entries registered so far; calling it between
    ''' AddEvalItemToPopUpBaseMenu calls groups them.
    ''' </summary>
    Public Sub AddItemCreatorSeparator()
        Dim toolStripItem As New ToolStripSeparator
        _popUpBaseMenu.Items.Add(toolStripItem)
        _customMenus.Add(toolStripItem)
    End Sub

    ''' <summary>
    ''' Makes a folder node that is not yet in the tree. It has the closed-folder image and no Tag,
    ''' and AddEvalItemToEvaluationExplorer adds it to the tree together with its first item.
    ''' </summary>
    Public Function AddFolder(ByVal folderName As String) As TreeNode
        Dim myNode As New TreeNode
        myNode.ImageIndex = _FOLDER_CLOSED
        myNode.SelectedImageIndex = _FOLDER_CLOSED
        myNode.Text = folderName
        Return myNode
    End Function

    ''' <summary>
    ''' Syncs the Edit and Remove pairs with _mySelectedNode. A folder, empty space or no selection
    ''' shows both disabled twins; an item shows each live button only when its IsEditable or
    ''' IsRemovable flag is set.
    ''' </summary>
    Private Sub UpdateUserInterface()
        If _mySelectedNode Is Nothing OrElse _mySelectedNode.Tag Is Nothing Then
            Me._removeToolStripButton.Visible = False
            Me._removeDisabledToolStripButton.Visible = True
            Me._removeDisabledToolStripButton.Enabled = False
            Me._editToolStripButton.Visible = False
            Me._editDisabledToolStripButton.Visible = True
            Me._editDisabledToolStripButton.Enabled = False
        Else
            If (CType(_mySelectedNode.Tag, EvaluationItemUIProperties).IsEditable) Then
                Me._editToolStripButton.Visible = True
                Me._editDisabledToolStripButton.Visible = False
                Me._editToolStripButton.Enabled = True
            Else
                Me._editToolStripButton.Visible = False
                Me._editDisabledToolStripButton.Visible = True
                Me._editDisabledToolStripButton.Enabled = False
            End If

            If (CType(_mySelectedNode.Tag, EvaluationItemUIProperties).IsRemovable) Then
                Me._removeToolStripButton.Visible = True
                Me._removeDisabledToolStripButton.Visible = False
                Me._removeToolStripButton.Enabled = True
            Else
                Me._removeToolStripButton.Visible = False
                Me._removeDisabledToolStripButton.Visible = True
                Me._removeToolStripButton.Enabled = False
            End If
        End If
        ' Showing a button before its twin is hidden can push the last button into the overflow for a moment;
        ' Mono leaves it at its overflow bounds when it comes back, over the first button, until the next layout.
        Me._editRemoveButtonToolStrip.PerformLayout()
    End Sub

    ''' <summary>
    ''' With a class name, it sets Enabled on the first creator entry mapped to that class and
    ''' leaves the rest alone. Without one, it visits every entry against every item node one level
    ''' below the root folders: an entry whose class matches the node's ClassName takes that item's
    ''' AllowMultipleInstances, and the others take the enabled argument. With an empty tree nothing
    ''' changes.
    ''' </summary>
    Public Sub UpdatePopUpMenu(Optional ByVal className As String = "", Optional ByVal enabled As Boolean = True)
        Dim menuItem As ToolStripItem
        Dim selectedItemUIProperties As EvaluationItemUIProperties
        If className <> "" Then
            For Each kvp As KeyValuePair(Of ToolStripItem, String) In _classNameVsMenuMap
                If kvp.Value.ToString = className Then
                    menuItem = kvp.Key
                    menuItem.Enabled = enabled
                    Exit For
                End If
            Next
        Else
            For Each kvp As KeyValuePair(Of ToolStripItem, String) In _classNameVsMenuMap
                For Each folder As TreeNode In Me._treeview.Nodes
                    For Each treeNode As TreeNode In folder.Nodes
                        If Not treeNode.Tag Is Nothing Then
                            selectedItemUIProperties = CType(treeNode.Tag, EvaluationItemUIProperties)
                            menuItem = kvp.Key
                            If selectedItemUIProperties.ClassName = kvp.Value.ToString Then
                                menuItem.Enabled = selectedItemUIProperties.AllowMultipleInstances
                            Else
                                menuItem.Enabled = enabled
                            End If
                        End If
                    Next
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Open, Append and Keyword Table enablement maps straight onto their buttons; Append and
    ''' Keyword Table have disabled images set in Init.
    ''' </summary>
    Friend Property OpenEnabled() As Boolean
        Get
            Return Me._openButton.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me._openButton.Enabled = Value
        End Set
    End Property

    Friend Property AppendEnabled() As Boolean
        Get
            Return Me._appendButton.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me._appendButton.Enabled = Value
        End Set
    End Property

    Friend Property KeywordTableButtonEnabled() As Boolean
        Get
            Return Me._keywordTableButton.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me._keywordTableButton.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Enables or disables the creator button of a class. Unknown class names are ignored, as they
    ''' are in ButtonImage and ButtonText.
    ''' </summary>
    Public Sub ButtonEnableState(ByVal className As String, ByVal evalItemCreatorEnabled As Boolean)
        Dim button As ToolsButton = Nothing
        If _classNameToButtonMap.TryGetValue(className, button) Then
            button.Enabled = evalItemCreatorEnabled
        End If

    End Sub

    Public Sub ButtonImage(className As String, image As Image)
        Dim button As ToolsButton = Nothing
        If _classNameToButtonMap.TryGetValue(className, button) Then
            button.ButtonImage = image
        End If
    End Sub

    Public Sub ButtonText(className As String, text As String)
        Dim button As ToolsButton = Nothing
        If _classNameToButtonMap.TryGetValue(className, button) Then
            button.ButtonText = text
        End If
    End Sub

    ''' <summary>
    ''' Selects the first item of the first folder and runs the double-click handler on it, which
    ''' refreshes the buttons and raises ShowItem for that item. With an empty tree it does nothing.
    ''' </summary>
    Public Sub DoubleClickOnFirstEvaluationItem()
        If Me._treeview.Nodes.Count <> 0 Then
            Dim folderNode As TreeNode = Me._treeview.Nodes(0)
            If folderNode IsNot Nothing Then
                Dim evalItemNode As TreeNode = folderNode.Nodes(0)
                If evalItemNode IsNot Nothing Then
                    Me._treeview.SelectedNode = evalItemNode
                    ' The handler is called directly, with Nothing for the EventArgs it does not
                    ' read.
                    Me._treeview_DoubleClick(Me, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a creator entry whose click raises CreateItem for className. The new entry object
    ''' becomes the key in _classNameVsMenuMap, so several entries may map to the same class.
    ''' </summary>
    Public Sub AddEvalItemToPopUpBaseMenu(ByVal displayText As String, ByVal className As String, _
    ByVal image As System.Drawing.Image)
        Dim handler As New EventHandler(AddressOf PopUpMenuClickHandler)
        Dim item As ToolStripItem = AddItemToPopUpBaseMenu(displayText, image, handler)
        _classNameVsMenuMap.Add(item, className)
    End Sub

    '
    ' Dynamically build a context sensitive pop-up menu based
    ' on the type of treenode clicked
    '
    Private Sub BuildDynamicPopUpMenu(ByVal menuTag As Object)
        ' For an item, the top of the menu is kept in the order Edit, Remove, Rename, separator,
        ' followed by the creator entries. Each step looks at the entry at index: it inserts its
        ' entry if the item allows the action and the entry is missing, removes it if present but
        ' not allowed, or steps past it. Example: with menu [Edit, separator, Add A] and an item
        ' that is removable but not editable, Edit is removed, Remove is inserted at 0, index 1
        ' then points to the separator, and the separator stays visible because 1 > 0.
        Dim index As Int32 = 0 'Take this int outside the loop.  Using index between if statements.
        If Not menuTag Is Nothing Then
            Dim uiProps As EvaluationItemUIProperties = CType(menuTag, EvaluationItemUIProperties)

            ' the second condition of the If statement takes into the consideration that
            ' the evaluation item edit dialog has been disabled for all Evaluation items.
            If Not _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Edit.ToString & "..." And uiProps.IsEditable Then
                Dim editMenuItem As New ToolStripMenuItem(PopUpCustomMenuItems.Edit.ToString & "...", My.Resources.editEval.ToBitmap, New EventHandler(AddressOf PopUpMenuClickHandler))
                _popUpBaseMenu.Items.Insert(index, editMenuItem)
                index += 1
            ElseIf _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Edit.ToString & "..." And Not uiProps.IsEditable Then
                ' Removing leaves index unchanged, so the next step looks at the entry that moved
                ' into this slot.
                _popUpBaseMenu.Items.Remove(_popUpBaseMenu.Items(index))
            ElseIf _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Edit.ToString & "..." Then
                index += 1
            End If

            If Not _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Remove.ToString & "..." And uiProps.IsRemovable Then
                Dim removeMenuItem As New ToolStripMenuItem(PopUpCustomMenuItems.Remove.ToString & "...", My.Resources.Remove.ToBitmap, New EventHandler(AddressOf PopUpMenuClickHandler))
                _popUpBaseMenu.Items.Insert(index, removeMenuItem)
                index += 1
            ElseIf _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Remove.ToString & "..." And Not uiProps.IsRemovable Then
                _popUpBaseMenu.Items.Remove(_popUpBaseMenu.Items(index))
            ElseIf _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Remove.ToString & "..." Then
                index += 1
            End If

            If Not _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Rename.ToString & "..." And uiProps.IsRenameAble Then
                Dim renameMenuItem As New ToolStripMenuItem(PopUpCustomMenuItems.Rename.ToString & "...", My.Resources.Rename, New EventHandler(AddressOf PopUpMenuClickHandler))
                _popUpBaseMenu.Items.Insert(index, renameMenuItem)
                index += 1
            ElseIf _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Rename.ToString & "..." And Not uiProps.IsRenameAble Then
                _popUpBaseMenu.Items.Remove(_popUpBaseMenu.Items(index))
            ElseIf _popUpBaseMenu.Items(index).Text = PopUpCustomMenuItems.Rename.ToString & "..." Then
                index += 1
            End If

            ' Ensures a separator divides the item actions from the creator entries. It is hidden
            ' when no action was kept (index 0), so the menu does not open with a separator.
            If (Not TypeOf _popUpBaseMenu.Items(index) Is ToolStripSeparator) Then
                _popUpBaseMenu.Items.Insert(index, New ToolStripSeparator)
            End If
            _popUpBaseMenu.Items(index).Visible = index > 0
        Else
            ' For a folder or empty space, it walks from the end so that RemoveAt does not shift
            ' entries not yet visited. Every entry whose text does not start with "Add" and that
            ' is not a separator is dropped.
            index = _popUpBaseMenu.Items.Count - 1
            'Remove all Evaluation Item actions except for the "Add.." Actions
            While index >= 0
                Dim item As ToolStripItem = _popUpBaseMenu.Items(index)
                If Not item.Text.StartsWith("Add") AndAlso Not TypeOf (item) Is ToolStripSeparator Then
                    _popUpBaseMenu.Items.RemoveAt(index)
                End If
                index -= 1
            End While
            'Now, remove the separators if there are any
            If _popUpBaseMenu.Items.Count > 0 AndAlso _
                TypeOf (_popUpBaseMenu.Items(0)) Is ToolStripSeparator Then
                ' Only a separator left at the very top is dropped; separators further down, such
                ' as those from AddItemCreatorSeparator, remain.
                _popUpBaseMenu.Items.RemoveAt(0)
            End If
        End If
    End Sub

    Public Sub AddEvalItemToEvaluationExplorer(ByVal uiProperties As EvaluationItemUIProperties, _
        ByVal evaluationItem As EvaluationItemBase, ByVal folder As TreeNode, _
        ByVal shouldFolderBeExpanded As Boolean)

        ' _initializing is set for the whole call and cleared in Finally even on error, so
        ' AfterSelect raises no ShowItem while the node is added. Any exception is shown in the
        ' shared dialog instead of reaching the caller.
        Try
            _initializing = True
            ' create new node, supply defaulted text, tag obj and image references      
            Using itemIcon As System.Drawing.Icon = evaluationItem.Icon
                ' Each item's icon is appended to the end of the image list, and the node points
                ' at that new last index. The Using disposes the Icon obtained from the item once
                ' it has been added.
                Me._treeviewImageList.Images.Add(itemIcon)
            End Using
            ' Example: if Init left 3 images, the first item added gets index 3 and the next gets
            ' 4; ClearItemsFromEvaluationExplorer later removes both.
            Dim lastImageIndex As Int32 = Me._treeviewImageList.Images.Count - 1

            Dim newNode As New TreeNode
            newNode.Text = evaluationItem.Name
            newNode.ImageIndex = lastImageIndex
            newNode.SelectedImageIndex = lastImageIndex
            newNode.Tag = uiProperties
            ' The folder is put into the tree only once, with its first item; later items go into
            ' the same node object.
            folder.Nodes.Add(newNode) 'add new evalItem to folder

            If Not Me._treeview.Nodes.Contains(folder) Then
                Me._treeview.Nodes.Add(folder)
            End If

            ' A folder that was expanded before the last clear is expanded again and its name is
            ' forgotten, so only the first refill after a clear restores it.
            If _folderCollection.ContainsKey(folder.Text) Then
                Me._treeview.Nodes.Item(Me._treeview.Nodes.IndexOf(folder)).Expand()
                ' Reset folder state image to expanded folder.
                folder.ImageIndex = _FOLDER_OPEN
                folder.SelectedImageIndex = _FOLDER_OPEN
                _folderCollection.Remove(folder.Text)
            End If

            ' The caller can also ask for expansion; either path switches the folder to the open
            ' image, since ImageIndex does not follow expansion on its own.
            If (shouldFolderBeExpanded) Then
                Me._treeview.Nodes.Item(Me._treeview.Nodes.IndexOf(folder)).Expand()
                ' Reset folder state image to expanded folder.
                folder.ImageIndex = _FOLDER_OPEN
                folder.SelectedImageIndex = _FOLDER_OPEN
            End If

            ' this silly switch is based on requirements defined in
            ' the EvaluationItemUIProperties and EItemUIProperties classes
            Me._removeToolStripButton.Visible = True
            Me._removeDisabledToolStripButton.Visible = False
            Me._removeToolStripButton.Enabled = True
            ' The button pairs end up set from the newly added item's flags, not from the selected
            ' node.
            Me.ActivateEditButton(uiProperties)
            Me.ActivateRemoveButton(uiProperties)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        Finally
            _initializing = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the live Edit button for an editable item and the disabled twin otherwise.
    ''' </summary>
    Public Sub ActivateEditButton(ByVal uiProperties As EvaluationItemUIProperties)
        If uiProperties.IsEditable Then
            Me._editToolStripButton.Visible = True
            Me._editDisabledToolStripButton.Visible = False
            Me._editToolStripButton.Enabled = uiProperties.IsEditable
        Else
            Me._editToolStripButton.Visible = False
            Me._editDisabledToolStripButton.Visible = True
            Me._editDisabledToolStripButton.Enabled = uiProperties.IsEditable
        End If
    End Sub

    ''' <summary>
    ''' Same switch as ActivateEditButton for the Remove pair, followed by a layout pass of the
    ''' strip.
    ''' </summary>
    Public Sub ActivateRemoveButton(ByVal uiProperties As EvaluationItemUIProperties)
        If uiProperties.IsRemovable Then
            Me._removeToolStripButton.Visible = True
            Me._removeDisabledToolStripButton.Visible = False
            Me._removeToolStripButton.Enabled = uiProperties.IsRemovable
        Else
            Me._removeToolStripButton.Visible = False
            Me._removeDisabledToolStripButton.Visible = True
            Me._removeDisabledToolStripButton.Enabled = uiProperties.IsRemovable
        End If
        ' See UpdateUserInterface.
        Me._editRemoveButtonToolStrip.PerformLayout()
    End Sub

    ''' <summary>
    ''' Selects each item node whose text equals name, searching one level below the root folders,
    ''' and sets the button pairs from its flags. If several items share the name, the last one
    ''' found stays selected; if none matches, nothing changes.
    ''' </summary>
    Public Sub ActivateItemInEvaluationExplorer(ByVal name As String)
        ' find item and activate
        For Each folderNode As TreeNode In Me._treeview.Nodes
            For Each item As TreeNode In folderNode.Nodes
                If item.Text = name Then
                    ' Assigns only when different, so an item that is already selected is left as
                    ' it is.
                    If folderNode.TreeView.SelectedNode IsNot item Then
                        folderNode.TreeView.SelectedNode = item
                    End If
                    Me.ActivateEditButton(CType(item.Tag, EvaluationItemUIProperties))
                    Me.ActivateRemoveButton(CType(item.Tag, EvaluationItemUIProperties))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the text of the selected node only if it is an item one level below a root folder. A
    ''' selected folder or no selection gives Nothing.
    ''' </summary>
    Public Function ActiveItemNameInEvaluationExplorer() As String
        For Each folderNode As TreeNode In _treeview.Nodes
            For Each item As TreeNode In folderNode.Nodes
                If folderNode.TreeView.SelectedNode Is item Then
                    Return item.Text
                End If
            Next
        Next
        Return Nothing ' No Evaluation item found.
    End Function

    ''' <summary>
    ''' Remembers the expanded folders by text, empties the tree, trims the image list back to
    ''' _baseImageCount and resets Edit and Remove to their disabled twins. The pop-up menu is left
    ''' unchanged.
    ''' </summary>
    Public Sub ClearItemsFromEvaluationExplorer()
        For Each node As TreeNode In _treeview.Nodes
            If node.IsExpanded Then
                _folderCollection.Add(node.Text, node.Text)
            End If
        Next
        Me._treeview.Nodes.Clear()
        ' Removes from the end, so the images present after Init stay. Example: with a base of 3
        ' and 5 images, indices 4 and then 3 are removed.
        While Me._treeviewImageList.Images.Count > _baseImageCount
            Me._treeviewImageList.Images.RemoveAt(Me._treeviewImageList.Images.Count - 1)
        End While

        ' activate only the add buttons
        Me._removeToolStripButton.Visible = False
        Me._removeDisabledToolStripButton.Visible = True
        Me._removeDisabledToolStripButton.Enabled = False
        Me._editToolStripButton.Visible = False
        Me._editDisabledToolStripButton.Visible = True
        Me._editDisabledToolStripButton.Enabled = False

    End Sub

    ' This handler is used to handle the dynamically created menu items added to the 
    ' popUpBaseMenu. Each menu item has this handler set as the eventHandler.
    Private Sub PopUpMenuClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clicked entry's text selects the action. Edit and Remove raise events for the
        ' selected node's item, Rename starts label editing on _mySelectedNode, and any other text
        ' is looked up in _classNameVsMenuMap as a creator entry; an entry that is not in the map
        ' throws KeyNotFoundException, which the Catch shows.
        Try
            Dim myBaseMenuItem As ToolStripItem
            myBaseMenuItem = CType(sender, ToolStripItem)
            Dim sTmp As String = myBaseMenuItem.Text
            If sTmp = PopUpCustomMenuItems.Edit.ToString & "..." Then
                ' Edit and Remove read the tree's SelectedNode, which the right-button MouseDown
                ' set to the clicked node before the menu opened.
                Dim editedEvalItemName As String = CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.EditItem, editedEvalItemName, ""))
            ElseIf sTmp = PopUpCustomMenuItems.Rename.ToString & "..." Then
                ' BeginEdit triggers BeforeLabelEdit, which cancels the edit for folders and for
                ' items that are not renameable.
                If Not _mySelectedNode.IsEditing Then
                    _mySelectedNode.BeginEdit()
                End If
            ElseIf sTmp = PopUpCustomMenuItems.Remove.ToString & "..." Then
                Dim evalItemName As String = CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.DeleteItem, evalItemName, ""))
            Else
                ' create an evaluation item
                Dim className As String = _classNameVsMenuMap(myBaseMenuItem).ToString
                DoCreateItem(className)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The class name travels in the name slot of the event args for CreateItem.
    ''' </summary>
    Private Sub DoCreateItem(ByVal className As String)
        Dim args As New EvaluationExplorerEventArgs(EvaluationItemAction.CreateItem, className, "")
        RaiseEvent OnEvaluationItemAction(Me, args)
    End Sub

    Private Function AddItemToPopUpBaseMenu(ByVal menuName As String, ByVal menuImage As Image, _
        ByVal eventHandler As EventHandler) As ToolStripItem
        ' This Add overload attaches the click handler; the returned item is also recorded in
        ' _customMenus.
        Dim item As ToolStripItem = _popUpBaseMenu.Items.Add(menuName, menuImage, eventHandler)
        _customMenus.Add(item)
        Return item
    End Function

    ''' <summary>
    ''' Lets the host add many items between BeginUpdate and EndUpdate so the tree repaints once;
    ''' the two calls must be paired.
    ''' </summary>
    Public Sub BeginUpdateTreeView()
        Me._treeview.BeginUpdate()
    End Sub

    Public Sub EndUpdateTreeView()
        Me._treeview.EndUpdate()
    End Sub

    Private Sub _treeview_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles _treeview.BeforeLabelEdit
        Try
            ' The check uses e.Node: Mono's TreeView begins the edit of a click on the selected
            ' node in its own MouseDown handler, before _treeview_MouseDown sets _mySelectedNode.
            If e.Node.Tag Is Nothing OrElse Not _
            CType(e.Node.Tag, EvaluationItemUIProperties).IsRenameAble Then
                ' Cancelling here keeps folders and non-renameable items out of edit mode, whether
                ' the edit was started by F2, the Rename entry or a click.
                e.CancelEdit = True
            Else
                ' Kept for AfterLabelEdit, which reports it as the name being renamed from.
                _oldItemName = e.Node.Text
            End If
        Catch ex As Exception
            ' Errors here are shown as a stack trace in a message box, not in the shared exception
            ' dialog.
            MsgBox(ex.StackTrace.ToString(), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub _treeview_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles _treeview.AfterLabelEdit
        Try
            ' A Nothing label means the edit was cancelled, so no rename is raised.
            If e.Label Is Nothing Then
                Return
            End If
            ' The host handles the rename inside this call. If a handler throws, the Tag keeps the
            ' old name and the edit is cancelled so the node keeps its old text; an invalid or
            ' already used name is rejected without a message, while any other
            ' EvaluationManagementException is shown first.
            RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.RenameItem, _
                _oldItemName, e.Label))
            ' The item name in the Tag changes only after the host accepted the rename, so later
            ' events carry the new name.
            CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName = e.Label
        Catch ex As EvaluationManagementException
            If ex.Type = EvaluationManagementExceptionType.InvalidEvaluationItemName _
            Or ex.Type = EvaluationManagementExceptionType.EvaluationItemNameAllreadyExists Then
                e.CancelEdit = True
            Else
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
                e.CancelEdit = True
            End If
        Catch ex As Exception
            MsgBox(ex.StackTrace.ToString(), MsgBoxStyle.Exclamation)
            e.CancelEdit = True
        End Try
    End Sub

    Private Sub _treeview_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _treeview.KeyUp
        Try
            ' On key release the panel records the node now selected and refreshes the buttons; it
            ' raises no ShowItem, which for the keyboard comes only from Enter in KeyDown.
            _mySelectedNode = _treeview.SelectedNode
            Me.UpdateUserInterface()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ' Set the selected eval item in the workshop when a treenode is selected
    ' in the evaluation explorer AFTER the _mySelectedNode is set during 
    ' _treeview_MouseDown; the _rightMouseButtonDown field should prevent
    ' excess triggering of this handler (when user presses the right mouse
    ' button) as the _mySelectNode is permissibly reset in the MouseDown
    ' method
    Private Sub _treeview_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _treeview.AfterSelect
        Try
            ' ShowItem is raised for a selection change only when the change did not come from the
            ' keyboard, no right button is held, no item is being added and the node is an item.
            If e.Action <> TreeViewAction.ByKeyboard AndAlso Not _rightMouseButtonDown AndAlso Not _initializing AndAlso Not Me._treeview.SelectedNode.Tag Is Nothing Then
                RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.ShowItem, CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _treeview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _treeview.DoubleClick
        Try
            ' A node with children gets the open or closed folder image to match its expansion
            ' state, then the buttons are refreshed and ShowItem is raised for an item. Any
            ' exception, including one from a double click with nothing selected, is ignored here.
            If Me._treeview.SelectedNode.GetNodeCount(False) > 0 Then
                If Me._treeview.SelectedNode.IsExpanded Then
                    Me._treeview.SelectedNode.ImageIndex = 0
                    Me._treeview.SelectedNode.SelectedImageIndex = 0
                Else
                    Me._treeview.SelectedNode.ImageIndex = 1
                    Me._treeview.SelectedNode.SelectedImageIndex = 1
                End If
            End If

            Me.UpdateUserInterface()
            If Not Me._treeview.SelectedNode.Tag Is Nothing Then
                RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.ShowItem, CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub _treeview_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _treeview.MouseDown
        Try
            ' The selected node is established when the mouse is clicked
            _mySelectedNode = _treeview.GetNodeAt(e.X, e.Y)
            ' A right click selects the node under the pointer, or clears the selection on empty
            ' space, and rebuilds the context menu before it opens: folders and empty space get
            ' the creator entries only, and items also get their allowed actions.
            If (e.Button = MouseButtons.Right) Then
                _rightMouseButtonDown = True
                'If a right click selects a treenode, make sure to select it
                Me._treeview.SelectedNode = Me._treeview.GetNodeAt(e.X, e.Y)

                If _mySelectedNode Is Nothing Then
                    BuildDynamicPopUpMenu(Nothing)
                    Me._treeview.ContextMenuStrip = Me._popUpBaseMenu
                    Return
                Else
                    If _mySelectedNode.Tag Is Nothing Then
                        BuildDynamicPopUpMenu(Nothing)
                        Me._treeview.ContextMenuStrip = Me._popUpBaseMenu
                    Else
                        ' ensure the contextMenuStrip popUpBaseMenu is set before generating the
                        ' PopUpMenu
                        BuildDynamicPopUpMenu(_mySelectedNode.Tag)
                        Me._treeview.ContextMenuStrip = Me._popUpBaseMenu
                    End If
                End If
            End If

            Me.UpdateUserInterface()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _treeview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _treeview.MouseUp
        ' reset the field _rightMouseButtonDown to false when user releases 
        ' the right mouse button
        Try
            If e.Button = MouseButtons.Right Then
                _rightMouseButtonDown = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _treeview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _treeview.KeyDown
        Try
            ' Buttons are refreshed for the node selected before the key takes effect; KeyUp
            ' refreshes them again after the selection has moved.
            _mySelectedNode = Me._treeview.SelectedNode

            If (Me._treeview.SelectedNode Is Nothing) Then
                Return
            Else
                Me.UpdateUserInterface()
                ' Delete raises DeleteItem for an item and does nothing for a folder.
                If (e.KeyData = Keys.Delete) Then
                    If (Not Me._treeview.SelectedNode.Tag Is Nothing) Then
                        Dim evalItemName As String = CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                        RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.DeleteItem, evalItemName, ""))
                    End If
                ElseIf (e.KeyData = Keys.Enter) Then
                    ' Enter on a node with children toggles it and sets the matching folder image;
                    ' Enter on an item raises ShowItem.
                    If (_treeview.SelectedNode.GetNodeCount(False) > 0) Then
                        'Toggle the tree expand collapse.
                        Me._treeview.SelectedNode.Toggle()
                        'Set up correct image.
                        If (Me._treeview.SelectedNode.IsExpanded) Then
                            Me._treeview.SelectedNode.ImageIndex = _FOLDER_OPEN
                            Me._treeview.SelectedNode.SelectedImageIndex = _FOLDER_OPEN
                        Else
                            Me._treeview.SelectedNode.ImageIndex = _FOLDER_CLOSED
                            Me._treeview.SelectedNode.SelectedImageIndex = _FOLDER_CLOSED
                        End If

                    End If
                    'Put item on tool strip
                    If (Not Me._treeview.SelectedNode.Tag Is Nothing) Then
                        RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.ShowItem, CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName, ""))
                    End If
                ElseIf (e.KeyData = Keys.F2) Then
                    ' F2 starts a rename; BeforeLabelEdit decides whether it is allowed.
                    If (Not Me._treeview.SelectedNode.IsEditing) Then ' Begin edit here on F2
                        Me._treeview.SelectedNode.BeginEdit()
                    End If
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try

    End Sub

    Private Sub _editToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _editToolStripButton.Click
        Try
            If Me._treeview.SelectedNode Is Nothing Then
                Return
            Else
                ' selected node may be a folder OR an evaluation item
                If Me._treeview.SelectedNode.Tag Is Nothing Then
                    ' we are dealing with a folder; do nothing
                    Return
                Else
                    Dim evalItemName As String = CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                    ' The item name comes from the Tag, which AfterLabelEdit keeps current after
                    ' renames.
                    RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.EditItem, evalItemName, ""))
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _removeToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _removeToolStripButton.Click
        Try

            If Me._treeview.SelectedNode Is Nothing Then
                Return
            Else
                ' selected node may be a folder OR an evaluation item
                If Me._treeview.SelectedNode.Tag Is Nothing Then
                    ' we are dealing with a folder; do nothing
                    Return
                Else
                    Dim evalItemName As String = CType(Me._treeview.SelectedNode.Tag, EvaluationItemUIProperties).EvaluationItemName
                    RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.DeleteItem, evalItemName, ""))
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _panelTitleToolStripLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pinToolStrip.Click
        Try
            ' give the entire panel focus on click
            Me.Focus()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try

    End Sub

    Private Sub _collapseAllButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _collapseAllButton.Click
        Try
            ' All four section headers collapse with layout suspended, so the panel lays out once
            ' after the last change; the inner Finally resumes layout even if a header throws.
            Me.SuspendLayout()
            Try
                _dataHeader.Expanded = False
                _inspectionHeader.Expanded = False
                _evaluationHeader.Expanded = False
                _explorerHeader.Expanded = False
            Finally
                Me.ResumeLayout()
            End Try
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Protected Overrides Sub OnLayout(ByVal e As System.Windows.Forms.LayoutEventArgs)
        ' The base layout runs first so the positions read below are current.
        MyBase.OnLayout(e)
        Try
            ' The Collapse All button appears only when the explorer panel's top plus the explorer
            ' header's bottom exceeds the control's height. Example: a top of 300, a bottom of 40
            ' and a height of 320 give 340 > 320, so the button shows.
            _collapseAllButton.Visible = (_explorerPanel.Top + _explorerHeader.Bottom > Me.Height)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _openButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _openButton.Click
        Try
            ' The fixed buttons forward clicks as events with no data; an exception from a handler
            ' is caught here and shown in the shared dialog.
            RaiseEvent OpenClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _appendButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _appendButton.Click
        Try
            RaiseEvent AppendClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try

    End Sub

    Private Sub _keywordTableButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _keywordTableButton.Click
        Try
            RaiseEvent KeywordTableButtonClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ' This handler is for all toolstrip items except open, append, keywordtable, save, print, and remove.
    ' Their event handlers are working fine and avoiding the FxCop guideline about adding new message to exiting
    ' messages.
    Private Sub ItemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles _sensorgramButton.Click, _solventCorrectionButton.Click, _qcPlotButton.Click, _
            _reportPointTableButton.Click, _thermodynamicsButton.Click, _bindingLevelScreenButton.Click, _
            _cleanScreenButton.Click, _affinityInSolutionButton.Click, _affinityButton.Click, _
            _kineticsButton.Click, _resultPlotButton.Click
        Try
            ' Finds the class name by searching the map for the entry whose button is the sender,
            ' by reference. First throws if the sender is not in the map, and the Catch shows that
            ' as an error.
            Dim classNameKvp As KeyValuePair(Of String, ToolsButton) = _classNameToButtonMap.First(Function(p) p.Value Is sender)
            Dim className As String = classNameKvp.Key
            RaiseEvent ItemButtonClick(Me, New ItemEventArgs(className))
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _minimizeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _minimizeButton.Click
        Try
            ' Unlike the other events, this one is raised with the containing form as sender, not
            ' the panel.
            RaiseEvent MinimizeButtonClick(Me.FindForm, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _saveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _saveButton.Click
        Try
            RaiseEvent SaveButtonClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _printButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _printButton.Click
        Try
            RaiseEvent PrintButtonClick(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Carries every tree and menu action with the affected name. For RenameItem the third argument
    ''' is the new label, for CreateItem the name is a class name, and in every other case the third
    ''' argument is empty.
    ''' </summary>
    Friend Event OnEvaluationItemAction(ByVal sender As Object, ByVal e As EvaluationExplorerEventArgs)

    ''' <summary>
    ''' Raised with the class name of a clicked creator button.
    ''' </summary>
    Friend Event ItemButtonClick As EventHandler(Of ItemEventArgs)

    Friend Event KeywordTableButtonClick As EventHandler

    Friend Event OpenClick As EventHandler
    Friend Event AppendClick As EventHandler

    Friend Event MinimizeButtonClick As EventHandler
    Friend Event SaveButtonClick As EventHandler
    Friend Event PrintButtonClick As EventHandler
End Class
