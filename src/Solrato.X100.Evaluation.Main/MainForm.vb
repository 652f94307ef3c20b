' Runs the main MDI window of the evaluation application. It opens, appends, saves and closes
' evaluation data from files or the database through _evaluationManager, and builds the "Add ..."
' menus and toolbar buttons from the manager's item creators. It rebuilds the explorer tree
' whenever the manager reports item changes, prints and exports, and sizes itself beside a help
' navigator window. MainForm_Load must create _evaluationManager before InitializeEvaluationMenu
' and UpdateUI run, because both read its creators. The menu map, the UI-properties table and the
' two icon-index tables are filled together during menu setup, then read later to enable or
' disable creation entries, and most dialog handlers end by calling MainForm_MdiChildActivate so
' the help navigator follows the active window.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Reflection
Imports System.Collections.Specialized

Imports Solrato.Framework.ErrorHandling
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.X100.ProjectManagement
Imports Solrato.X100.HelpNavigator

#End Region

''' <summary>
''' Summary description for MainForm.
''' </summary>
Public Class MainForm

#Region "Constant definitions"
    'Import of Kinetics And Affinity Module
    Private Const _KINETICS_AFFINITY_ASSEMBLY_NAME As String = "Solrato.X100.Evaluation.KineticsAffinity.dll"
    ''' <summary>
    ''' ModelMenu_Click creates this type by reflection from the assembly named above, calling its
    ''' public constructor with this form and a model type string.
    ''' </summary>
    Private Const _KINETICS_AFFINITY_MODEL_ADMINISTRATION_CLASS As String = "Solrato.X100.Evaluation.KineticsAffinity.ModelAdministration"

    ''' <summary>
    ''' These are the positions of the designer-made Open, Save and Print buttons in
    ''' _toolStrip.Items. UpdateUI addresses the buttons by these indexes, so creator buttons are
    ''' only ever appended after them. Index 2 is not addressed here.
    ''' </summary>
    Private Const _TOOLBAR_BUTTON_OPEN As Integer = 0       'Items must start with index=0
    Private Const _TOOLBAR_BUTTON_SAVE As Integer = 1
    Private Const _TOOLBAR_BUTTON_PRINT As Integer = 3
#End Region

#Region "Member definitions"
    ''' <summary>
    ''' Created in MainForm_Load. Nearly every handler dereferences it, so it must be set before any
    ''' menu or toolbar action can fire. Its events drive the explorer and status-bar refreshes
    ''' further down.
    ''' </summary>
    Private WithEvents _evaluationManager As EvaluationManager
    Private WithEvents _projectManager As ProjectManager

    ''' <summary>
    ''' Maps each "Add ..." ToolStripItem to the class name of the creator it starts.
    ''' AddEvaluationItem_Click and EvaluationPopUpMenuEnableState look items up here, so every
    ''' top-level entry of the evaluation pop-up menu needs an entry in this map.
    ''' </summary>
    Private _itemCreator_MenuMap As Hashtable  'Mapping between _mainMenu and _evalItemCreators
    ''' <summary>
    ''' Holds the recent database items shown in the four recent-file menu items; the click handlers
    ''' read positions 0 to 3.
    ''' </summary>
    Private _recentFileList As RecentFileList

    Private WithEvents _reportManager As ReportManager
    ''' <summary>
    ''' Keyed by display name or item name. InitializeEvaluationMenu fills it with creator entries;
    ''' EvaluationItemChanged clears it and refills it with one entry per existing evaluation item.
    ''' UpdateMenuesAndToolbarButtonsUIEnableState reads whatever it holds at that moment.
    ''' </summary>
    Private _evaluationItemUIPropertiesCollection As New Hashtable()
    'filling of _toolbarIconImageTable and _ToolbarImageList has to be synchron
    Private _toolbarIconImageTable As New Hashtable()
    ''' <summary>
    ''' Maps a class name to the image index of its disabled icon in ToolbarImageList, the
    ''' counterpart of _toolbarIconImageTable. AddToolbarButton and AddToolbarDropDownButton fill
    ''' both tables; ToolBarInitEnableState reads them.
    ''' </summary>
    Private _toolbarDisableIconImageTable As New Hashtable()
    ''' <summary>
    ''' Set once per print job, right before PrintReport, so every section prepared through
    ''' _reportManager_PrepareReportSection receives the same timestamp.
    ''' </summary>
    Private _printTime As DateTime

    Private WithEvents _helpNavigator As HelpNavigator.HelpNavigator

    ''' <summary>
    ''' Holds the last size received from the navigator's resize event, so
    ''' UpdateWindowWidthAndLocationOnGUIThread can read it after marshalling to the UI thread. It
    ''' is cleared when the navigator closes.
    ''' </summary>
    Private _navigatorResizeEventArgs As HelpNavigator.HelpNavigatorResizeEventArgs
    ''' <summary>
    ''' Carries an exception caught in a navigator callback to ShowExceptionMessageOnGUIThread,
    ''' which shows it on the UI thread and then resets it to Nothing.
    ''' </summary>
    Private _navigatorException As Exception
    ''' <summary>
    ''' Set to True only while UpdateWindowToMaxSizeOnGUIThread changes the width, and reset in that
    ''' method's Finally block.
    ''' </summary>
    Private _navigatorBeginUpdate As Boolean

    Private Const _helpMainPage As String = "x100evaluation"
    ''' <summary>
    ''' Re-entrancy guard for ShowHelpNavigator. While it is True, OnResize and the navigator resize
    ''' handler skip their repositioning, so the form's own width changes during setup are not
    ''' passed back to the navigator.
    ''' </summary>
    Private _beginShowHelpNavigator As Boolean

#End Region

#Region "Events"
    Friend Event RemoveAllEvaluationItems()
    ''' <summary>
    ''' DoCreateItem raises this with a CreateItem action and the class name as parameter.
    ''' </summary>
    Friend Event OnEvaluationItemAction(ByVal sender As Object, ByVal e As EvaluationExplorerEventArgs)
#End Region

#Region " Construction and Finalization "
    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub
#End Region

#Region "Menu and Toolbar Helper funtionality"
    ''' <summary>
    ''' Builds the creator entries for the toolbar, the evaluation pop-up menu and the explorer's
    ''' base pop-up menu. Creators are first grouped in a tree of five levels: DisplayGroupIndex,
    ''' then DisplayIndex (both sorted lists), then DisplayName (a keyed Collection in insertion
    ''' order), then DisplayChildIndex (sorted), ending in a Collection of creators. A second pass
    ''' walks the tree and emits one of three things: a separator between display groups, a
    ''' drop-down button for a name with more than one child index, or plain buttons for a name with
    ''' exactly one. A second run would throw on the Hashtable keys already added.
    ''' </summary>
    Private Sub InitializeEvaluationMenu()
        Dim evalItemCreator As EvaluationItemCreator
        Dim menuItem As ToolStripItem
        Dim subMenuItem As ToolStripItem

        ' This is the outer level of the grouping tree, keyed by DisplayGroupIndex. Because
        ' SortedList orders its keys, groups appear on the toolbar in ascending index order
        ' regardless of the order of EvaluationItemCreators.
        Dim evalCreatorsSortedByDisplayGroupIndexForToolbar As New SortedList

        Dim toolbarDropDownButton As ToolStripDropDownButton
        Dim toolbarButton As ToolStripButton
        Dim toolbarDropDown As ToolStripDropDown

        Dim evalCreatorsSortedByNameForToolbar As SortedList
        Dim evalCreators As Collection
        Dim evalCreatorsSortedByNameForMenu As SortedList
        Dim evalCreatorsWithSameName As Collection

        Dim buttonHasToAdd As Boolean
        Dim firstLabel As Boolean

        Dim className As String
        Dim evaluationItemUIProperties As EvaluationItemUIProperties

        Dim toolbarSubMenuEventHandler As New EventHandler(AddressOf toolbarSubMenuEvaluationItem_Click)
        Dim statusbarButtonActionMenuEventHandler As New EventHandler(AddressOf AddEvaluationItem_Click)

        _itemCreator_MenuMap = New Hashtable()

        ' Each pass finds or creates the node for the creator at every level and finally appends
        ' the creator to the leaf Collection. Example: two creators with group 1, index 2, name
        ' "Fit" and child indexes 1 and 2 end up in one "Fit" node holding two child-index
        ' entries, which later becomes one drop-down button.
        For Each evalItemCreator In _evaluationManager.EvaluationItemCreators
            If Not evalCreatorsSortedByDisplayGroupIndexForToolbar.ContainsKey(evalItemCreator.DisplayGroupIndex) Then
                evalCreatorsSortedByNameForToolbar = New SortedList
                evalCreatorsSortedByDisplayGroupIndexForToolbar.Add(evalItemCreator.DisplayGroupIndex, evalCreatorsSortedByNameForToolbar)
            Else
                evalCreatorsSortedByNameForToolbar = CType(evalCreatorsSortedByDisplayGroupIndexForToolbar.Item(evalItemCreator.DisplayGroupIndex), SortedList)
            End If

            If Not evalCreatorsSortedByNameForToolbar.ContainsKey(evalItemCreator.DisplayIndex) Then
                evalCreators = New Collection
                evalCreatorsSortedByNameForToolbar.Add(evalItemCreator.DisplayIndex, evalCreators)
            Else
                evalCreators = CType(evalCreatorsSortedByNameForToolbar.Item(evalItemCreator.DisplayIndex), Microsoft.VisualBasic.Collection)
            End If

            ' Microsoft.VisualBasic.Collection compares string keys without regard to case, so
            ' display names that differ only in case share one node.
            If Not evalCreators.Contains(evalItemCreator.DisplayName) Then
                evalCreatorsSortedByNameForMenu = New SortedList
                evalCreators.Add(Item:=evalCreatorsSortedByNameForMenu, key:=evalItemCreator.DisplayName)
            Else
                evalCreatorsSortedByNameForMenu = CType(evalCreators.Item(evalItemCreator.DisplayName), System.Collections.SortedList)
            End If

            If Not evalCreatorsSortedByNameForMenu.ContainsKey(evalItemCreator.DisplayChildIndex) Then
                evalCreatorsWithSameName = New Microsoft.VisualBasic.Collection
                evalCreatorsSortedByNameForMenu.Add(evalItemCreator.DisplayChildIndex, evalCreatorsWithSameName)
            Else
                evalCreatorsWithSameName = CType(evalCreatorsSortedByNameForMenu.Item(evalItemCreator.DisplayChildIndex), Microsoft.VisualBasic.Collection)
            End If

            ' Added without a key, so several creators with identical group, index, name and child
            ' index all land in the same leaf.
            evalCreatorsWithSameName.Add(Item:=evalItemCreator)
        Next evalItemCreator

        ' Sort evaItemCreators for toolbar ( they are already sorted for main menu
        Dim groupIterator As System.Collections.IEnumerator = evalCreatorsSortedByDisplayGroupIndexForToolbar.GetEnumerator
        Dim evalCreatorSortedByDisplayGroupEntry As System.Collections.DictionaryEntry
        Dim nameIterator As System.Collections.IDictionaryEnumerator
        Dim displayNameEntry As System.Collections.DictionaryEntry
        Dim indexIterator As System.Collections.IDictionaryEnumerator
        Dim evalCreatorsWithSameIndex As Microsoft.VisualBasic.Collection
        Dim displayName As String

        ' Stays False until the first group has been emitted, which puts separators only between
        ' groups. With groups 1, 3 and 5, the toolbar gets two separators: one before 3 and one
        ' before 5.
        buttonHasToAdd = False
        ' create toolbar
        While groupIterator.MoveNext
            evalCreatorSortedByDisplayGroupEntry = CType(groupIterator.Current, DictionaryEntry)
            evalCreatorsSortedByNameForToolbar = CType(evalCreatorSortedByDisplayGroupEntry.Value, SortedList)

            ' The same separator goes into the explorer's creator list, onto the toolbar and into
            ' the evaluation pop-up menu, keeping the three grouped alike. In a ToolStrip item
            ' collection, Add("-") yields a separator item.
            If buttonHasToAdd = True Then
                _evaluationExplorer.AddItemCreatorSeparator()
                AddItemCreatorSeparator()
                _evaluationPopupMenuItem.DropDownItems.Add("-")
            End If
            buttonHasToAdd = True

            nameIterator = evalCreatorsSortedByNameForToolbar.GetEnumerator

            While nameIterator.MoveNext
                displayNameEntry = CType(nameIterator.Current, DictionaryEntry)
                evalCreators = CType(displayNameEntry.Value, Microsoft.VisualBasic.Collection)

                For Each evalCreatorsSortedByNameForMenu In evalCreators
                    ' A name with more than one child index becomes a drop-down button whose items
                    ' are the children. A name with a single child index falls to the Else branch
                    ' and becomes plain buttons and menu entries.
                    If evalCreatorsSortedByNameForMenu.Count > 1 Then
                        toolbarDropDown = New ToolStripDropDown
                        toolbarDropDownButton = New ToolStripDropDownButton()
                        firstLabel = True
                        menuItem = Nothing

                        indexIterator = evalCreatorsSortedByNameForMenu.GetEnumerator
                        While indexIterator.MoveNext
                            Dim indexDisplayEntry As System.Collections.DictionaryEntry = CType(indexIterator.Current, DictionaryEntry)
                            evalCreatorsWithSameIndex = CType(indexDisplayEntry.Value, Microsoft.VisualBasic.Collection)

                            For Each evalItemCreator In evalCreatorsWithSameIndex
                                displayName = evalItemCreator.DisplayName

                                ' firstLabel is cleared after the first creator, whether or not it
                                ' is shown in the toolbar. Each pass through this block adds the
                                ' key DisplayName, and Hashtable.Add throws on a repeated key.
                                If firstLabel Then
                                    ' The header entry is keyed by DisplayName and built from the
                                    ' first creator. It differs from the child entries below only
                                    ' in the final constructor flag.
                                    evaluationItemUIProperties = New EvaluationItemUIProperties _
                                        (evalItemCreator.DisplayChildName _
                                        , evalItemCreator.className _
                                        , displayName _
                                        , evalItemCreator.IsEditable _
                                        , evalItemCreator.IsRenameAble _
                                        , evalItemCreator.AllowMultipleInstances _
                                        , False)

                                    _evaluationItemUIPropertiesCollection.Add(evalItemCreator.DisplayName, evaluationItemUIProperties)

                                    If evalItemCreator.ShowInToolbar Then
                                        ' The drop-down button object exists even when nothing is
                                        ' shown; only a first creator with ShowInToolbar set puts
                                        ' it on the toolbar.
                                        AddToolbarDropDownButton(evalItemCreator.DisplayName, evaluationItemUIProperties, toolbarDropDownButton, evalItemCreator.DisabledIcon, evalItemCreator.Icon)
                                    End If
                                    firstLabel = False
                                    ' create menu
                                    menuItem = _evaluationPopupMenuItem.DropDownItems.Add("Add " & evalItemCreator.DisplayName & "...", evalItemCreator.Icon.ToBitmap(), statusbarButtonActionMenuEventHandler)
                                    menuItem.Tag = evaluationItemUIProperties
                                    _itemCreator_MenuMap.Add(menuItem, evalItemCreator.className)
                                End If
                                ' create toolbar(blank icon only)
                                evaluationItemUIProperties = New EvaluationItemUIProperties _
                                    (evalItemCreator.DisplayChildName _
                                    , evalItemCreator.className _
                                    , displayName _
                                    , evalItemCreator.IsEditable _
                                    , evalItemCreator.IsRenameAble _
                                    , evalItemCreator.AllowMultipleInstances _
                                    , True)

                                ' Child entries are keyed by DisplayChildName, so child names must
                                ' be unique among all creators and distinct from every DisplayName
                                ' used as a key; Hashtable.Add throws on a repeat.
                                _evaluationItemUIPropertiesCollection.Add(evalItemCreator.DisplayChildName, evaluationItemUIProperties)

                                ' The first creator in this group sets menuItem. From then on
                                ' every creator, including the first, gets a submenu entry and a
                                ' drop-down toolbar entry.
                                If menuItem IsNot Nothing Then
                                    ' create menu
                                    subMenuItem = CType(menuItem, ToolStripMenuItem).DropDown.Items.Add(evalItemCreator.DisplayChildName, evalItemCreator.Icon.ToBitmap(), statusbarButtonActionMenuEventHandler)
                                    subMenuItem.Tag = evaluationItemUIProperties
                                    _itemCreator_MenuMap.Add(subMenuItem, evalItemCreator.className)

                                    ' Toolbar children carry their properties in Tag.
                                    ' toolbarSubMenuEvaluationItem_Click reads the class name from
                                    ' that tag rather than from _itemCreator_MenuMap.
                                    Dim item As New ToolStripButton(evalItemCreator.DisplayChildName, evalItemCreator.Icon.ToBitmap(), toolbarSubMenuEventHandler)
                                    item.Tag = evaluationItemUIProperties

                                    toolbarDropDown.Items.Add(item)
                                End If


                                ' The explorer's pop-up receives one entry per child, labelled
                                ' "Add <name>-><child>...", together with the creator's class
                                ' name.
                                _evaluationExplorer.AddEvalItemToPopUpBaseMenu("Add " & evalItemCreator.DisplayName _
                                & "->" _
                                & evalItemCreator.DisplayChildName _
                                & "...", evalItemCreator.className)

                            Next
                        End While
                        ' Attached after the loop so the drop-down is complete. The button itself
                        ' reached the toolbar earlier only if the first creator had ShowInToolbar
                        ' set.
                        toolbarDropDownButton.DropDown = toolbarDropDown
                    Else
                        ' This is the single child-index bucket; every creator in it gets its own
                        ' button and menu entry.
                        evalCreatorsWithSameName = CType(evalCreatorsSortedByNameForMenu.GetByIndex(0), Microsoft.VisualBasic.Collection)

                        evalItemCreator = Nothing
                        For Each evalItemCreator In evalCreatorsWithSameName
                            className = evalItemCreator.className
                            ' In this branch the third constructor argument is the class name,
                            ' whereas the drop-down branch passes the display name.
                            evaluationItemUIProperties = New EvaluationItemUIProperties _
                                (evalItemCreator.DisplayName _
                                , evalItemCreator.className _
                                , className _
                                , evalItemCreator.IsEditable _
                                , evalItemCreator.IsRenameAble _
                                , evalItemCreator.AllowMultipleInstances _
                                , True)

                            ' Keyed by DisplayName, so two creators sharing a name and a child
                            ' index would make Hashtable.Add throw.
                            _evaluationItemUIPropertiesCollection.Add(evalItemCreator.DisplayName, evaluationItemUIProperties)

                            If evalItemCreator.ShowInToolbar Then
                                toolbarButton = New ToolStripButton()
                                ' AddToolbarButton also appends the button's two icons to
                                ' ToolbarImageList and records their indexes under the class name.
                                AddToolbarButton(evalItemCreator.DisplayName, evaluationItemUIProperties, toolbarButton, evalItemCreator.DisabledIcon, evalItemCreator.Icon)
                            End If

                            ' Uses the same handler as the group entries; AddEvaluationItem_Click
                            ' resolves the class through _itemCreator_MenuMap.
                            menuItem = _evaluationPopupMenuItem.DropDownItems.Add("Add " & evalItemCreator.DisplayName & "...", evalItemCreator.Icon.ToBitmap(), statusbarButtonActionMenuEventHandler)
                            menuItem.Tag = evaluationItemUIProperties
                            _itemCreator_MenuMap.Add(menuItem, evalItemCreator.className)

                            _evaluationExplorer.AddEvalItemToPopUpBaseMenu("Add " & evalItemCreator.DisplayName _
                            & "...", evalItemCreator.className)
                        Next

                    End If
                Next
            End While
        End While

    End Sub

    ''' <summary>
    ''' Opens an evaluation or result file. With no name, a dialog asks for one and cancelling
    ''' returns False. With a name, as from the -f command-line option, the dialog is skipped. An
    ''' open file is closed first, and the call stops with False if the user cancels that close. An
    ''' exception from OpenFile propagates after the UI is re-enabled.
    ''' </summary>
    Private Function FileOpen(Optional ByVal fileName As String = "") As Boolean
        Dim openFileDialog As New OpenFileDialog
        If fileName.Length = 0 Then
            'This branch is used for opening a ar file from the File Section

            openFileDialog.CheckFileExists = True
            openFileDialog.CheckPathExists = True
            openFileDialog.Multiselect = False
            openFileDialog.DefaultExt = "*.x100Eval"
            openFileDialog.Filter = "Solrato Files (*.blr, *.x100Eval)|*.blr;*.x100Eval|Solrato Result Files (*.blr)|*.blr|Solrato X100 Evaluation Files (*.x100Eval)|*.x100Eval"
            ' Assigned the empty name in this branch, so the dialog opens with a blank file box.
            openFileDialog.FileName = fileName

            If openFileDialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                Return False
            End If
            fileName = openFileDialog.FileName
        End If

        'Close a currently opened .ar file
        If _evaluationManager.IsFileOpen Then
            ' Passing False lets FileClose prompt to save unsaved changes; a Cancel there keeps
            ' the current file open.
            If Not FileClose(False) Then
                Return False
            End If
        End If

        ' The Try/Finally re-enables the menus, toolbar and explorer even when OpenFile throws;
        ' the exception then leaves this method after EnableUI.
        DisableUI()
        Try
            _evaluationManager.OpenFile(Me, fileName)
        Finally
            EnableUI()
        End Try
        ' Runs only on success, refreshing the title and the enabled state of menus and creator
        ' buttons for the newly open file.
        UpdateUI()
        _evaluationExplorer.SetDefaultSettingsOfPanelUI()

        Return True
    End Function

    ''' <summary>
    ''' Opens a run from the database. Without an argument, the "Open Run" dialog chooses the item
    ''' and a cancel returns quietly. The recent-file list and the -p command-line option pass the
    ''' item directly. The item is put on the recent-file list before the manager opens it.
    ''' </summary>
    Friend Sub FileOpenFromDB(Optional ByVal project As ProjectItem = Nothing)
        Dim resultProjectItem As ProjectItemNoLob = Nothing
        Dim projectItem As ProjectItem

        If project Is Nothing Then
            ' The dialog fills resultProjectItem; a ProjectItem is then built from that record.
            If OpenDialogBox.DoModal(Me, "Open Run", ViewDataTypes.Results, resultProjectItem, Util.HelpTopic.Open_run.ToString) <> System.Windows.Forms.DialogResult.OK Then
                Return
            End If
            projectItem = New ProjectItem(resultProjectItem)
        Else
            projectItem = project
        End If
        'Close a currently opened .ar file
        If _evaluationManager.IsFileOpen Then
            ' A cancelled save prompt leaves the current file open and abandons the new open.
            If Not FileClose(False) Then
                Return
            End If
        End If
        DisableUI()
        Try
            ' Recorded before opening, so the item is listed even if OpenFileFromDB throws.
            _recentFileList.AddFileInEval(projectItem.Name, projectItem.ProjectItemId)
            _evaluationManager.OpenFileFromDB(Me, projectItem)
        Finally
            EnableUI()
        End Try
        'Open file position and size could be changed depending on the screen size. This mismatch from the modal dialog where file pos and size are remembered
        'causes problem if anything is done to the evaluation explorer in the meantime. This is the case when creating a binding curve and check for steady state abilities
        'for proper curve with automatic baseline.
        _evaluationExplorer.SetDefaultSettingsOfPanelUI()
        UpdateUI()
    End Sub


    Public Sub DoubleClickOnFirstEvaluationItem()
        _evaluationExplorer.DoubleClickOnFirstEvaluationItem()
    End Sub


    ''' <summary>
    ''' Appends a result file chosen in a dialog to the open evaluation; cancelling returns False.
    ''' Unlike the database path below, this path leaves the UI enabled while appending.
    ''' </summary>
    Private Function FileAppend() As Boolean
        Dim openFileDialog As New OpenFileDialog
        openFileDialog.CheckFileExists = True
        openFileDialog.CheckPathExists = True
        openFileDialog.Multiselect = False
        openFileDialog.DefaultExt = "*.blr"
        openFileDialog.Filter = "Solrato Result Files (*.blr)|*.blr"
        openFileDialog.FileName = ""

        If openFileDialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
            Return False
        End If

        _evaluationManager.AppendFile(Me, openFileDialog.FileName)
        UpdateUI()
    End Function

    ''' <summary>
    ''' Appends a database run chosen in the "Append Run" dialog, which lists runs only. The UI is
    ''' disabled for the duration and re-enabled even if the append throws.
    ''' </summary>
    Private Sub FileAppendFromDB()
        Dim resultProjectItem As ProjectItemNoLob = Nothing

        If OpenDialogBox.DoModal(Me, "Append Run", ViewDataTypes.RunsOnly, resultProjectItem, Util.HelpTopic.Append_run.ToString) <> System.Windows.Forms.DialogResult.OK Then
            Return
        End If
        Dim projectItem As New ProjectItem(resultProjectItem)
        DisableUI()
        Try
            _evaluationManager.AppendFileFromDB(Me, projectItem)
        Finally
            EnableUI()
        End Try
        UpdateUI()
    End Sub

    ''' <summary>
    ''' Returns False when the user cancels a dialog or an error occurs, and True otherwise.
    ''' FileClose relies on False to abort closing. Runs that exist in the database are saved
    ''' through the database dialogs, all others as .x100Eval files.
    ''' </summary>
    Private Function FileSave(ByVal saveAs As Boolean) As Boolean
        Dim defaultFilename As String = ""
        Dim project As Project = Nothing
        Dim validFilenameSelected As Boolean = False

        Try

            ' Data that came from the database is saved back to the database; otherwise the Else
            ' branch below saves to the file system.
            If _evaluationManager.ProjectItemExist Then
                If saveAs Then
                    ' Save As proposes the existing evaluation's name. For a first save, it
                    ' proposes the source item's name and its project instead.
                    If _evaluationManager.EvaluationProjectItemExist Then
                        defaultFilename = _evaluationManager.EvaluationProjectItem.Name
                    Else
                        project = _evaluationManager.ProjectItem.Project
                        defaultFilename = _evaluationManager.ProjectItem.Name
                    End If
                    ' When project is Nothing here, the dialog opens without a preset project.
                    Dim result As DialogResult = SaveAsDialogBox.DoModal(Me, ViewDataTypes.Evaluations, defaultFilename, project, Nothing)

                    If result = System.Windows.Forms.DialogResult.OK Then
                        DisableUI()
                        ' A failed save re-enters FileSave with the same saveAs value, reopening
                        ' the dialog until the user succeeds or cancels. validFilenameSelected
                        ' takes the inverse of that result, so the outer call returns what the
                        ' inner call returned.
                        If Not SaveFileAs(project, defaultFilename) Then
                            validFilenameSelected = Not FileSave(saveAs)
                        End If
                    ElseIf result = System.Windows.Forms.DialogResult.Cancel Then
                        ' Cancel sets validFilenameSelected to True, which the final line turns
                        ' into a False return, telling FileClose to abort. Any other dialog result
                        ' leaves it False, and the method returns True.
                        validFilenameSelected = True
                    End If
                Else
                    DisableUI()
                    ' A plain save that fails falls back to Save As through recursion, so the user
                    ' can choose a different name.
                    If Not _evaluationManager.SaveFile() Then
                        validFilenameSelected = Not FileSave(True)
                    End If
                End If
            Else
                'Show Save As dialog-box if last saving in the same session was done as "Save As"
                'or if last saving in the same session did not succeed because of a invalid file name on the file system
                Dim usersPreviouslyInvalidNamesChosen As Boolean
                ' CreateDefaultFileName is handed the flag that is tested below. The loop calls it
                ' again on every pass, recomputing both the path and the flag.
                defaultFilename = _evaluationManager.CreateDefaultFileName(usersPreviouslyInvalidNamesChosen)
                Do
                    defaultFilename = _evaluationManager.CreateDefaultFileName(usersPreviouslyInvalidNamesChosen)
                    ' The dialog is skipped only for a plain Save when the flag is not set; the
                    ' file is then written straight to the default path.
                    If saveAs OrElse usersPreviouslyInvalidNamesChosen Then
                        Dim saveFileDialog As New SaveFileDialog
                        saveFileDialog.CheckPathExists = True
                        saveFileDialog.InitialDirectory = Path.GetDirectoryName(defaultFilename)
                        saveFileDialog.DefaultExt = "*.x100Eval"
                        saveFileDialog.Filter = "Solrato X100 Evaluation Files (*.x100Eval)|*.x100Eval"
                        saveFileDialog.FileName = Path.GetFileName(defaultFilename)

                        ' A Return inside Try still runs the Finally block, so the UI is
                        ' re-enabled after a cancelled dialog.
                        If saveFileDialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                            Return False
                        End If
                        defaultFilename = saveFileDialog.FileName
                    End If

                    DisableUI()
                    ' Only a successful write leaves the loop.
                    If SaveFileAs(Nothing, defaultFilename) Then
                        Exit Do
                    End If
                    ' After a failed write, the next pass always shows the dialog so the user can
                    ' change the name; SaveFileAs has already reported the failure.
                    saveAs = True
                Loop
            End If

        Catch ex As DatabaseInterface.DatabaseInterfaceException
            ' Database errors make the save count as failed. Other exceptions are shown and also
            ' count as failed.
            DatabaseInterface.DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm, ex)
            Return False
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Return False
        Finally
            ' Runs on every exit path, including returns from the recursive calls, undoing the
            ' DisableUI calls above.
            EnableUI()
            UpdateUI()
        End Try
        ' validFilenameSelected is True only after a cancelled Save As dialog in the database
        ' branch, or when a recursive call returned False.
        Return Not validFilenameSelected
    End Function

    ''' <summary>
    ''' Saves under a given name and project through the manager and returns True when the manager
    ''' reports success. A successful database save puts the evaluation item on the recent-file
    ''' list. Every exception is shown to the user here and the method returns False, so callers
    ''' only see the Boolean.
    ''' </summary>
    Private Function SaveFileAs(ByVal project As Project, ByVal fileName As String) As Boolean
        Dim saved As Boolean = False
        Try
            If _evaluationManager.SaveFileAs(project, fileName) Then
                ' The recent list is touched only when the saved data belongs to a database item;
                ' plain file saves skip it.
                If _evaluationManager.ProjectItemExist Or _evaluationManager.EvaluationProjectItemExist Then

                    Dim projectItem As ProjectItem = _evaluationManager.EvaluationProjectItem
                    If projectItem IsNot Nothing Then
                        _recentFileList.AddFileInEval(projectItem.Name, projectItem.ProjectItemId)
                    End If
                    saved = True
                End If
                saved = True
            End If
        Catch ex As DatabaseInterface.DatabaseInterfaceException
            DatabaseInterface.DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.FindForm(), ex)
        Catch ex As EvaluationManagement.FileIOException
            ' Sharing violations and missing access rights get short messages; other file errors
            ' go to the generic exception dialog.
            Select Case ex.Type
                Case FileIOExceptionType.SharingViolation
                    Solrato.X100.Evaluation.Shared.Util.EvalMessageBox("The file is exclusively locked by another software and cannot be saved.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case FileIOExceptionType.UnauthorizedAccess
                    Solrato.X100.Evaluation.Shared.Util.EvalMessageBox("You don't have enough priviligies to access this folder/file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case Else
                    ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Select
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
        Return saved
    End Function

    ''' <summary>
    ''' Closes the open evaluation, returning False if the user cancels. With quietMode True,
    ''' unsaved changes are dropped without asking. When _evaluationManager does not exist yet, for
    ''' example when MainForm_Load closes the form after the EULA dialog is declined, there is
    ''' nothing to close and the method returns True.
    ''' </summary>
    Private Function FileClose(Optional ByVal quietMode As Boolean = False) As Boolean
        If _evaluationManager Is Nothing Then
            Return True
        End If

        'ask for saving only if forced
        If _evaluationManager.IsDirty AndAlso Not quietMode Then
            ' No closes without saving. Yes saves, and aborts the close if FileSave returns False,
            ' for instance after a cancelled Save As dialog. Cancel aborts.
            Select Case Solrato.X100.Evaluation.Shared.Util.EvalMessageBox("Save changes?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.No
                Case DialogResult.Yes
                    If Not FileSave(False) Then
                        Return False
                    End If
                Case DialogResult.Cancel
                    Return False
            End Select
        End If

        ' The explorer tree is cleared here directly; UpdateUI then hides the file-dependent
        ' menus.
        _evaluationManager.CloseFile()
        _evaluationExplorer.ClearItemsFromEvaluationExplorer()
        UpdateUI()
        Return True
    End Function

    ''' <summary>
    ''' Paired with EnableUI around long manager calls. MainForm_Closing treats a disabled toolbar
    ''' as busy and refuses to close the form.
    ''' </summary>
    Private Sub DisableUI()
        EnableMainUI(False)
        Cursor.Current = Cursors.WaitCursor
    End Sub
    Private Sub EnableUI()
        ' Pumps queued messages while the controls are still disabled, so input collected during
        ' the busy period is handled before anything becomes clickable again.
        Application.DoEvents()
        EnableMainUI(True)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enables or disables all of these together: every top-level menu, the toolbar, the explorer,
    ''' every MDI child and the status bar.
    ''' </summary>
    Private Sub EnableMainUI(ByVal enabled As Boolean)

        For Each menuItem As ToolStripItem In _mainMenu.Items
            menuItem.Enabled = enabled
        Next

        _toolStrip.Enabled = enabled

        _evaluationExplorer.Enabled = enabled

        For Each childWindow As Form In Me.MdiChildren
            childWindow.Enabled = enabled
        Next
        statusBar.Enabled = enabled

    End Sub

    ''' <summary>
    ''' Sets the title and the visible and enabled state of every menu and toolbar item. It works
    ''' from two facts, whether a file is open and whether the manager is in published mode, plus
    ''' the service-mode level. UpdateMenuesAndToolbarButtonsUIEnableState reads the manager's
    ''' creators, so the manager must exist by the time this runs.
    ''' </summary>
    Public Sub UpdateUI()
        Dim serviceMode As ServiceModeLevels = X100EvalGlobal.ServiceModeLevel


        Dim fileOpen As Boolean
        Dim publishedMode As Boolean
        If _evaluationManager Is Nothing Then
            fileOpen = False
            publishedMode = False
        Else
            fileOpen = _evaluationManager.IsFileOpen
            publishedMode = _evaluationManager.PublishedMode
        End If

        'Set the title bar
        If fileOpen Then
            Dim readOnlyText As String = ""
            If _evaluationManager.IsEvaluationFileOpenedAsReadOnly Then
                readOnlyText = ": Read Only"
            End If
            ' Example title for a file opened read-only: "<user> @ <application name> - [<open
            ' file name>: Read Only]".
            Me.Text = SecurityManagement.SecurityManager.Instance.CurrentUser.Name & " @ " & X100EvalGlobal.APPLICATION_FULLNAME & " - [" & _evaluationManager.OpenFileName & readOnlyText & "]"
        Else
            Me.Text = SecurityManagement.SecurityManager.Instance.CurrentUser.Name & " @ " & X100EvalGlobal.APPLICATION_FULLNAME
        End If

        _filePopUpMenuItem.Enabled = True
        ' Opening and appending plain files is visible only from service level 2 upward; the
        ' database variants stay available at every level.
        _openMenuItem.Visible = serviceMode >= ServiceModeLevels.Level2Privileges
        _openFromDBMenuItem.Enabled = True
        _appendFileMenuItem.Visible = fileOpen AndAlso serviceMode >= ServiceModeLevels.Level2Privileges
        _appendFileMenuItem.Enabled = fileOpen AndAlso serviceMode >= ServiceModeLevels.Level2Privileges
        _appendFromDbMenuItem.Enabled = fileOpen
        ' Mirrors the Enabled state of the open menu item, which this method leaves unchanged;
        ' only that item's visibility depends on the service level.
        _toolStrip.Items(_TOOLBAR_BUTTON_OPEN).Enabled = _openMenuItem.Enabled
        _closeMenuItem.Enabled = fileOpen
        ' AndAlso stops at fileOpen, so the manager is not asked about read-only state when no
        ' file is open.
        _saveMenuItem.Enabled = fileOpen AndAlso Not publishedMode AndAlso Not _evaluationManager.IsEvaluationFileOpenedAsReadOnly
        ' Stays enabled in published or read-only mode even though the Save menu item is disabled;
        ' _toolStrip_ItemClicked then routes the click to Save As.
        _toolStrip.Items(_TOOLBAR_BUTTON_SAVE).Enabled = fileOpen
        _saveAsMenuItem.Enabled = fileOpen
        _printMenuItem.Enabled = fileOpen
        _toolStrip.Items(_TOOLBAR_BUTTON_PRINT).Enabled = _printMenuItem.Enabled

        _propertiesMenuItem.Enabled = fileOpen
        _exportMenuItem.Enabled = fileOpen

        _exitMenuItem.Enabled = True

        _viewPopUpMenuItem.Visible = fileOpen
        _evaluationExplorerMenuItem.Visible = fileOpen

        ' Runs before the pop-up menu is shown, so the "Add ..." entries already have their state.
        UpdateMenuesAndToolbarButtonsUIEnableState(fileOpen)

        If fileOpen Then
            _evaluationPopupMenuItem.Visible = True
        Else
            _evaluationPopupMenuItem.Visible = False
        End If

        If fileOpen Then
            _customReportPointsMenuItem.Enabled = True
        Else
            _customReportPointsMenuItem.Enabled = False
        End If
        _keywordTableMenuItem.Enabled = fileOpen
        _modelsMenuItem.Enabled = True
        _preferencesMenuItem.Enabled = True
        _preferencesMenuItem.Visible = _preferencesMenuItem.Enabled 'sth. went wrong in the designer ??? always outputs, x="10000, 10000"
        separatorBeforePreferencesMenuItem.Visible = _preferencesMenuItem.Enabled

        If fileOpen Then
            _windowPopupMenuItem.Visible = True
            _windowPopupMenuItem.Enabled = True
            _tileHorizontallyMenuItem.Enabled = True
            _tileVerticallyMenuItem.Enabled = True
            _cascadeMenuItem.Enabled = True
            _arrangeIconsMenuItem.Enabled = True
        Else
            _windowPopupMenuItem.Visible = False
        End If
        _helpPopUpMenuItem.Enabled = True
        _helpMenuItem.Enabled = True
        _aboutMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Update UI  Enable property of menu items and toolbar button items
    ''' </summary>
    ''' <param name="isFileOpened"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMenuesAndToolbarButtonsUIEnableState(ByVal isFileOpened As Boolean)
        Dim enable As Boolean

        ' Decides for each creator whether a new item of its class may be added. Nothing is
        ' allowed without an open file. With a file open, creation is allowed unless an entry in
        ' _evaluationItemUIPropertiesCollection with the same class name has
        ' AllowMultipleInstances False. When several entries match, the last one enumerated
        ' decides.
        For Each evalCreater As EvaluationItemCreator In _evaluationManager.EvaluationItemCreators
            If isFileOpened Then
                enable = True
            Else
                enable = False
            End If

            If enable And _evaluationItemUIPropertiesCollection.Count > 0 Then
                For Each evaluationItemUIProperties As EvaluationItemUIProperties In _evaluationItemUIPropertiesCollection.Values
                    If evaluationItemUIProperties.ClassName = evalCreater.className Then
                        enable = evaluationItemUIProperties.AllowMultipleInstances
                    End If
                Next
            End If
            _evaluationExplorer.UpdatePopUpMenu(evalCreater.className, enable)
            EvaluationPopUpMenuEnableState(evalCreater.className, enable)

            ' Toolbar buttons of grouped creators are found by display name, all others by class
            ' name; ToolBarInitEnableState compares the string with the tag's GroupName.
            If evalCreater.DisplayChildIndex > 0 And evalCreater.DisplayChildName.Length > 0 Then
                ToolBarInitEnableState(evalCreater.DisplayName, enable)
            Else
                ToolBarInitEnableState(evalCreater.className, enable)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Enables or disables the first top-level "Add ..." entry whose mapped class name matches,
    ''' then stops; submenu children are not visited. The pop-up itself is always enabled.
    ''' </summary>
    Private Sub EvaluationPopUpMenuEnableState(ByVal classname As String, ByVal enable As Boolean)
        _evaluationPopupMenuItem.Enabled = True
        Dim menuItem As ToolStripMenuItem

        For Each _menuComponent As ToolStripItem In _evaluationPopupMenuItem.DropDownItems
            If TypeOf _menuComponent Is ToolStripMenuItem Then
                menuItem = CType(_menuComponent, ToolStripMenuItem)
                If menuItem.Text <> "-" Then
                    ' Every top-level menu item reached here must be in _itemCreator_MenuMap; a
                    ' missing key yields Nothing, and ToString would throw.
                    If _itemCreator_MenuMap(menuItem).ToString = classname Then
                        menuItem.Enabled = enable
                        Return
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Enables or disables the first creator button whose tag GroupName equals the given name,
    ''' swapping its image between the normal and disabled icons.
    ''' </summary>
    Public Sub ToolBarInitEnableState(ByVal className As String, ByVal enabled As Boolean)
        For Each toolBarComponent As ToolStripItem In _toolStrip.Items
            If TypeOf toolBarComponent Is ToolStripButton Or TypeOf toolBarComponent Is ToolStripDropDownButton Then
                If Not toolBarComponent.Tag Is Nothing Then
                    ' Designer buttons carry string tags such as "OpenButton" and are skipped;
                    ' separators carry no tag.
                    If Not TypeOf toolBarComponent.Tag Is String Then
                        If (CType(toolBarComponent.Tag, EvaluationItemUIProperties)).GroupName = className Then

                            ' The image changes only when the state actually flips. A class
                            ' without an icon has no table entry, so the lookup returns Nothing
                            ' and the conversion gives index 0.
                            If enabled And Not toolBarComponent.Enabled Then
                                toolBarComponent.ImageIndex = CType(_toolbarIconImageTable(CType(toolBarComponent.Tag, EvaluationItemUIProperties).ClassName), Integer)
                            ElseIf Not enabled And toolBarComponent.Enabled Then
                                toolBarComponent.ImageIndex = CType(_toolbarDisableIconImageTable(CType(toolBarComponent.Tag, EvaluationItemUIProperties).ClassName), Integer)
                            End If
                            toolBarComponent.Enabled = enabled
                            Return
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Raises the window above others by turning TopMost on and off with a message pump in between.
    ''' When called off the UI thread, it re-invokes itself there.
    ''' </summary>
    Private Sub BringToFrontOnGUIThread()
        Try
            ' Navigator callbacks may arrive on another thread. Invoke blocks until the UI thread
            ' has run this same method, where InvokeRequired is False.
            If InvokeRequired Then
                Invoke(New MethodInvoker(AddressOf BringToFrontOnGUIThread))
            Else
                Me.TopMost = True
                Application.DoEvents()
                Me.TopMost = False
            End If
        Catch ex As Exception
            _navigatorException = ex
            ShowExceptionMessageOnGUIThread()
        End Try
    End Sub

    ''' <summary>
    ''' Places the form at the left screen edge, at the navigator's vertical position and height,
    ''' and gives it the remaining width. Example: a 1920-pixel primary screen and a 480-pixel
    ''' navigator give a width of 1920 - 480 - 0 = 1440.
    ''' </summary>
    Private Sub UpdateWindowWidthAndLocationOnGUIThread()
        Try
            If InvokeRequired Then
                Invoke(New MethodInvoker(AddressOf UpdateWindowWidthAndLocationOnGUIThread))
            Else
                If _navigatorResizeEventArgs IsNot Nothing Then
                    Location = New System.Drawing.Point(0, _navigatorResizeEventArgs.Y)
                    Width = Screen.PrimaryScreen.Bounds.Width - _navigatorResizeEventArgs.Width - Location.X
                    Height = _navigatorResizeEventArgs.Height
                End If
            End If
        Catch ex As Exception
            _navigatorException = ex
            ShowExceptionMessageOnGUIThread()
        End Try
    End Sub

    ''' <summary>
    ''' Called when the navigator closes: widens the form to the right screen edge and gives back
    ''' the maximize box that ShowHelpNavigator removed. Example: at X = 0 on a 1920-pixel screen,
    ''' the width becomes 1920.
    ''' </summary>
    Private Sub UpdateWindowToMaxSizeOnGUIThread()
        Try
            'suspend update on resizing until MaximizeBox is set to true on GUI thread
            'as suspend update causes "invalid arguments"-error
            'in the update method which causes the new size to be "restored"
            'after (this is apparently done to avoid problems in the app.)

            If InvokeRequired Then
                Invoke(New MethodInvoker(AddressOf UpdateWindowToMaxSizeOnGUIThread))
            Else
                _navigatorBeginUpdate = True
                Width = Screen.PrimaryScreen.Bounds.Width - Location.X
                MaximizeBox = True
            End If
        Catch ex As Exception
            _navigatorException = ex
            ShowExceptionMessageOnGUIThread()
        Finally
            ' When marshalling was needed, this runs on both threads, because the outer call's
            ' Finally executes after Invoke returns.
            _navigatorBeginUpdate = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the exception stored in _navigatorException on the UI thread and clears it, so a
    ''' second call without a new exception does nothing.
    ''' </summary>
    Private Sub ShowExceptionMessageOnGUIThread()
        If _navigatorException IsNot Nothing Then
            If InvokeRequired Then
                Invoke(New MethodInvoker(AddressOf ShowExceptionMessageOnGUIThread))
            Else
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, _navigatorException)
                _navigatorException = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks listeners of OnEvaluationItemAction to create an item of the given class.
    ''' </summary>
    Private Sub DoCreateItem(ByVal className As String)
        Dim eventArgs As New EvaluationExplorerEventArgs(EvaluationItemAction.CreateItem, className, "")
        RaiseEvent OnEvaluationItemAction(Me, eventArgs)

    End Sub
#End Region

#Region "Public Methods"

    Public ReadOnly Property EvaluationManager() As EvaluationManager
        Get
            Return _evaluationManager
        End Get
    End Property

    ''' <summary>
    ''' Opens or updates the help navigator and arranges the main window to its left. A maximized
    ''' window is first restored to the working area and loses its maximize box. A navigator is
    ''' created only when openIfClosed is True, and the form then shrinks to three quarters of the
    ''' screen; otherwise an already open navigator just receives the new pages. Page names become
    ''' paths of .htm files in the Help folder of the start-up directory, and empty names stay
    ''' empty. Exceptions are passed on to the caller.
    ''' </summary>
    Public Sub ShowHelpNavigator(ByVal owner As Form, ByVal contentPage As String, ByVal tutorialPage As String, Optional ByVal tutorialMode As Boolean = False, Optional ByVal openIfClosed As Boolean = False)
        Try
            Cursor = Cursors.WaitCursor
            ' Ignores nested calls while one is running. The flag also keeps OnResize and the
            ' navigator resize event from reacting to the width changes made here.
            If _beginShowHelpNavigator = False Then
                _beginShowHelpNavigator = True
                If WindowState = FormWindowState.Maximized Then
                    Location = SystemInformation.WorkingArea.Location
                    Size = SystemInformation.WorkingArea.Size
                    WindowState = FormWindowState.Normal
                End If
                MaximizeBox = False
                ' The division yields a Double that is rounded when stored. Example: a 1920-pixel
                ' screen with Location.X = 0 gives widthInit = 5760 / 4 = 1440 and widthNav = 1920
                ' - 0 - 1440 = 480. With Location.X = 100, widthInit = 5660 / 4 = 1415 and
                ' widthNav = 405.
                Dim widthInit As Integer = (3 * Screen.PrimaryScreen.Bounds.Width - Location.X) / 4
                Dim widthNav As Integer = Screen.PrimaryScreen.Bounds.Width - Location.X - widthInit
                If _helpNavigator Is Nothing Then
                    If openIfClosed Then
                        'In fullscreen mode some remains of the switch fullscreen mode of main window makes synchronization fail
                        _helpNavigator = New HelpNavigator.HelpNavigator(Me, Application.StartupPath & "\Help\x100evaluation.htm", Location.X + widthInit, widthNav, Me.Height, tutorialMode, Me.Handle)
                        Width = widthInit
                    End If
                End If
                If _helpNavigator IsNot Nothing Then
                    ' Example: "gs_emptyeval" becomes "<start-up folder>\Help\gs_emptyeval.htm".
                    If contentPage IsNot Nothing AndAlso contentPage.Length > 0 Then
                        contentPage = Application.StartupPath & "\Help\" & contentPage & ".htm"
                    End If
                    If tutorialPage IsNot Nothing AndAlso tutorialPage.Length > 0 Then
                        tutorialPage = Application.StartupPath & "\Help\" & tutorialPage & ".htm"
                    End If
                    _helpNavigator.ShowNavigator(contentPage, tutorialPage, "", openIfClosed)
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' Always cleared, also after an exception, so later calls are not locked out.
            _beginShowHelpNavigator = False
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region


#Region "MainMenu Events"

    ''' <summary>
    ''' Starts the application in this order: global setup; runtime, EULA and regional-settings
    ''' checks; command-line parsing and user check; the evaluation, project and report managers;
    ''' creator menus, recent-file list and window placement; then the help navigator and any open
    ''' requested on the command line. Any exception reaches the outer Catch, which shows the
    ''' message, logs it and exits.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            X100EvalGlobal.GlobalInitialization(Me)
            Icon = X100EvalGlobal.ProductIcon


            ' Environment.Version is the version of the running runtime; anything older than the
            ' given 2.0 build shows an error and exits.
            If Environment.Version.CompareTo(New Version(2, 0, 50727, 42)) < 0 Then
                MessageBox.Show(X100EvalGlobal.APPLICATION_FULLNAME & " requires at least .NET Framework 2.0", X100EvalGlobal.APPLICATION_FULLNAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
                Exit Sub
            End If

            'Show EULA dialog box if EULA has not been accepted or application version has increased
            Dim inifileName As String = Path.Combine(EvaluationManagement.EvaluationManager.GetSpecialFolder(EvaluationManagement.EvaluationManager.SpecialFolder.ApplicationData), "Eula.ini")
            ' The EULA state lives in Eula.ini in the user's application-data folder, and the
            ' dialog reappears when MustEulaBeAccepted reports that the stored acceptance does not
            ' cover the current version. Declining closes the form before the managers exist,
            ' which FileClose allows for.
            Dim eulaIniFile As MyIniFile = New MyIniFile(inifileName, True)
            Dim eulaSettings As EulaSettings = New EulaSettings(eulaIniFile)
            If eulaSettings.MustEulaBeAccepted(X100EvalGlobal.applicationVersion_gb) Then
                If EulaDialog.ShowModalDialog(X100EvalGlobal.ProductIcon, X100EvalGlobal.APPLICATIONTM_FULLNAME, X100EvalGlobal.applicationVersion_gb, eulaSettings, True) <> DialogResult.OK Then
                    Me.Close()
                    Exit Sub
                End If
            End If

            Try
                ' A NumberConversionException ends the application with instructions; any other
                ' exception here only shows a message, and start-up continues.
                NumberConverter.VerifyRegionalSettings()
            Catch nce As NumberConversionException
                MessageBox.Show("The regional settings are not correct. The following rules must be fullfilled:" & vbCrLf & vbCrLf & "Numbers decimal symbol must be same as currency decimal symbol" & vbCrLf & "Numbers decimal symbol must not be same as numbers digit grouping symbol." & vbCrLf & "Numbers digit grouping symbol must not be same as currancy decimal symbol." & vbCrLf & "Currency decimal symbol must not be same as currency digit grouping symbol." & vbCrLf & "Currency digit grouping symbol must not be same as numbers decimal symbol." & vbCrLf & vbCrLf & "Change the regional settings and restart the application.", X100EvalGlobal.APPLICATION_FULLNAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            Catch e2 As Exception
                MessageBox.Show("An unexpected error occured while verifying regional settings.", X100EvalGlobal.APPLICATION_FULLNAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            'Set process access id etc.
            SecurityManagement.SecurityManager.CheckAndUpdateEnvironmentPaths()

            'Analyse command line parameters
            Dim commandLineArgs As List(Of String)
            ' The connection-name handling receives the argument list before the remaining options
            ' are read.
            commandLineArgs = My.Application.CommandLineArgs.ToList
            DatabaseInterface.DataAccessLayer.ConnectionStringHandler.ExtractSelectedConnectionName(commandLineArgs)
            Dim filename As String = ""
            Dim argForProjectItemId As String = ""
            Dim enableTutorial As Boolean = False
            Dim enableHelp As Boolean = False
            If commandLineArgs.Count > 0 Then
                For Each argument As String In commandLineArgs
                    If Not String.IsNullOrEmpty(argument) Then
                        ' Each option is a two-character prefix followed directly by its value,
                        ' without a space. Example: "-p42" requests project item 42, and "-hTRUE"
                        ' or "-htrue" turns help on, while any other value after -h or -t turns it
                        ' off. Later occurrences overwrite earlier ones.
                        If argument.StartsWith("-f") Then
                            filename = argument.Substring(2)
                        ElseIf argument.StartsWith("-p") Then
                            argForProjectItemId = argument.Substring(2)
                        ElseIf argument.StartsWith("-h") Then
                            If argument.Substring(2).ToLower.Equals("true") Then
                                enableHelp = True
                            Else
                                enableHelp = False
                            End If
                        ElseIf argument.StartsWith("-t") Then
                            If argument.Substring(2).ToLower.Equals("true") Then
                                enableTutorial = True
                            Else
                                enableTutorial = False
                            End If
                        End If
                    End If
                Next
            End If

            ' The splash screen appears only after the EULA and settings checks, so start-up that
            ' stops at those checks never shows it.
            AboutDialogBox.ShowSplashScreen(Me)
            AboutDialogBox.SetIcon(X100EvalGlobal.ProductIcon)

            ' Must come before the first UpdateUI, which puts CurrentUser.Name into the title bar.
            SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(SecurityManagement.SecurityManager.ApplicationType.Evaluation)
            _evaluationExplorerToolStrip.Initialization(_evaluationExplorer)

            ' Must exist before InitializeEvaluationMenu and UpdateUI, which read its creators.
            _evaluationManager = New EvaluationManager(Me _
                                    , X100EvalGlobal.APPLICATION_FULLNAME _
                                    , X100EvalGlobal.applicationVersion_gb _
                                    , X100EvalGlobal.APPLICATION_MAJORVER _
                                    , X100EvalGlobal.APPLICATION_MINORVER _
                                    , X100EvalSettings.PlusPackageInstalled _
                                    , X100EvalSettings.FitStatistics)

            ' Fills ToolbarImageList and the icon tables before the image list is attached to the
            ' toolbar further down.
            InitializeEvaluationMenu()

            _projectManager = ProjectManager.Instance()
            _projectManager.Initialize(X100EvalGlobal.APPLICATION_FULLNAME)

            ReportManagerHelper.AddRegistryKeys()
            _reportManager = New ReportManager(EvaluationManagement.EvaluationManager.GetSpecialFolder(EvaluationManagement.EvaluationManager.SpecialFolder.CommonApplicationData), False)

            ' The ImageIndex values set while building the menus refer to positions in this list.
            _toolStrip.ImageList = ToolbarImageList

            'Check if Kienetics And Affinity Module is installed and /or Patch for Kinetics And Affinity is installed
            Dim dllFileName As String = Path.Combine(Application.StartupPath, _KINETICS_AFFINITY_ASSEMBLY_NAME)
            Dim dllFileInfo As FileInfo = New FileInfo(dllFileName)
            ' The models menu needs both the installed-package setting and the kinetics and
            ' affinity assembly in the start-up folder.
            _modelsMenuItem.Visible = dllFileInfo.Exists And X100EvalSettings.PlusPackageInstalled


            ' Bound to the current database connection; the four menu items added below display
            ' its entries.
            _recentFileList = New RecentFileList(X100EvalGlobal.APPLICATION_FULLNAME, SecurityManagement.SecurityManager.Instance.CurrentConnectionId, 4)
            _recentFileList.AddMenuItem(_recentFileList1MenuItem)
            _recentFileList.AddMenuItem(_recentFileList2MenuItem)
            _recentFileList.AddMenuItem(_recentFileList3MenuItem)
            _recentFileList.AddMenuItem(_recentFileList4MenuItem)

            ' Mono centers a CenterScreen form after the Load handlers, which would move it over the navigator.
            StartPosition = FormStartPosition.Manual
            ' Fills the working area, the part of the screen not taken by the taskbar.
            Location = SystemInformation.WorkingArea.Location
            Size = SystemInformation.WorkingArea.Size

            UpdateUI()

            'Show the application
            MyBase.Show()


            'Display Help or Tutorial
            If Debugger.IsAttached Then
                ' Under a debugger, the navigator opens only if it was open when the last debugged
                ' session closed (see OnClosed) or -h was given; without a debugger it always
                ' opens.
                If HelpNavigator.HelpNavigator.GetShowHelpNavigatorStatus(X100EvalGlobal.APPLICATION_FULLNAME) OrElse enableHelp Then
                    ShowHelpNavigator(Me, Util.HelpTopic.Welcome.ToString, Util.HelpTopic.Welcome.ToString, enableTutorial, True)
                End If
            Else
                ShowHelpNavigator(Me, Util.HelpTopic.Welcome.ToString, Util.HelpTopic.Welcome.ToString, enableTutorial, True)
            End If

            ' A project item id takes precedence over -f. A -p value that is not a whole number is
            ' ignored, and then no file is opened at all, because -f is tested only in the ElseIf.
            If Not String.IsNullOrEmpty(argForProjectItemId) Then
                Dim projectItemId As Long
                If Long.TryParse(argForProjectItemId, projectItemId) Then
                    Dim project As New ProjectItem(projectItemId)
                    FileOpenFromDB(project)
                End If
            ElseIf Not String.IsNullOrEmpty(filename) Then
                FileOpen(filename)
            End If

        Catch ex As Exception
            ' Shows and logs the failure, then exits the application.
            MessageBox.Show(ex.Message, X100EvalGlobal.APPLICATION_FULLNAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
            Application.Exit()
        End Try
    End Sub


    ''' <summary>
    ''' Cancels the close while a running operation has the UI disabled, or when the user cancels
    ''' the save prompt in FileClose. An exception is only logged, and the close then goes ahead.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If Not _toolStrip.Enabled Then
                e.Cancel = True
            ElseIf Not FileClose(False) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the navigator attached to the form's right edge, filling the rest of the primary
    ''' screen. Example: with the form at X = 0 and width 1440 on a 1920-pixel screen, the navigator
    ''' goes to x = 1440 with width 480. Skipped while ShowHelpNavigator is arranging windows.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Try
            MyBase.OnResize(e)
            If _helpNavigator IsNot Nothing Then
                If _beginShowHelpNavigator = False Then
                    Dim x As Integer = Location.X + Width
                    Dim w As Integer = Screen.PrimaryScreen.Bounds.Width - (Location.X + Width)
                    _helpNavigator.ResizeNavigator(x, Location.Y, w, Height)
                End If
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves settings, then closes the navigator. Only under a debugger is the navigator's open
    ''' state stored, which MainForm_Load reads on the next debugged start.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Try
            X100EvalSettings.SaveSettings()
            If _helpNavigator IsNot Nothing Then
                If Debugger.IsAttached Then
                    HelpNavigator.HelpNavigator.SetShowHelpNavigatorStatus(X100EvalGlobal.APPLICATION_FULLNAME, True)
                End If
                _helpNavigator.CloseNavigator()
                _helpNavigator = Nothing
            ElseIf Debugger.IsAttached Then
                HelpNavigator.HelpNavigator.SetShowHelpNavigatorStatus(X100EvalGlobal.APPLICATION_FULLNAME, False)
            End If
        Catch ex As Exception
            Beep()
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+S opens the service-mode login; any exception from it is discarded.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.Alt AndAlso e.Control AndAlso e.KeyCode = Keys.S Then
                ServiceModeLoginDialogBox.DoModal()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub _evaluationExplorerMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _evaluationExplorerMenuItem.Click
        Try
            _evaluationExplorer.Focus()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the explorer tree and _evaluationItemUIPropertiesCollection from the manager's
    ''' items. A new folder starts whenever an item's group or display index differs from the
    ''' previous item's, so items must arrive grouped by these indexes to share folders. The item
    ''' named in evaluationItemName is added with the requested expansion and activated. With an
    ''' empty name, every item uses the requested expansion; otherwise every other item, and every
    ''' item when none carries the name, is added collapsed.
    ''' </summary>
    Private Sub EvaluationItemChanged(ByVal shouldFolderBeExpanded As Boolean, Optional ByVal evaluationItemName As String = "")
        Dim evalItemDisplayGroupIndex As Integer
        Dim evalItemDisplayIndex As Integer
        Dim nodeCollection As System.Windows.Forms.TreeNode = Nothing
        Dim evaluationItemUIProperties As EvaluationItemUIProperties

        Try
            _evaluationExplorer.BeginUpdateTreeView()
            _evaluationExplorer.ClearItemsFromEvaluationExplorer()

            _evaluationItemUIPropertiesCollection.Clear()

            For Each evalItem As EvaluationItemBase In _evaluationManager.EvaluationItems
                ' Both trackers start at 0, so a leading item whose group and display index are
                ' both 0 creates no folder and is added under a Nothing node.
                If evalItemDisplayGroupIndex <> evalItem.DisplayGroupIndex Or evalItemDisplayIndex <> evalItem.DisplayIndex Then
                    nodeCollection = _evaluationExplorer.AddFolder(evalItem.ClassDisplayName)
                    evalItemDisplayGroupIndex = evalItem.DisplayGroupIndex
                    evalItemDisplayIndex = evalItem.DisplayIndex
                End If
                If evalItem.Name = evaluationItemName Then
                    evaluationItemUIProperties = New EvaluationItemUIProperties _
                        (evalItem.Name _
                        , evalItem.ClassName _
                        , evalItem.ClassDisplayName _
                        , evalItem.IsEditable _
                        , evalItem.IsRenameAble _
                        , evalItem.AllowMultipleInstances _
                        , True)

                    ' Keys are item names, so two items with the same name make Hashtable.Add
                    ' throw, and the Catch below shows the error.
                    _evaluationItemUIPropertiesCollection.Add(evalItem.Name, evaluationItemUIProperties)
                    _evaluationExplorer.AddEvalItemToEvaluationExplorer(evaluationItemUIProperties, evalItem, nodeCollection, shouldFolderBeExpanded)
                    _evaluationExplorer.ActivateItemInEvaluationExplorer(evalItem.Name)
                ElseIf evaluationItemName = "" Then
                    evaluationItemUIProperties = New EvaluationItemUIProperties _
                        (evalItem.Name _
                        , evalItem.ClassName _
                        , evalItem.ClassDisplayName _
                        , evalItem.IsEditable _
                        , evalItem.IsRenameAble _
                        , evalItem.AllowMultipleInstances _
                        , True)

                    _evaluationItemUIPropertiesCollection.Add(evalItem.Name, evaluationItemUIProperties)
                    _evaluationExplorer.AddEvalItemToEvaluationExplorer(evaluationItemUIProperties, evalItem, nodeCollection, shouldFolderBeExpanded)
                Else
                    evaluationItemUIProperties = New EvaluationItemUIProperties _
                        (evalItem.Name _
                        , evalItem.ClassName _
                        , evalItem.ClassDisplayName _
                        , evalItem.IsEditable _
                        , evalItem.IsRenameAble _
                        , evalItem.AllowMultipleInstances _
                        , True)

                    _evaluationItemUIPropertiesCollection.Add(evalItem.Name, evaluationItemUIProperties)
                    _evaluationExplorer.AddEvalItemToEvaluationExplorer(evaluationItemUIProperties, evalItem, nodeCollection, False)
                End If
            Next
            ' Widens the explorer to fit the longest item name before the tree is redrawn.
            ResizeExplorerPanel()
            _evaluationExplorer.EndUpdateTreeView()
            ' Re-evaluates which creators may add items, now that the collection lists the
            ' existing items.
            UpdateMenuesAndToolbarButtonsUIEnableState(True)
            ' The rebuild can leave a different node selected, so the node of the active window is
            ' selected again. The cast requires the active child to be an MDIChildBaseForm.
            If ActiveMdiChild IsNot Nothing Then
                Dim mdiChildBase As MDIChildBaseForm = CType(Me.ActiveMdiChild, MDIChildBaseForm)
                _evaluationExplorer.ActivateItemInEvaluationExplorer(mdiChildBase.EvaluationItemName)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Carries out the explorer's requests through the manager. Parameter holds the item name, or
    ''' the class name for CreateItem; OptionalParameter holds the new name for a rename. A creation
    ''' that returns Nothing skips the resize.
    ''' </summary>
    Private Sub _evaluationExplorer_OnEvaluationItemAction(ByVal sender As Object, ByVal e As EvaluationExplorerEventArgs) Handles _evaluationExplorer.OnEvaluationItemAction

        Select Case e.Action
            Case EvaluationItemAction.ShowItem
                _evaluationManager.ShowEvaluationItem(Me, e.Parameter)
            Case EvaluationItemAction.EditItem
                EditEvaluationItem(Me, e.Parameter)
            Case EvaluationItemAction.RenameItem
                _evaluationManager.ChangeEvaluationItemName(e.Parameter, e.OptionalParameter, False)
            Case EvaluationItemAction.DeleteItem
                _evaluationManager.DeleteEvaluationItem(Me, e.Parameter, False)
            Case EvaluationItemAction.CreateItem
                Dim evalItem As EvaluationItemBase = CreateEvaluationItem(Me, e.Parameter)
                If evalItem Is Nothing Then
                    Return
                End If
        End Select

        ResizeExplorerPanel()
    End Sub

    ''' <summary>
    ''' Finds the widest node name among all items through the explorer and resizes the explorer to
    ''' it; with no items, the width passed is 0.
    ''' </summary>
    Private Sub ResizeExplorerPanel()
        Dim maxNameLenght As Integer = 0
        Dim lenght As Integer
        For Each t As EvaluationItemBase In _evaluationManager.EvaluationItems
            lenght = _evaluationExplorer.LenghtOfNodeName(t.Name)
            If lenght > maxNameLenght Then
                maxNameLenght = lenght
            End If
        Next
        _evaluationExplorer.ResizeExplorer(maxNameLenght)
    End Sub

    ''' <summary>
    ''' Handles every "Add ..." menu entry built in InitializeEvaluationMenu. The sender must be a
    ''' ToolStripMenuItem. The entry acts only when its tag is an EvaluationItemUIProperties with
    ''' IsExecutable set, and the new item is shown at once.
    ''' </summary>
    Protected Sub AddEvaluationItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim tempItem As EvaluationItemBase
            Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            If Not IsNothing(menuItem.Tag) AndAlso menuItem.Tag.GetType.Name = "EvaluationItemUIProperties" AndAlso (CType(menuItem.Tag, EvaluationItemUIProperties)).IsExecutable Then
                ' The class comes from _itemCreator_MenuMap, not from the tag; a submenu entry
                ' maps to its own creator's class.
                Dim className As String = _itemCreator_MenuMap(menuItem).ToString
                tempItem = CreateEvaluationItem(Me, className)
                If tempItem Is Nothing Then
                    Exit Sub
                End If
                _evaluationManager.ShowEvaluationItem(Me, tempItem.Name)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the entries inside toolbar drop-downs. It applies the same checks as
    ''' AddEvaluationItem_Click, but takes the class name from the button's tag.
    ''' </summary>
    Protected Sub toolbarSubMenuEvaluationItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim tempItem As EvaluationItemBase
            Dim button As ToolStripButton = CType(sender, ToolStripButton)
            If Not IsNothing(button.Tag) AndAlso button.Tag.GetType.Name = "EvaluationItemUIProperties" AndAlso (CType(button.Tag, EvaluationItemUIProperties)).IsExecutable Then
                tempItem = CreateEvaluationItem(Me, CType(button.Tag, EvaluationItemUIProperties).ClassName)
                If tempItem Is Nothing Then
                    Exit Sub
                End If
                _evaluationManager.ShowEvaluationItem(Me, tempItem.Name)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the active window's node in the explorer and points the help navigator at its help
    ''' topics. With no active child, the navigator shows the welcome page and the empty-evaluation
    ''' tutorial. Many handlers call this directly after dialogs to bring help back to the current
    ''' window. openIfClosed is left False, so a closed navigator stays closed.
    ''' </summary>
    Private Sub MainForm_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        Try
            If ActiveMdiChild Is Nothing Then
                X100EvalGlobal.MainForm.ShowHelpNavigator(Me, Util.HelpTopic.Welcome.ToString, "gs_emptyeval")
            Else
                Dim mdiChildBase As MDIChildBaseForm = CType(Me.ActiveMdiChild, MDIChildBaseForm)
                _evaluationExplorer.ActivateItemInEvaluationExplorer(mdiChildBase.EvaluationItemName)
                X100EvalGlobal.MainForm.ShowHelpNavigator(mdiChildBase, mdiChildBase.HelpTopic, mdiChildBase.TutorialHelpTopic, False)
                ' Mono raises no MdiChildActivate when an item window is hidden (its X only hides it): the window tells.
                RemoveHandler mdiChildBase.VisibleChanged, AddressOf MdiChild_VisibleChanged
                ' Removing the handler first keeps a single subscription, because the same child
                ' can be activated many times.
                AddHandler mdiChildBase.VisibleChanged, AddressOf MdiChild_VisibleChanged
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub MdiChild_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' BeginInvoke posts the refresh so it runs after the hide has finished, when
        ' ActiveMdiChild reflects the new state. BeginInvoke needs a window handle, hence the
        ' IsHandleCreated test.
        If Not CType(sender, Form).Visible AndAlso IsHandleCreated Then BeginInvoke(New EventHandler(AddressOf MainForm_MdiChildActivate), Me, EventArgs.Empty)
    End Sub

    Private Sub _openMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _openMenuItem.Click
        Try
            FileOpen()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _openFromDBMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _openFromDBMenuItem.Click
        Try
            FileOpenFromDB()
            ' Re-points the help navigator after the open dialog, since the active window may have
            ' changed.
            MainForm_MdiChildActivate(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _saveMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _saveMenuItem.Click
        Try
            FileSave(False)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _saveAsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _saveAsMenuItem.Click
        Try
            FileSave(True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _closeMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _closeMenuItem.Click
        Try
            FileClose()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _appendFileMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _appendFileMenuItem.Click
        Try
            FileAppend()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _appendFromDbMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _appendFromDbMenuItem.Click
        Try
            X100EvalGlobal.MainForm.ShowHelpNavigator(Me, Util.HelpTopic.Append_run.ToString, "")
            FileAppendFromDB()
            MainForm_MdiChildActivate(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Serves both export menu items: the sender chooses the export format and its dialog filter,
    ''' and any other sender returns at once. The cursor shows a wait state only during the export
    ''' itself and is reset in Finally.
    ''' </summary>
    Private Sub _exportMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _exportReportPointTableMenuItem.Click, _exportToExcelMenuItem.Click
        Try
            Dim exportType As Util.Export
            If sender Is _exportToExcelMenuItem Then
                exportType = Util.Export.Excel
            ElseIf sender Is _exportReportPointTableMenuItem Then
                exportType = Util.Export.RptTable
            Else
                Exit Sub
            End If

            Dim saveFileDialog As New SaveFileDialog
            saveFileDialog.Title = "Export"
            saveFileDialog.CheckPathExists = True
            Select Case exportType
                Case Util.Export.Excel
                    saveFileDialog.DefaultExt = "*.xls"
                    saveFileDialog.Filter = "Excel Workbook (*.xls)|*.xls"
                Case Util.Export.RptTable
                    saveFileDialog.DefaultExt = "*.rpt"
                    saveFileDialog.Filter = "Solrato Report Point File (*.rpt)|*.rpt"
            End Select

            If saveFileDialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            Select Case exportType
                Case Util.Export.Excel
                    _evaluationManager.ExportToExcel(saveFileDialog.FileName)
                Case Util.Export.XML
                    _evaluationManager.ExportToXML(saveFileDialog.FileName)
                Case Util.Export.RptTable
                    _evaluationManager.ExportReportTable(saveFileDialog.FileName)
            End Select
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Collects the print options in PrinterDialog and builds a report configuration from the file
    ''' properties, the keyword table and the chosen evaluation items. It then prints with the
    ''' "Default" layout. PrintingFinished runs in Finally on every path, including a cancelled
    ''' dialog, because Exit Sub inside Try still runs Finally.
    ''' </summary>
    Private Sub _printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _printMenuItem.Click
        Dim reportConfiguration As ReportConfiguration
        Try
            reportConfiguration = New ReportConfiguration()

            'Print Setings
            Dim layoutSectionSelection As New StringCollection

            Dim layoutFilterHtIndex As New StringCollection
            Dim printerName As String = ""

            Dim printerDialogConfig As New PrinterDialogConfiguration
            printerDialogConfig.containsFileProperties = True
            printerDialogConfig.containsKeywordTable = _evaluationManager.KeywordTableAvailable
            printerDialogConfig.evaluationItems.evalItems = _evaluationManager.EvaluationItems

            '---------------------
            ' initialize PrinterConfigMap
            If Not ActiveMdiChild Is Nothing AndAlso TypeOf ActiveMdiChild Is EvaluationManagement.MDIChildBaseForm Then
                ' With an item window active, the dialog starts on the current-window choice for
                ' that item; without one, it starts on all items and the current-window choice is
                ' disabled.
                printerDialogConfig.evaluationItems.selection = EvaluationItemSelection.Current
                printerDialogConfig.evaluationItems.currentWindowName = CType(ActiveMdiChild, EvaluationManagement.MDIChildBaseForm).EvaluationItemName
            Else
                printerDialogConfig.evaluationItems.selection = EvaluationItemSelection.All
                printerDialogConfig.evaluationItems.allowCurrentWindow = False
            End If

            Dim printerDialogBox As New PrinterDialog

            If printerDialogBox.DoModal(Me, printerName, printerDialogConfig) <> DialogResult.OK Then
                MainForm_MdiChildActivate(Me, New EventArgs)
                Exit Sub
            End If

            If printerDialogConfig.containsFileProperties Then
                _evaluationManager.DefineFilePropertiesPrintSections(reportConfiguration)
            End If
            If printerDialogConfig.containsKeywordTable Then
                _evaluationManager.DefineKeywordTablePrintSections(reportConfiguration)
            End If

            ' Current prints the active window's item, All prints every item, and Selection prints
            ' the names chosen in the dialog. None adds no item sections, leaving only the
            ' file-property and keyword sections, if chosen.
            Select Case printerDialogConfig.evaluationItems.selection
                Case EvaluationItemSelection.Current
                    Dim mdiChildBase As MDIChildBaseForm = CType(Me.ActiveMdiChild, MDIChildBaseForm)
                    _evaluationManager.DefineEvaluationItemPrintSections(mdiChildBase.EvaluationItemName, reportConfiguration)
                Case EvaluationItemSelection.All
                    For Each evalItem As EvaluationItemBase In _evaluationManager.EvaluationItems
                        _evaluationManager.DefineEvaluationItemPrintSections(evalItem, reportConfiguration)
                    Next
                Case EvaluationItemSelection.Selection
                    For Each evalItemName As String In printerDialogConfig.evaluationItems.selectedEvalItemNames
                        _evaluationManager.DefineEvaluationItemPrintSections(evalItemName, reportConfiguration)
                    Next
                Case EvaluationItemSelection.None
            End Select
            ' Read by _reportManager_PrepareReportSection while PrintReport builds the sections.
            _printTime = DateTime.Now
            reportConfiguration.ReportLayoutName = "Default"

            _reportManager.PrintReport(Me, printerName, reportConfiguration)
            MainForm_MdiChildActivate(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            _evaluationManager.PrintingFinished()
        End Try

    End Sub


    Private Sub _propertiesMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _propertiesMenuItem.Click
        Try
            FilePropertiesDialog.DoModal(Me, _evaluationManager)
            MainForm_MdiChildActivate(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the first recent entry by its database id through FileOpenFromDB, which records it on
    ''' the recent list again. The other three handlers differ only in the index.
    ''' </summary>
    Private Sub _recentFileList1MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _recentFileList1MenuItem.Click
        Try
            Dim item1 As String = _recentFileList.FileName(0)
            Dim item1Id As Long = _recentFileList.ProjectID(0)
            Dim projectItem As New ProjectItem(item1Id)

            FileOpenFromDB(projectItem)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList2MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _recentFileList2MenuItem.Click
        Try
            Dim item2 As String = _recentFileList.FileName(1)
            Dim item2Id As Long = _recentFileList.ProjectID(1)
            Dim projectItem As New ProjectItem(item2Id)

            FileOpenFromDB(projectItem)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList3MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _recentFileList3MenuItem.Click
        Try
            Dim item3 As String = _recentFileList.FileName(2)
            Dim item3Id As Long = _recentFileList.ProjectID(2)
            Dim projectItem As New ProjectItem(item3Id)

            FileOpenFromDB(projectItem)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList4MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _recentFileList4MenuItem.Click
        Try
            Dim item4 As String = _recentFileList.FileName(3)
            Dim item4Id As Long = _recentFileList.ProjectID(3)
            Dim projectItem As New ProjectItem(item4Id)

            FileOpenFromDB(projectItem)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _exitMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _exitMenuItem.Click
        Try
            Close()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _preferencesMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _preferencesMenuItem.Click
        Try
            If PreferencesDialog.DoModal(Me) = System.Windows.Forms.DialogResult.OK Then
                _evaluationManager.SetFitStatistics(X100EvalSettings.FitStatistics)
            End If
            MainForm_MdiChildActivate(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _customReportPointsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _customReportPointsMenuItem.Click
        Try
            _evaluationManager.CustomReportPoints()
            MainForm_MdiChildActivate(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _keywordTableMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _keywordTableMenuItem.Click
        Try
            _evaluationManager.KeywordTable(Me)
            MainForm_MdiChildActivate(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the kinetics or affinity model administration by loading its assembly at run time. The
    ''' sender picks "Kinetics" or "Affinity", and an unknown sender passes an empty type. The inner
    ''' Catch shows loading errors, and the help navigator is re-pointed afterwards in every case.
    ''' </summary>
    Private Sub ModelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _kineticsModelMenuItem.Click, _affinityModelsMenuItem.Click
        Try
            Dim assemblyName As String
            Dim modelType As String
            If sender Is _affinityModelsMenuItem Then
                modelType = "Affinity"
            ElseIf sender Is _kineticsModelMenuItem Then
                modelType = "Kinetics"
            Else
                modelType = ""
            End If
            Try
                Dim assemblyFileInfo As New System.IO.FileInfo(Me.GetType.Assembly.Location)
                ' The assembly is looked up next to this form's assembly, while MainForm_Load
                ' checks for it in the start-up folder.
                assemblyName = assemblyFileInfo.DirectoryName & "\" & _KINETICS_AFFINITY_ASSEMBLY_NAME
                ' Creating the instance is the whole action; the reference is not kept. The type
                ' must have a public instance constructor taking this form and the model type
                ' string.
                Dim dummy As Object = Activator.CreateInstance(Assembly.LoadFrom(assemblyName).GetType(_KINETICS_AFFINITY_MODEL_ADMINISTRATION_CLASS), BindingFlags.Instance Or BindingFlags.Public, Nothing, New Object() {Me, modelType}, Nothing)
            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Finally

            End Try
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            MainForm_MdiChildActivate(Me, New EventArgs)
        End Try
    End Sub

#Region "Window Manipulation"
    Private Sub _arrangeIconsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _arrangeIconsMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.ArrangeIcons)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cascadeMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cascadeMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.Cascade)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _tileVerticallyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tileVerticallyMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.TileVertical)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _tileHorizontallyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tileHorizontallyMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.TileHorizontal)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides every MDI child instead of closing it. Each hide raises VisibleChanged, which
    ''' re-points the help navigator for windows hooked by MainForm_MdiChildActivate.
    ''' </summary>
    Private Sub _closeAllToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles _closeAllToolStripMenuItem.Click
        Try
            For Each childForm As Form In Me.MdiChildren
                childForm.Hide()
            Next
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Unlike MainForm_MdiChildActivate, this passes openIfClosed True, so the menu reopens a
    ''' closed navigator.
    ''' </summary>
    Private Sub _helpMenuItemu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpMenuItem.Click
        Try
            ' CType on Nothing gives Nothing. An active child that is not an MDIChildBaseForm
            ' throws InvalidCastException, which the Catch shows.
            Dim mdiChildBase As MDIChildBaseForm = CType(ActiveMdiChild, MDIChildBaseForm)
            If mdiChildBase Is Nothing Then
                ShowHelpNavigator(Me, Util.HelpTopic.Welcome.ToString, "gs_emptyeval", False, True)
            Else
                ShowHelpNavigator(mdiChildBase, mdiChildBase.HelpTopic, mdiChildBase.TutorialHelpTopic, False, True)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


    Private Sub _aboutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _aboutMenuItem.Click
        Try
            AboutDialogBox.ShowDialog(Me)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region


#Region "Toolbar functionality"

    ''' <summary>
    ''' Appends a creator button. When an icon is given, its normal and disabled images are appended
    ''' to ToolbarImageList as a pair, their indexes are recorded under the class name, and the
    ''' normal one is shown. Example: with 5 images in the list, the normal icon gets index 5, the
    ''' disabled one 6, and ImageIndex becomes 7 - 2 = 5. Every icon needs a disabled icon beside
    ''' it, and each class name may be recorded only once, because Hashtable.Add throws on a repeat.
    ''' </summary>
    Private Sub AddToolbarButton(ByVal text As String, ByVal evaluationItemUIProperties As EvaluationItemUIProperties, ByVal button As ToolStripButton, ByVal diabledIcon As Icon, ByVal icon As Icon)
        'filling of _toolbarIconImageTable and _ToolbarImageList has to be synchron
        button.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        button.Text = text
        button.ToolTipText = text
        button.Tag = evaluationItemUIProperties
        If icon IsNot Nothing And button.Tag IsNot Nothing Then
            'filling of _toolbarIconImageTable and _ToolbarImageList has to be synchron
            ToolbarImageList.Images.Add(icon.ToBitmap())
            _toolbarIconImageTable.Add(CType(button.Tag, EvaluationItemUIProperties).ClassName, ToolbarImageList.Images.Count - 1)
            ToolbarImageList.Images.Add(diabledIcon.ToBitmap())
            _toolbarDisableIconImageTable.Add(CType(button.Tag, EvaluationItemUIProperties).ClassName, ToolbarImageList.Images.Count - 1)
            button.ImageIndex = ToolbarImageList.Images.Count - 2

        End If
        _toolStrip.Items.Add(button)
    End Sub

    ''' <summary>
    ''' Does the same image bookkeeping as AddToolbarButton, for a drop-down button. Here only the
    ''' icon decides whether images are added.
    ''' </summary>
    Private Sub AddToolbarDropDownButton(ByVal text As String, ByVal evaluationItemUIProperties As EvaluationItemUIProperties, ByVal dropDownButton As ToolStripDropDownButton, ByVal diabledIcon As Icon, ByVal icon As Icon)
        'filling of _toolbarIconImageTable and _ToolbarImageList has to be synchron

        dropDownButton.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        dropDownButton.Text = text
        dropDownButton.ToolTipText = text
        dropDownButton.Tag = evaluationItemUIProperties

        If icon IsNot Nothing Then
            'filling of _toolbarIconImageTable and _ToolbarImageList has to be synchron
            ToolbarImageList.Images.Add(icon.ToBitmap())
            _toolbarIconImageTable.Add(CType(dropDownButton.Tag, EvaluationItemUIProperties).ClassName, ToolbarImageList.Images.Count - 1)
            ToolbarImageList.Images.Add(diabledIcon.ToBitmap())
            _toolbarDisableIconImageTable.Add(CType(dropDownButton.Tag, EvaluationItemUIProperties).ClassName, ToolbarImageList.Images.Count - 1)

            dropDownButton.ImageIndex = ToolbarImageList.Images.Count - 2
        End If
        _toolStrip.Items.Add(dropDownButton)
    End Sub

    ''' <summary>
    ''' The separator has no tag, so _toolStrip_ItemClicked ignores clicks on it.
    ''' </summary>
    Public Sub AddItemCreatorSeparator()
        Dim separator As New ToolStripSeparator
        separator.Tag = Nothing
        _toolStrip.Items.Add(separator)
    End Sub

    ''' <summary>
    ''' Designer buttons are recognised by their string tags. Any other tagged item is treated as a
    ''' creator button whose tag is an EvaluationItemUIProperties, and a non-executable one does
    ''' nothing. A tag of another type makes the CType throw, and the error is shown. Items without
    ''' a tag are ignored.
    ''' </summary>
    Private Sub _toolStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles _toolStrip.ItemClicked
        Try
            _toolStrip.Refresh()
            If Not IsNothing(e.ClickedItem.Tag) Then
                Select Case e.ClickedItem.Tag.ToString
                    Case "OpenButton"
                        _openFromDBMenuItem_Click(_toolStrip, Nothing)
                    Case "SaveButton"
                        ' Published or read-only data cannot be saved in place, so the toolbar's
                        ' Save turns into Save As.
                        If (_evaluationManager IsNot Nothing AndAlso (_evaluationManager.PublishedMode OrElse _evaluationManager.IsEvaluationFileOpenedAsReadOnly)) Then
                            FileSave(True)
                        Else
                            FileSave(False)
                        End If
                    Case "PrintButton"
                        _printMenu_Click(_toolStrip, Nothing)
                    Case "Separator"
                        'Do nothing Separator should not cause any action
                    Case Else
                        If CType(e.ClickedItem.Tag, EvaluationItemUIProperties).IsExecutable Then
                            _toolStrip.Refresh()
                            ' Unlike the menu path, this path neither shows the new item nor
                            ' re-points the help navigator.
                            _evaluationManager.CreateEvaluationItem(Me, CType(e.ClickedItem.Tag, EvaluationItemUIProperties).ClassName)
                        End If
                End Select
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
#End Region


#Region "EvaluationItemManipulation Functionality"
    ''' <summary>
    ''' Creates an item through the manager, then re-points the help navigator. It returns whatever
    ''' the manager returns, which callers test for Nothing.
    ''' </summary>
    Private Function CreateEvaluationItem(ByVal owner As Form, ByVal className As String) As EvaluationItemBase
        Dim evaluationItemBase As EvaluationItemBase = _evaluationManager.CreateEvaluationItem(owner, className)
        MainForm_MdiChildActivate(Me, New EventArgs)
        Return evaluationItemBase
    End Function

    ''' <summary>
    ''' Edits through the manager, then re-points the help navigator at the window now active.
    ''' </summary>
    Private Sub EditEvaluationItem(ByVal owner As Form, ByVal className As String)
        _evaluationManager.EditEvaluationItem(owner, className)
        MainForm_MdiChildActivate(Me, New EventArgs)
    End Sub

    Private Sub DeleteEvaluationItem(ByVal oldName As String, ByVal newName As String)
        _evaluationManager.ChangeEvaluationItemName(oldName, newName, False)
        MainForm_MdiChildActivate(Me, New EventArgs)
    End Sub
#End Region

#Region "StatusBar Functionality"

    ''' <summary>
    ''' Rebuilds all status-bar panels from the manager's indicators, in the manager's order; it
    ''' runs whenever an indicator is added or removed.
    ''' </summary>
    Private Sub ReinitializeStatusBar()
        statusBar.Controls.Clear()
        statusBar.Panels.Clear()
        For Each indicator As StatusIndicatorItem In _evaluationManager.StatusIndicators
            statusBar.Panels.Add(New IndicatorStatusBarPanel(indicator, CType(0, StatusBarPanelAutoSize)))
        Next
    End Sub


    ''' <summary>
    ''' Owner-draws each panel; the cast holds because ReinitializeStatusBar adds only
    ''' IndicatorStatusBarPanel objects. A progress panel gets a bar proportional to its percentage.
    ''' A message panel gets its text, gray when the indicator is not activated and black when it
    ''' is.
    ''' </summary>
    Private Sub statusBar_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarDrawItemEventArgs) Handles statusBar.DrawItem
        Dim panel As IndicatorStatusBarPanel
        panel = CType(e.Panel, IndicatorStatusBarPanel)

        If panel.StatusIndicator.Type = StatusIndicatorType.Progress Then
            ' Example: a 200-pixel panel at 35 percent gives a bar 200 * 35 / 100 = 70 pixels
            ' wide.
            Dim bounds As New Rectangle(e.Bounds.Location, New Size(e.Bounds.Size.Width * panel.StatusIndicator.Progress / 100, e.Bounds.Size.Height))

            e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, bounds)

        ElseIf panel.StatusIndicator.Type = StatusIndicatorType.Message Then
            Dim boldFont As Font = CType(Font.Clone(), Font)

            If Not panel.StatusIndicator.Activated Then
                e.Graphics.DrawString(panel.StatusIndicator.Text, Font, Brushes.DarkGray, e.Bounds.Left, e.Bounds.Top)
            Else
                e.Graphics.DrawString(panel.StatusIndicator.Text, Font, Brushes.Black, e.Bounds.Left, e.Bounds.Top)
            End If
            boldFont.Dispose()
        End If

    End Sub


#End Region


#Region "Print and Layout Functionality"

    ''' <summary>
    ''' Forwards each section request together with _printTime, so every section of one job carries
    ''' the same print time.
    ''' </summary>
    Private Sub _reportManager_PrepareReportSection(ByVal sender As System.Object, ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs) Handles _reportManager.PrepareReportSection
        Try
            _evaluationManager.PrepareReportSection(e, _printTime)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region "HelpNavigator Integration"

#Region " Event Handlers"


#Region " HelpNavigator Event Handlers"

    ''' <summary>
    ''' With the navigator gone, the references are dropped, and the form widens back to the right
    ''' screen edge with its maximize box restored.
    ''' </summary>
    Private Sub _helpNavigator_NavigatorClosed(ByVal sender As Object, ByVal args As System.EventArgs) Handles _helpNavigator.NavigatorClosed
        Try
            _helpNavigator = Nothing
            _navigatorResizeEventArgs = Nothing
            UpdateWindowToMaxSizeOnGUIThread()
        Catch ex As Exception
            _navigatorException = ex
            ShowExceptionMessageOnGUIThread()
        End Try
    End Sub

    ''' <summary>
    ''' While ShowHelpNavigator is arranging windows, the event is ignored. Otherwise the size is
    ''' stored and the form is fitted to the navigator's left on the UI thread.
    ''' </summary>
    Private Sub _helpNavigator_NavigatorResized(ByVal sender As Object, ByVal args As HelpNavigator.HelpNavigatorResizeEventArgs) Handles _helpNavigator.NavigatorResized
        Try
            If Not _beginShowHelpNavigator Then
                _navigatorResizeEventArgs = args
                UpdateWindowWidthAndLocationOnGUIThread()
            End If
        Catch ex As Exception
            _navigatorException = ex
            ShowExceptionMessageOnGUIThread()
        End Try
    End Sub


#End Region

#Region " EvaluationManager Event Handlers"

    ''' <summary>
    ''' Lets the manager request help pages. A sender that is not a Form is passed on as Nothing,
    ''' and the request's OpenIfClosed decides whether a closed navigator reopens.
    ''' </summary>
    Private Sub _evaluationManager_ShowHelpNavigatorWindow(ByVal sender As Object, ByVal args As HelpNavigator.HelpNavigatorEventArgs) Handles _evaluationManager.ShowHelpNavigatorWindow
        Try
            If TypeOf sender Is Form Then
                X100EvalGlobal.MainForm.ShowHelpNavigator(CType(sender, Form), args.ContentPage, args.TutorialPage, False, args.OpenIfClosed)
            Else
                X100EvalGlobal.MainForm.ShowHelpNavigator(Nothing, args.ContentPage, args.TutorialPage, False, args.OpenIfClosed)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#End Region

#End Region


#Region "Evaluation Explorer functionality"
    ''' <summary>
    ''' For a new item, its node is expanded and selected.
    ''' </summary>
    Private Sub _evaluationManager_OnNewEvaluationItem(ByVal evaluationItemName As String) Handles _evaluationManager.OnNewEvaluationItem
        Try
            EvaluationItemChanged(True, evaluationItemName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree without expanding folders. If the removed item is no longer listed, every
    ''' item takes the collapsed branch of EvaluationItemChanged.
    ''' </summary>
    Private Sub _evaluationManager_OnRemoveEvaluationItem(ByVal evaluationItemName As String) Handles _evaluationManager.OnRemoveEvaluationItem
        Try
            EvaluationItemChanged(False, evaluationItemName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the old name is passed, so the tree is rebuilt collapsed unless an item still carries
    ''' that name.
    ''' </summary>
    Private Sub _evaluationManager_OnEditEvaluationItem(ByVal oldEvaluationItemName As String, ByVal newEvaluationItemName As String) Handles _evaluationManager.OnEditEvaluationItem
        Try
            EvaluationItemChanged(False, oldEvaluationItemName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With no name, every item is added with its folder expanded.
    ''' </summary>
    Private Sub _evaluationManager_OnUpdateAllEvaluationItems() Handles _evaluationManager.OnUpdateAllEvaluationItems
        Try
            EvaluationItemChanged(True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

#End Region

#Region "Status Bar Events"
    Private Sub _evaluationManager_StatusIndicatorChanged(ByVal indicator As StatusIndicatorItem) Handles _evaluationManager.StatusIndicatorChanged

    End Sub

    ''' <summary>
    ''' Added and removed indicators both rebuild the whole status bar; errors are only logged.
    ''' </summary>
    Private Sub _evaluationManager_StatusIndicatorAdded(ByVal indicator As StatusIndicatorItem) Handles _evaluationManager.StatusIndicatorAdded
        Try
            ReinitializeStatusBar()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    Private Sub _evaluationManager_StatusIndicatorRemoved(ByVal indicator As StatusIndicatorItem) Handles _evaluationManager.StatusIndicatorRemoved
        Try
            ReinitializeStatusBar()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub
#End Region


#Region "Evaluation Explorer & Toolstrip Events"


    ''' <summary>
    ''' When locked, the explorer is docked to the left edge in front of other docked controls. When
    ''' unlocked, it floats and the explorer's own toolstrip is brought forward. The floating height
    ''' is the status bar's Y position minus the toolbar height minus 27; for example, a status bar
    ''' at 700 and a 25-pixel toolbar give 648.
    ''' </summary>
    Private Sub _evaluationExplorer_OnLockStateAction(sender As System.Object, lockPanel As Boolean, initialize As Boolean) Handles _evaluationExplorer.OnLockStateAction
        Try
            If lockPanel Then
                _evaluationExplorer.Dock = DockStyle.Left
                _evaluationExplorer.BringToFront()
            Else
                _evaluationExplorer.Dock = DockStyle.None
                _evaluationExplorerToolStrip.BringToFront()
                _evaluationExplorer.Height = statusBar.Location.Y - _toolStrip.Height - 27
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' The explorer starts docked to the left, the same as the locked state.
    ''' </summary>
    Private Sub _evaluationExplorerToolStrip_OnToolStripInitialization(ByVal sender As Object) Handles _evaluationExplorerToolStrip.OnToolStripInitialization
        Try
            _evaluationExplorer.Dock = DockStyle.Left
            _evaluationExplorer.BringToFront()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Forwards help requests from the project manager in the same way as
    ''' _evaluationManager_ShowHelpNavigatorWindow; exceptions are not caught here.
    ''' </summary>
    Private Sub _projectManager_ShowHelpTopic(sender As Object, e As Solrato.X100.HelpNavigator.HelpNavigatorEventArgs) Handles _projectManager.ShowHelpTopic
        If TypeOf sender Is Form Then
            X100EvalGlobal.MainForm.ShowHelpNavigator(CType(sender, Form), e.ContentPage, e.TutorialPage, False, e.OpenIfClosed)
        Else
            X100EvalGlobal.MainForm.ShowHelpNavigator(Nothing, e.ContentPage, e.TutorialPage, False, e.OpenIfClosed)
        End If
    End Sub
End Class
