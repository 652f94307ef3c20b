#Region "Comment"
' Imports statements
#End Region

#Region "Imports"

Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.EvaluationManagement.EvaluationManager
Imports Solrato.S200.Evaluation.EvaluationManagement.S200EvalSettings
Imports Solrato.S200.SharedModules
Imports Solrato.S200.SharedModules.SolratoUserAccessLevels
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection
#End Region

Partial Public Class MainForm : Inherits MdiParentBaseForm


#Region "Code"

#Region "Events"
    ''' <summary>
    ''' Raised by DoCreateItem with the CreateItem action, the class name as parameter and an empty
    ''' optional parameter.
    ''' </summary>
    Friend Event OnEvaluationItemAction(ByVal sender As Object, ByVal e As EvaluationExplorerEventArgs)
    Friend Event RemoveAllEvaluationItems()
#End Region

#Region " constants"

    ''' <summary>
    ''' The assembly file name is resolved against the folder this program's own assembly was loaded
    ''' from, not against the current directory.
    ''' </summary>
    Private Const _KINETICS_AFFINITY_ASSEMBLY_NAME As String = "Solrato.S200.Evaluation.KineticsAffinity.dll"
    ''' <summary>
    ''' Full type name looked up by reflection in that assembly. Its static GetIcon method and its
    ''' public constructor taking the form and a mode text are called by name only, so renaming them
    ''' breaks the model menu icons and model windows at run time, not at compile time.
    ''' </summary>
    Private Const _KINETICS_AFFINITY_MODEL_ADMINISTRATION_CLASS As String = "Solrato.S200.Evaluation.KineticsAffinity.ModelAdministration"

#End Region

#Region "Attributes"

    ''' <summary>
    ''' Created in MainForm_Load after global initialization, so it is Nothing before then;
    ''' FileClose and UpdateUI test for that. WithEvents lets the Handles clauses in the
    ''' EvaluationManager Events region receive its notifications.
    ''' </summary>
    Private WithEvents _evaluationManager As EvaluationManager
    ''' <summary>
    ''' Backs the eight recent-file menu slots registered in MainForm_Load; the click handler of
    ''' each slot reads the index of its position, 0 for the first.
    ''' </summary>
    Private _recentFileList As Solrato.S200.SharedModules.RecentFileList

    ''' <summary>
    ''' Created in MainForm_Load on the report layouts folder. It is declared WithEvents so that its
    ''' PrepareReportSection callbacks reach _reportManager_PrepareReportSection while a report is
    ''' printed.
    ''' </summary>
    Private WithEvents _reportManager As Solrato.Windows.Forms.ReportControl.ReportManager

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds the Add entries of the evaluation menu and of the navigation panel popup from the
    ''' permissible item creators. In a first pass the creators are sorted into a tree keyed by
    ''' group index, item index, item name (kept in first-seen order) and child index, ending in a
    ''' list of creators. In a second pass that tree is walked in order, with one separator between
    ''' groups. An item name with more than one child index becomes a header with a submenu;
    ''' otherwise each creator gets its own top-level entry.
    ''' </summary>
    Private Sub InitializeEvaluationMenu()

        ' Get the evaluation items with DisplayGroupIndexes
        Dim colDisplayGroupIndex As SortedList = New System.Collections.SortedList
        Dim colDisplayIndex As SortedList
        Dim colDisplayItemName As Collection
        Dim colDisplayChildName As SortedList
        Dim colDisplayChildIndex As Collection

        Dim item As ToolStripItem
        Dim dropDownButton As ToolStripDropDownButton
        Dim drp As ToolStripDropDown
        Dim itemName As String

        Dim separatorRequired As Boolean

        Dim toolbarSubMenuEvaluationItem_ClickEventHandler As EventHandler = New EventHandler(AddressOf toolbarSubMenuEvaluationItem_Click)
        Dim mainMenuItem_ClickEventHandler As EventHandler = New EventHandler(AddressOf AddEvaluationItem_Click)

        ' First pass. The SortedList levels order their entries by the numeric index keys. The VB
        ' Collection level keeps insertion order and is keyed by DisplayItemName, so creators with
        ' the same group, item index and name share one child map.
        For Each itemCreator As Solrato.S200.Evaluation.EvaluationManagement.EvaluationItemCreator In _evaluationManager.EvaluationItemCreators
            ' Creators that are not permissible get no menu entry at all. This is why
            ' UpdateMenuesAndToolbarButtonsUIEnableState calls EvaluationMenuEnableState only for
            ' permissible creators, since that method throws when it finds no entry.
            If itemCreator.Permissible Then
                If colDisplayGroupIndex.ContainsKey(itemCreator.DisplayGroupIndex) = False Then
                    ' Each level is created the first time its key appears and is reused after
                    ' that.
                    colDisplayIndex = New SortedList()
                    colDisplayGroupIndex.Add(itemCreator.DisplayGroupIndex, colDisplayIndex)
                Else
                    colDisplayIndex = CType(colDisplayGroupIndex(itemCreator.DisplayGroupIndex), SortedList)
                End If

                If colDisplayIndex.ContainsKey(itemCreator.DisplayItemIndex) = False Then
                    colDisplayItemName = New Collection
                    colDisplayIndex.Add(itemCreator.DisplayItemIndex, colDisplayItemName)
                Else
                    colDisplayItemName = CType(colDisplayIndex(itemCreator.DisplayItemIndex), Collection)
                End If

                ' Collection.Add takes the item first and the key second, so the child map is
                ' stored under the display item name, and Contains and indexing look it up by that
                ' key.
                If colDisplayItemName.Contains(itemCreator.DisplayItemName) = False Then
                    colDisplayChildName = New SortedList()
                    colDisplayItemName.Add(colDisplayChildName, itemCreator.DisplayItemName)
                Else
                    colDisplayChildName = CType(colDisplayItemName(itemCreator.DisplayItemName), System.Collections.SortedList)
                End If

                If colDisplayChildName.ContainsKey(itemCreator.DisplayChildIndex) = False Then
                    colDisplayChildIndex = New Collection
                    colDisplayChildName.Add(itemCreator.DisplayChildIndex, colDisplayChildIndex)
                Else
                    colDisplayChildIndex = CType(colDisplayChildName(itemCreator.DisplayChildIndex), Collection)
                End If

                ' Creators that share all four keys are collected in one Collection and get one
                ' entry each, in the order in which EvaluationItemCreators enumerates them.
                colDisplayChildIndex.Add(itemCreator)
            End If
        Next

        ' Second pass. The flag starts False, so no separator comes before the first group; it is
        ' set after each group, which gives exactly one separator between consecutive groups in
        ' both the evaluation menu and the panel popup.
        separatorRequired = False
        For Each entry As System.Collections.DictionaryEntry In colDisplayGroupIndex
            colDisplayIndex = CType(entry.Value, SortedList)
            If separatorRequired Then
                _navigationPanel.AddItemCreatorSeparator()
                Me._evaluationPopUpMenuItem.DropDownItems.Add("-")
            End If
            separatorRequired = True

            ' Within a group, item indexes come in ascending order; several names under the same
            ' item index keep the order in which they were first seen.
            For Each displayItemNameEntry As System.Collections.DictionaryEntry In colDisplayIndex
                colDisplayItemName = CType(displayItemNameEntry.Value, Collection)
                For Each colDisplayChildName In colDisplayItemName
                    ' More than one child index under one item name gives a header entry with a
                    ' submenu. Example: two creators named Fit with child indexes 0 and 1 give one
                    ' header labelled Add Fit... with two submenu entries, each labelled with its
                    ' DisplayChildName.
                    If colDisplayChildName.Count > 1 Then
                        drp = New ToolStripDropDown
                        dropDownButton = New ToolStripDropDownButton
                        ' While this stays True, each creator also adds a header entry. It turns
                        ' False once a creator with ShowInToolbar has been processed, and later
                        ' creators then only add submenu entries under the last header.
                        Dim showCreatorInToolStrip As Boolean = True
                        item = Nothing


                        ' Child indexes are visited in ascending order, so submenu entries follow
                        ' DisplayChildIndex.
                        For Each dic As System.Collections.DictionaryEntry In colDisplayChildName
                            colDisplayChildIndex = CType(dic.Value, Collection)

                            For Each itemCreator As EvaluationItemCreator In colDisplayChildIndex
                                itemName = itemCreator.DisplayItemName

                                If (showCreatorInToolStrip) Then
                                    ' Add the evaluation item to the popup window
                                    Dim eviu As EvaluationItemUIProperties = New EvaluationItemUIProperties(itemCreator.DisplayChildName, itemCreator.className, itemName, itemCreator.IsEditable, itemCreator.IsRenameAble, _
                                                                                    itemCreator.IsRemovable, itemCreator.AllowMultipleInstances, False)
                                    ' The header's properties are built with IsExecutable False,
                                    ' so AddEvaluationItem_Click ignores clicks on the header
                                    ' itself; they are stored under the plain display item name.
                                    Me._evaluationItemUIPropertiesCollection.Add(itemCreator.DisplayItemName, eviu)
                                    If itemCreator.ShowInToolbar Then
                                        showCreatorInToolStrip = False
                                    End If
                                    ' The header is labelled with the item name and carries the
                                    ' non-executable properties; the child entries are added to
                                    ' its DropDown below.
                                    item = Me._evaluationPopUpMenuItem.DropDownItems.Add("Add " & itemCreator.DisplayItemName & "...", itemCreator.Icon.ToBitmap(), mainMenuItem_ClickEventHandler)
                                    item.Tag = eviu
                                End If

                                ' Every creator in this branch also gets executable properties,
                                ' stored under the key ItemName@ChildName so they cannot collide
                                ' with the header key. For example, item Fit with child Global
                                ' gives the key Fit@Global.
                                Dim eviuChild As EvaluationItemUIProperties = New EvaluationItemUIProperties(itemCreator.DisplayChildName, itemCreator.className, itemName, itemCreator.IsEditable, itemCreator.IsRenameAble, _
                                                                                    itemCreator.IsRemovable, itemCreator.AllowMultipleInstances, True)
                                Me._evaluationItemUIPropertiesCollection.Add(itemCreator.DisplayItemName & "@" & itemCreator.DisplayChildName, eviuChild)

                                ' The submenu entry and a ToolStripButton collected in drp share
                                ' one properties object as their Tag, so both kinds of click
                                ' resolve to the same class.
                                If (Not item Is Nothing) Then
                                    CType(item, System.Windows.Forms.ToolStripMenuItem).DropDown.Items.Add(itemCreator.DisplayChildName, itemCreator.Icon.ToBitmap(), mainMenuItem_ClickEventHandler).Tag = eviuChild
                                    Dim toolButton As ToolStripButton = New ToolStripButton(itemCreator.DisplayChildName, itemCreator.Icon.ToBitmap(), toolbarSubMenuEvaluationItem_ClickEventHandler)
                                    toolButton.Tag = eviuChild
                                    drp.Items.Add(toolButton)

                                End If


                                ' The panel popup lists every child as its own flat entry, Add
                                ' Item->Child..., independent of the header logic above.
                                _navigationPanel.AddEvalItemToPopUpBaseMenu("Add " & itemCreator.DisplayItemName & _
                                                                      "->" & itemCreator.DisplayChildName & _
                                                                     "...", itemCreator.className, itemCreator.Icon.ToBitmap)
                            Next
                        Next
                        dropDownButton.DropDown = drp

                    Else
                        ' With a single child index, only the creator list under the first and
                        ' only key is used, and each creator becomes a top-level executable entry.
                        colDisplayChildIndex = CType(colDisplayChildName.GetByIndex(0), Collection)
                        Dim itemCreator As EvaluationItemCreator = Nothing

                        For Each itemCreator In colDisplayChildIndex
                            ' In this branch DisplayClassName stores the class name, while the
                            ' submenu branch stores the display item name there.
                            itemName = itemCreator.className
                            ' Add the evaluation item to the popup window
                            Dim eviu As EvaluationItemUIProperties = New EvaluationItemUIProperties(itemCreator.DisplayItemName, itemCreator.className, itemName, itemCreator.IsEditable, itemCreator.IsRenameAble, _
                                                                            itemCreator.IsRemovable, itemCreator.AllowMultipleInstances, True)
                            ' Dictionary.Add throws ArgumentException for a key that already
                            ' exists, so display item names must be unique among single-entry
                            ' creators and headers.
                            Me._evaluationItemUIPropertiesCollection.Add(itemCreator.DisplayItemName, eviu)

                            item = Me._evaluationPopUpMenuItem.DropDownItems.Add("Add " & itemCreator.DisplayItemName & "...", itemCreator.Icon.ToBitmap(), mainMenuItem_ClickEventHandler)
                            item.Tag = eviu

                            ' The panel popup gets a matching flat Add Item... entry carrying the
                            ' class name.
                            _navigationPanel.AddEvalItemToPopUpBaseMenu("Add " & itemCreator.DisplayItemName & _
                                                                        "..." _
                                                                        , itemCreator.className, itemCreator.Icon.ToBitmap())

                        Next
                    End If

                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Splits the program's command line into tokens. Each call to GetQuotedString cuts the next
    ''' token off the front of the remaining text and shortens that text through its ByRef
    ''' parameter, until nothing is left. Example: the text a.bme "D:\my runs\b.bme" -s gives the
    ''' tokens a.bme, D:\my runs\b.bme and -s.
    ''' </summary>
    Public Function GetCommandLineArguments() As System.Collections.Specialized.StringCollection

        Dim commandString As String
        Dim quotedString As String
        Dim strings As New System.Collections.Specialized.StringCollection
        ' Command() returns the arguments without the program name.
        commandString = Command()
        Do While commandString.Length > 0

            quotedString = GetQuotedString(commandString)
            strings.Add(quotedString)

        Loop
        Return strings
    End Function

    ''' <summary>
    ''' this will only work for command strings used as used in XCOPY source destination [options]
    ''' this will take into account that 
    ''' fileDestination 
    ''' and 
    ''' "file Source"
    ''' options may be quoted strings
    ''' </summary>
    ''' <param name="sourceString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetQuotedString(ByRef sourceString As String) As String


        Dim commandString As String
        Dim index As Integer
        Dim startPos As Integer
        Dim endPos As Integer


        Dim returnCommandString As String
        ' Leading blanks are removed first, so several spaces between tokens are accepted;
        ' GetCommandLineArguments only calls this while the remaining text is non-empty.
        sourceString = LTrim(sourceString)

        ' A quoted token returns the text between the quotes and leaves the remainder starting
        ' just after the closing quote. Example: for "a b" c the token is a b and the remainder is
        ' " c", trimmed on the next call. Without a closing quote the token is handled as
        ' unquoted, opening quote included.
        If sourceString.Substring(0, 1) = """" Then

            ' Find closing quote if exists
            index = InStr(2, sourceString, """")
            If index > 0 Then
                ' Remove quotes
                sourceString = Mid(sourceString, 2)

                ' index is the 1-based position of the closing quote in the text before the
                ' opening quote was dropped, so the token is index - 2 characters long.
                commandString = sourceString.Substring(0, index - 2)

                ' Mid counts from 1, so starting at index skips the token and its closing quote.
                sourceString = Mid(sourceString, index)
                Return commandString
            End If
        End If

        ' find end of command
        index = InStr(sourceString, " ")
        ' An unquoted token ends at the first space. When there is no space, the whole trimmed
        ' rest is the last token and the source is emptied, which ends the caller's loop.
        If index > 0 Then
            ' Extract command
            startPos = 1
            endPos = index - 1
            ' endPos is the token length. Example: for abc def, index is 4, the token is abc and
            ' the remainder is def.
            commandString = sourceString.Substring(0, endPos)

            ' Remove trailing spaces
            sourceString = Mid(sourceString, index + 1)
            returnCommandString = commandString
        Else
            returnCommandString = Trim(sourceString)
            sourceString = ""
        End If

        Return returnCommandString
    End Function


    ''' <summary>
    ''' Opens one evaluation or result file, or several at once, and returns False when the user
    ''' cancels the dialog or declines to close the current file. An empty name shows the open
    ''' dialog; a given name, from the command line or the recent file list, is opened directly. The
    ''' current file is first closed through FileClose, which may ask to save. The new file is
    ''' opened with the UI disabled and the wait cursor shown, and the Finally restores both. If the
    ''' manager throws, the exception reaches the caller after that cleanup.
    ''' </summary>
    Private Function FileOpen(Optional ByVal fileName As String = "") As Boolean
        Dim fileNames() As String = Nothing
        If String.IsNullOrEmpty(fileName) Then
            Using openEvaluationFileDialog As OpenFileDialog = New OpenFileDialog
                ' Configure the open file dialog
                openEvaluationFileDialog.CheckFileExists = True
                openEvaluationFileDialog.CheckPathExists = True
                ' When GxpPackageInstalled is set, only one file can be picked; otherwise several
                ' files can be selected and are opened together.
                openEvaluationFileDialog.Multiselect = Not S200EvalSettings.GxpPackageInstalled
                openEvaluationFileDialog.DefaultExt = "*.bme"
                openEvaluationFileDialog.Filter = "Solrato Files (*.blr, *.bme)|*.blr;*.bme|" & _
                                                    "Solrato Result Files (*.blr)|*.blr|" & _
                                                    "Solrato S200 Evaluation Files (*.bme)|*.bme"
                openEvaluationFileDialog.FileName = fileName
                ' With GxpPackageInstalled and a forced evaluation folder, only the starting
                ' folder of the dialog is set to that folder.
                If S200EvalSettings.GxpPackageInstalled And S200EvalSettings.ForceEvaluationFilesToDirectory Then
                    openEvaluationFileDialog.InitialDirectory = S200EvalSettings.ForcedEvaluationFilesDirectory
                End If

                ' Okay, show the dialog now
                If openEvaluationFileDialog.ShowDialog(Me) <> DialogResult.OK Then
                    Return False
                End If

                fileNames = openEvaluationFileDialog.FileNames
            End Using
        Else
            fileNames = New String() {fileName}
        End If

        ' Ask for save changes
        If _evaluationManager.IsFileOpen Then
            ' If the save prompt for the current file is cancelled or the save fails, the open is
            ' abandoned and False is returned; the picked names are dropped.
            If Not FileClose(False) Then
                Return False
            End If
        End If

        Dim oldCursor As Cursor = Cursor
        Cursor = Cursors.WaitCursor
        DisableUI()
        Try

            ' Open the file
            If fileNames.Length = 1 Then
                ' Only a single opened file is recorded in the recent file list; a multi-selection
                ' goes through OpenOrAppendFiles instead.
                _recentFileList.AddFileInEval(fileNames(0))
                _evaluationManager.OpenFile(Me, fileNames(0), True)
            Else
                _evaluationManager.OpenOrAppendFiles(Me, fileNames, True)
            End If

        Finally
            ' EnableMainUI switches every top-level menu item back on, so UpdateUI has to run
            ' after it to reapply the states that depend on the open file and on the user.
            EnableUI()
            UpdateUI()
            Cursor = oldCursor
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Lets the user pick one or more result files and hands them to OpenOrAppendFiles, which
    ''' merges them into the open evaluation; the UI is disabled during the merge. Cancelling
    ''' returns False. UpdateUI enables the callers only while a file is open and not in published
    ''' mode.
    ''' </summary>
    Private Function FileAppend() As Boolean

        ' Configure the open file dialog, showing only Solrato result files *.blr
        Using openResultFileDialog As OpenFileDialog = New OpenFileDialog
            openResultFileDialog.CheckFileExists = True
            openResultFileDialog.CheckPathExists = True
            openResultFileDialog.Multiselect = True
            openResultFileDialog.Title = "Append result file"
            openResultFileDialog.DefaultExt = "*.blr"
            openResultFileDialog.Filter = "Solrato Result Files (*.blr)|*.blr"
            openResultFileDialog.FileName = ""
            If openResultFileDialog.ShowDialog(Me) <> DialogResult.OK Then
                Return False
            End If


            Dim oldCursor As Cursor = Cursor
            Cursor = Cursors.WaitCursor
            DisableUI()
            Try


                ' We are here means the user located a valid result file, so append it to the current open evaluation file
                ' and merge the item windows accordingly.
                _evaluationManager.OpenOrAppendFiles(Me, openResultFileDialog.FileNames, True)
            Finally
                EnableUI()
                UpdateUI()
                Cursor = oldCursor
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Saves the open evaluation. It asks for a name when saveAs is set, when the manager's default
    ''' name needs a dialog, or in every case when GxpPackageInstalled is set. If SaveFileAs fails,
    ''' it has already reported why; the code then jumps back to the dialog with saveAs forced on,
    ''' so the user can retry under another name until the save succeeds or is cancelled. Returns
    ''' True only after a successful save; a declined audit trail query, a cancelled dialog or an
    ''' exception all give False.
    ''' </summary>
    Private Function FileSave(ByVal saveAs As Boolean) As Boolean

        Dim needFileDialog As Boolean

        Try
            If S200EvalSettings.GxpPackageInstalled Then
                ' Saving a published file with GxpPackageInstalled set first goes through the
                ' manager's audit trail query, and declining it aborts the save.
                If Me._evaluationManager.PublishedMode Then
                    If Not _evaluationManager.DisplayAuditTrailOnSaveQuery(Me) Then
                        Return False
                    End If
                End If
            End If

            ' Ask for file name
            Dim fileName As String = _evaluationManager.CreateDefaultFileName(needFileDialog)

' Retry target. needFileDialog starts False and can only have been changed by
' CreateDefaultFileName above; on a retry saveAs is True, so the dialog reopens.
getSaveFileName:
            ' Have we already a file path or is the save-as option flagged?
            If saveAs OrElse needFileDialog OrElse S200EvalSettings.GxpPackageInstalled Then

                ' No, we have no file path stored yet, so we show the save file dialog.
                Dim saveEvaluationFileDialog As New SaveFileDialog
                ' When GxpPackageInstalled is set, CheckPathExists and NoTestFileCreate are
                ' switched off. The folder and no-overwrite rules are then enforced by
                ' saveEvaluationFileDialog_FileOk, which is passed to the helper below.
                Dim saveAPI As SaveFileDialogAPI = New SaveFileDialogAPI
                If S200EvalSettings.GxpPackageInstalled Then
                    saveEvaluationFileDialog.CheckPathExists = False
                    saveAPI.NoTestFileCreate = True
                Else
                    saveEvaluationFileDialog.CheckPathExists = True
                End If
                If S200EvalSettings.GxpPackageInstalled AndAlso S200EvalSettings.ForceEvaluationFilesToDirectory Then
                    saveEvaluationFileDialog.InitialDirectory = S200EvalSettings.ForcedEvaluationFilesDirectory
                Else
                    ' Otherwise the dialog starts in the folder of the default name, or in the
                    ' manager's default path when that name has no folder part and
                    ' GetDirectoryName gives an empty result.
                    saveEvaluationFileDialog.InitialDirectory = Path.GetDirectoryName(fileName)
                    If String.IsNullOrEmpty(saveEvaluationFileDialog.InitialDirectory) Then
                        saveEvaluationFileDialog.InitialDirectory = _evaluationManager.GetDefaultFilePath
                    End If
                End If
                saveEvaluationFileDialog.DefaultExt = "*.bme"
                saveEvaluationFileDialog.Filter = "Solrato S200 Evaluation Files (*.bme)|*.bme"

                ' Configure the save file dialog
                saveEvaluationFileDialog.FileName = Path.GetFileName(fileName)
                If S200EvalSettings.GxpPackageInstalled Then
                    ' There is no overwrite prompt in that case, because
                    ' saveEvaluationFileDialog_FileOk refuses every existing file.
                    saveEvaluationFileDialog.OverwritePrompt = False
                End If

                ' Cancelling leaves through Exit Function, which returns the default False; the
                ' Finally still runs EnableUI and UpdateUI.
                If saveAPI.ShowAPIDialogIfNecessary(Me, saveEvaluationFileDialog, AddressOf saveEvaluationFileDialog_FileOk) <> DialogResult.OK Then
                    Exit Function
                End If
                fileName = saveEvaluationFileDialog.FileName

            End If

            ' The UI stays disabled from here until the Finally re-enables it.
            DisableUI()

            ' Save the evaluation file
            If SaveFileAs(fileName) Then
                Exit Try
            Else
                saveAs = True
                GoTo getSaveFileName
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Return False
        Finally
            EnableUI()
            UpdateUI()
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Checks the name chosen in the save dialog. Setting e.Cancel keeps the dialog open so the
    ''' user can choose again. Without GxpPackageInstalled every name is accepted.
    ''' </summary>
    Private Sub saveEvaluationFileDialog_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim saveEvaluationFileDialog As SaveFileDialog
        Dim fileName As String
        saveEvaluationFileDialog = DirectCast(sender, SaveFileDialog)

        If Not S200EvalSettings.GxpPackageInstalled Then
            Return
        End If

        If S200EvalSettings.ForceEvaluationFilesToDirectory Then
            ' Both paths are made absolute and upper-cased, so the prefix test ignores case and
            ' relative segments.
            Dim fullFilePath As String = Path.GetFullPath(saveEvaluationFileDialog.FileName).ToUpper
            Dim fullBasePath As String = Path.GetFullPath(S200EvalSettings.ForcedEvaluationFilesDirectory).ToUpper
            ' The trailing separator makes the test match whole folders. With base C:\DATA, the
            ' file C:\DATA2\run.bme does not start with C:\DATA\ and is rejected, while
            ' C:\DATA\sub\run.bme passes.
            If Not (fullBasePath.EndsWith(Path.DirectorySeparatorChar)) Then
                fullBasePath += Path.DirectorySeparatorChar
            End If
            If Not fullFilePath.StartsWith(fullBasePath) Then
                ' The file lies outside the forced directory
                saveEvaluationFileDialog.InitialDirectory = S200EvalSettings.ForcedEvaluationFilesDirectory
                ' The dialog is first pointed back at the forced folder, so that folder is shown
                ' while the dialog stays open after the message.
                Util.EvalMessageBox("Evaluation files may not be saved outside the specified directory '" & S200EvalSettings.ForcedEvaluationFilesDirectory & "'.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Return
            End If
        End If

        ' This check runs after the folder rule. With GxpPackageInstalled set, any existing file
        ' is refused, even inside the forced folder, so each save has to produce a new file.
        fileName = saveEvaluationFileDialog.FileName

        ' Does the file already exist?
        If File.Exists(fileName) Then
            ' Yes it exists, so don't allow to overwrite it.
            Util.EvalMessageBox("Existing evaluation files may not be overwritten.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' Prevent not approved file names.
            e.Cancel = True
            Return
        End If
    End Sub
    ''' <summary>Save the current desktop to the given file and perform export and backup if required.</summary>
    ''' <param name="fileName">The file name to save the desktop into</param>
    ''' <returns>True if the desktop has been successfully saved, otherwise False</returns>
    Private Function SaveFileAs(ByVal fileName As String) As Boolean
        Dim retVal As Boolean = False
        Try
            ' Save the evaluation file
            If _evaluationManager.SaveFileAs(fileName) Then
                ' Only a successful manager save adds the name to the recent list and runs export
                ' and backup. A False from the manager or any exception leaves retVal False, and
                ' FileSave then offers the dialog again.
                _recentFileList.AddFileInEval(fileName)

                PerformExportAndBackup(fileName)
                retVal = True
            End If

        Catch ex As FileIOException
            ' Locked and access-denied files get a short message; other file IO errors and all
            ' other exceptions go to the exception dialog. In every case nothing propagates to
            ' FileSave.
            Select Case ex.Type
                Case FileIOExceptionType.FileLocked
                    Util.EvalMessageBox("The file is exclusively locked by another software and cannot be saved.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case FileIOExceptionType.UnauthorizedAccess
                    Util.EvalMessageBox("You don't have enough priviligies to access this folder/file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Case Else
                    ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Select

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Runs after each successful save. With GxpPackageInstalled and export enabled, the results
    ''' are exported next to the evaluation file under a name that does not overwrite an earlier
    ''' export, and may be handed to an external program. When backup is enabled, the evaluation
    ''' file, plus the export, is then backed up. Export errors are shown but do not stop the backup
    ''' step.
    ''' </summary>
    Private Sub PerformExportAndBackup(ByVal fileName As String)

        Dim exportFileName As String = ""
        If S200EvalSettings.GxpPackageInstalled AndAlso S200EvalSettings.ExportEnabled Then
            Try
                ' Check if export should be executed after saving
                Dim basePath As String
                Dim ext As String = ""
                Dim suffix As Integer = 1
                ' An export format other than Excel or XML leaves ext empty and exports nothing
                ' below.
                Select Case S200EvalSettings.ExportFormat
                    Case Util.Export.Excel
                        ext = ".xls"
                    Case Util.Export.XML
                        ext = ".xml"
                End Select
                ' The base is the evaluation file's folder plus its name without extension, and
                ' the first free name among base.ext, base_1.ext, base_2.ext and so on is used.
                ' Example: saving D:\r\run.bme while run.xls and run_1.xls exist exports to
                ' run_2.xls.
                basePath = Path.Combine(Path.GetDirectoryName(fileName), Path.GetFileNameWithoutExtension(fileName))
                exportFileName = basePath & ext
                While File.Exists(exportFileName)
                    exportFileName = basePath & "_" & suffix.ToString & ext
                    suffix += 1
                End While
                Select Case S200EvalSettings.ExportFormat
                    Case Util.Export.Excel
                        _evaluationManager.ExportToExcel(exportFileName)
                    Case Util.Export.XML
                        _evaluationManager.ExportToXML(exportFileName)
                End Select

                ' The external program gets two quoted arguments, the export file first and the
                ' evaluation file second, so paths containing spaces stay whole.
                If S200EvalSettings.StartExportProgramOnDataExport Then
                    ' Run the data export program and export last saved file name into the data export program
                    Util.StartExecutable(S200EvalSettings.ExportProgram, """" & exportFileName & """ """ & fileName & """", False)
                End If

            Catch ex As Exception
                ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Try
        End If

        If S200EvalSettings.GxpPackageInstalled AndAlso S200EvalSettings.EvaluationFileBackupEnabled Then
            If S200EvalSettings.ExportEnabled Then
                ' exportFileName is passed whenever export is enabled; it is still the empty
                ' starting value if the export step failed before a name was built.
                Util.Backup(S200EvalSettings.EvaluationFileBackupDirectory, fileName, exportFileName)
            Else
                ' Without export, only the evaluation file is backed up.
                Util.Backup(S200EvalSettings.EvaluationFileBackupDirectory, fileName, Nothing)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Closes the open evaluation after offering to save unsaved changes, and returns False,
    ''' leaving the file open, when the user cancels or the save fails. quiteMode True skips the
    ''' prompt and discards the changes. A Nothing manager, as before MainForm_Load has created it,
    ''' means there is nothing to close.
    ''' </summary>
    Private Function FileClose(Optional ByVal quiteMode As Boolean = False) As Boolean
        If _evaluationManager Is Nothing Then
            Return True
        End If

        ' check if the file is dirty before closing
        If Me._evaluationManager.IsDirty AndAlso Not quiteMode Then
            ' No closes without saving; Yes saves through FileSave, which may show its own dialog
            ' and be cancelled there; Cancel aborts the close.
            Select Case Util.EvalMessageBox("Save changes?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case System.Windows.Forms.DialogResult.No
                    ' Don't save
                Case System.Windows.Forms.DialogResult.Yes
                    If Not FileSave(False) Then
                        Return False
                    End If
                Case System.Windows.Forms.DialogResult.Cancel
                    Return False
            End Select
        End If
        ' After closing, the explorer tree is emptied and UpdateUI switches off the commands that
        ' need an open file.
        _evaluationManager.CloseFile()
        Me._navigationPanel.ClearItemsFromEvaluationExplorer()

        ' done after close file
        UpdateUI()
        Return True
    End Function

    ''' <summary>
    ''' Saves the current evaluation as a method file. The loop shows a new save dialog each round
    ''' and ends only on success or cancel. An access-denied error shows a message and asks again.
    ''' Any other exception leaves the loop after the inner Finally has restored the UI, and is
    ''' reported by the outer Catch.
    ''' </summary>
    Private Sub SaveEvaluationMethod()

        Try

            Dim fileName As String
            Do

                Dim saveAPI As SaveFileDialogAPI = New SaveFileDialogAPI
                Dim saveEvaluationMethodDialog As SaveFileDialog = New SaveFileDialog()
                If S200EvalSettings.GxpPackageInstalled Then
                    saveEvaluationMethodDialog.CheckPathExists = False
                    saveAPI.NoTestFileCreate = True
                Else
                    saveEvaluationMethodDialog.CheckPathExists = True
                End If
                saveEvaluationMethodDialog.DefaultExt = "*.evalmethod"
                saveEvaluationMethodDialog.Filter = "Solrato S200 Evaluation Methods (*.evalmethod)|*.evalmethod"
                ' With GxpPackageInstalled and a forced methods folder, the dialog starts there
                ' and SaveEvaluationMethodDialog_FileOk refuses names outside it; otherwise it
                ' starts in the manager's default path.
                If S200EvalSettings.GxpPackageInstalled And S200EvalSettings.ForceEvaluationMethodsToDirectory Then
                    saveEvaluationMethodDialog.InitialDirectory = S200EvalSettings.ForcedEvaluationMethodsDirectory
                Else
                    saveEvaluationMethodDialog.InitialDirectory = _evaluationManager.GetDefaultFilePath
                End If
                saveEvaluationMethodDialog.FileName = ""

                If saveAPI.ShowAPIDialogIfNecessary(Me, saveEvaluationMethodDialog, AddressOf SaveEvaluationMethodDialog_FileOk) <> DialogResult.OK Then
                    Exit Sub
                End If
                fileName = saveEvaluationMethodDialog.FileName

                Dim oldCursor As Cursor = Cursor
                Cursor = Cursors.WaitCursor
                DisableUI()
                Try

                    ' Exit Do inside the Try still runs the Finally, so the UI is re-enabled
                    ' before the loop ends.
                    _evaluationManager.SaveMethod(fileName)
                    Exit Do
                Catch ex As System.UnauthorizedAccessException
                    Util.EvalMessageBox("Failed to access the file '" & fileName & "'.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Finally
                    EnableUI()
                    UpdateUI()
                    Cursor = oldCursor
                End Try

            Loop

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks method file names. With GxpPackageInstalled and a forced methods folder, names
    ''' outside that folder are refused, using the same upper-cased, separator-terminated prefix
    ''' test as for evaluation files. This handler does not refuse existing files.
    ''' </summary>
    Private Sub SaveEvaluationMethodDialog_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim saveEvaluationMethodDialog As SaveFileDialog
        saveEvaluationMethodDialog = DirectCast(sender, SaveFileDialog)
        If S200EvalSettings.GxpPackageInstalled And S200EvalSettings.ForceEvaluationMethodsToDirectory Then
            Dim fullFilePath As String = Path.GetFullPath(saveEvaluationMethodDialog.FileName).ToUpper
            Dim fullBasePath As String = Path.GetFullPath(S200EvalSettings.ForcedEvaluationMethodsDirectory).ToUpper
            If Not (fullBasePath.EndsWith(Path.DirectorySeparatorChar)) Then
                fullBasePath += Path.DirectorySeparatorChar
            End If
            If Not fullFilePath.StartsWith(fullBasePath) Then
                ' The file lies outside the forced directory
                saveEvaluationMethodDialog.InitialDirectory = S200EvalSettings.ForcedEvaluationMethodsDirectory
                Util.EvalMessageBox("Evaluation methods may not be saved outside the specified directory '" & S200EvalSettings.ForcedEvaluationMethodsDirectory & "'.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disables the menus, panels, item windows and status bar through EnableMainUI and shows the
    ''' wait cursor; EnableUI is its counterpart. MainForm_Closing reads a disabled navigation panel
    ''' as a sign that this state is in effect.
    ''' </summary>
    Private Sub DisableUI()

        EnableMainUI(False)
        Cursor.Current = Cursors.WaitCursor


    End Sub

    Private Sub EnableUI()
        ' Queued window messages are processed before anything is switched back on through
        ' EnableMainUI.
        Application.DoEvents()
        EnableMainUI(True)

        ' Set focus on the new monitor screen or an evaluation item window
        ' and reset the cursor
        Dim childForm As MDIChildBaseForm = TryCast(Me.Tag, MDIChildBaseForm)
        ' A window closed meanwhile (its item removed) is not focused: Mono's Focus would recreate it.
        If Not childForm Is Nothing AndAlso childForm.Visible Then
            ' Me.Tag serves as a hand-off slot: an MDIChildBaseForm placed there gets the focus
            ' once the UI is usable again, and the slot is cleared after that. A form that is not
            ' visible stays in the slot.
            childForm.Focus()
            MaximizationWorkaround(Me, childForm)
            Me.Tag = Nothing
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Switches the form's interactive parts on or off in one layout pass. ResumeLayout is in the
    ''' Finally, so an exception cannot leave layout suspended.
    ''' </summary>
    Private Sub EnableMainUI(ByVal enabled As Boolean)
        SuspendLayout()
        Dim frm As Form

        Try
            ' Only top-level menu items are switched here, which is why callers run UpdateUI
            ' afterwards to restore the state-specific ones.
            For Each item As ToolStripItem In _mainMenu.Items
                item.Enabled = enabled
            Next
            ' When disabling, the panels' mouse-leave handling runs while they are still enabled.
            If Not enabled Then
                Me._navigationPanel.CallOnMouseLeave()
                Me._minimizedPanel.CallOnMouseLeave()
            End If
            _navigationPanel.Enabled = enabled
            _minimizedPanel.Enabled = enabled

            For Each frm In Me.ItemForms
                Try
                    ' The active child is skipped in the loop and set once after it, so it gets
                    ' the new state whether or not ItemForms contains it.
                    If Not frm Is Me.ActiveMdiChild Then
                        frm.Enabled = enabled
                    End If
                Catch ex As ArgumentException
                    ' Can occur in cases where the form is in the state of Closing
                End Try
            Next


            If Me.ActiveMdiChild IsNot Nothing Then
                Me.ActiveMdiChild.Enabled = enabled
            End If

            Me._statusBar.Enabled = enabled
        Finally
            ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the window title and the enabled and visible states of menus, panel buttons and
    ''' Add entries. It uses three inputs: whether a file is open, whether that file is in published
    ''' mode, and GxpPackageInstalled together with the current user's access level. A Nothing
    ''' manager counts as no open file. Many operations call this after they finish, so any new
    ''' command that depends on the file state needs its rule here.
    ''' </summary>
    Public Sub UpdateUI()

        ' Now update the GUI:
        ' - Enable/disable menu items
        Dim tmpIsFileOpen As Boolean
        Dim tmpIsInPublishedMode As Boolean

        If _evaluationManager Is Nothing Then
            tmpIsFileOpen = False
            tmpIsInPublishedMode = False
        Else
            tmpIsFileOpen = _evaluationManager.IsFileOpen
            tmpIsInPublishedMode = _evaluationManager.PublishedMode
        End If
        Dim oldText As String = Me.Text

        If tmpIsFileOpen Then
            Dim readOnlyText As String = ""
            ' This is reached only while a file is open, so the manager is not Nothing here.
            If Me._evaluationManager.IsEvaluationFileOpenedAsReadOnly Then
                readOnlyText = ": Read Only"
            End If
            ' Title example: "Solrato S200 Evaluation Software <version> [D:\r\run1.bme: Read
            ' Only]".
            Me.Text = ("Solrato S200 Evaluation Software " & S200EvalGlobal.applicationVersion_gb & " [" & _evaluationManager.OpenFileName & readOnlyText & "]")
        Else
            ' empty window titel
            Me.Text = "Solrato S200 Evaluation Software " & S200EvalGlobal.applicationVersion_gb
        End If
        ' The explicit update runs only when the title really changed, compared ordinally.
        If Not _evaluationManager Is Nothing AndAlso Not String.Equals(oldText, Me.Text, StringComparison.Ordinal) Then
            ' If we set the text to _evaluationManager.OpenFileName too early, it reacts on the
            ' evaluation manager's StatusIndicatorChanged event and reenters UI.UpdateUI -> stack overflow
            ' Instead, calling _evaluationManager.Update explicitely.
            Me._evaluationManager.Update(UpdateType.SystemActivityIndicator)
        End If
        ' Enable setting in all cases
        Me._filePopUpMenuItem.Enabled = True

        ' Enable file open in all cases
        Me._openMenuItem.Enabled = True

        ' Appending of result files is not allowed on published files
        Me._appendResultFileMenuItem.Enabled = tmpIsFileOpen And Not tmpIsInPublishedMode
        Me._closeMenuItem.Enabled = tmpIsFileOpen

        ' Saving files in published mode is not allowed (but once a file has been saved,
        ' the application will pass into non-published mode)
        Me._saveMenuItem.Enabled = tmpIsFileOpen AndAlso Not tmpIsInPublishedMode AndAlso Not _evaluationManager.IsEvaluationFileOpenedAsReadOnly
        ' The save buttons of the navigation and minimized panels copy the menu entry. AndAlso
        ' above keeps the read-only check from touching a Nothing manager when no file is open.
        Me._navigationPanel.SaveButtonEnabled = Me._saveMenuItem.Enabled
        Me._minimizedPanel.SaveButtonEnabled = Me._saveMenuItem.Enabled

        Me._saveAsMenuItem.Enabled = tmpIsFileOpen

        Me._applyEvaluationMethodMenuItem.Enabled = tmpIsFileOpen AndAlso Not tmpIsInPublishedMode
        Me._saveEvaluationMethodAsMenuItem.Enabled = tmpIsFileOpen AndAlso Not tmpIsInPublishedMode

        Me._printMenuItem.Enabled = tmpIsFileOpen
        Me._navigationPanel.PrintButtonEnabled = Me._printMenuItem.Enabled
        Me._minimizedPanel.PrintButtonEnabled = Me._printMenuItem.Enabled


        Me._auditTrailMenuItem.Visible = S200EvalSettings.GxpPackageInstalled
        ' The audit trail entry is visible only with GxpPackageInstalled, and enabled only for an
        ' open file in published mode.
        Me._auditTrailMenuItem.Enabled = tmpIsFileOpen AndAlso tmpIsInPublishedMode

        Me._propertiesMenuItem.Enabled = tmpIsFileOpen

        Me._exportMenuItem.Enabled = tmpIsFileOpen

        ' Published procedures and the separator after them appear only with GxpPackageInstalled,
        ' for users passing HaveAtleastRequiredAccessLevel(BIAdeveloper).
        Me._publishedProceduresMenuItem.Visible = S200EvalSettings.GxpPackageInstalled AndAlso CurrentUserAccessLevel.HaveAtleastRequiredAccessLevel(SolratoUserAccessLevels.BIAdeveloper)
        Me._separatorAfterPublishedProceduresMenuItem.Visible = S200EvalSettings.GxpPackageInstalled AndAlso CurrentUserAccessLevel.HaveAtleastRequiredAccessLevel(SolratoUserAccessLevels.BIAdeveloper)

        ' ----------------------------
        ' Evaluation menu

        Me._exitMenuItem.Enabled = True

        ' Refreshes the Add entries, popup entries and panel buttons for each item creator, using
        ' the same file-open flag.
        Me.UpdateMenuesAndToolbarButtonsUIEnableState(tmpIsFileOpen)

        ' Show the evaluation menu only when a file is open

        If tmpIsFileOpen Then
            ' The evaluation menu is hidden, not just disabled, while no file is open.
            Me._evaluationPopUpMenuItem.Visible = True
        Else
            Me._evaluationPopUpMenuItem.Visible = False
        End If

        If tmpIsFileOpen Then

            ' Custom report points are locked only for users passing
            ' HaveExacltyRequiredAccessLevel(BIAuser) on a published file; every other open-file
            ' case enables them.
            If tmpIsInPublishedMode And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.BIAuser) Then
                Me._customReportPointsMenuItem.Enabled = False
            Else
                Me._customReportPointsMenuItem.Enabled = True
            End If
        Else
            Me._customReportPointsMenuItem.Enabled = False
        End If


        Me._keywordTableMenuItem.Enabled = tmpIsFileOpen


        ' Models are always available without GxpPackageInstalled. With it, they need BIAdeveloper
        ' level and a file that is not in published mode; for example, a developer on a published
        ' file sees the entry disabled.
        If Not S200EvalSettings.GxpPackageInstalled Then

            Me._modelsMenuItem.Enabled = True

        Else

            If CurrentUserAccessLevel.HaveAtleastRequiredAccessLevel(SolratoUserAccessLevels.BIAdeveloper) And Not tmpIsInPublishedMode Then
                Me._modelsMenuItem.Enabled = True
            Else
                Me._modelsMenuItem.Enabled = False
            End If

        End If


        ' Preferences are always available without GxpPackageInstalled. With it, they are
        ' available only when HaveExacltyRequiredAccessLevel(BIAadministrator) holds. The entry
        ' and its separator are hidden whenever the entry is disabled.
        If S200EvalSettings.GxpPackageInstalled AndAlso CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.BIAadministrator) Then
            Me._preferencesMenuItem.Enabled = True
        ElseIf Not S200EvalSettings.GxpPackageInstalled Then
            Me._preferencesMenuItem.Enabled = True
        Else
            Me._preferencesMenuItem.Enabled = False

        End If

        Me._preferencesMenuItem.Visible = Me._preferencesMenuItem.Enabled
        Me._separatorBeforePreferencesMenuItem.Visible = Me._preferencesMenuItem.Enabled

        ' The kinetics summary entry and its separator are shown only when the loader reports an
        ' installation.
        If KineticsSummaryLoader.IsKineticsSummaryInstalled Then
            Me._kineticsSummaryMenuItem.Visible = True
            Me._separatorBeforeKineticsSummary.Visible = True

        Else
            Me._kineticsSummaryMenuItem.Visible = False
            Me._separatorBeforeKineticsSummary.Visible = False

        End If


        ' Set up enable/disable values at the navigation panel
        _navigationPanel.AppendEnabled = _appendResultFileMenuItem.Enabled
        ' The panel's append and keyword-table buttons copy the menu states computed above, so
        ' they have to be set after them.
        _navigationPanel.KeywordTableButtonEnabled = Me._keywordTableMenuItem.Enabled

        ' ----------------------------
        ' Window menu
        Me._windowPopUpMenuItem.Enabled = True

        Me._tileHorizontallyMenuItem.Enabled = True

        Me._tileVerticallyMenuItem.Enabled = True

        Me._cascadeMenuItem.Enabled = True

        ' Arrange icons is always hidden, although its click handler stays wired.
        Me._arrangeIconsMenuItem.Visible = False

        ' -----------------------------
        ' Help menu
        Me._helpPopUpMenuItem.Enabled = True

        Me._helpContentsMenuItem.Enabled = True

        Me._helpIndexMenuItem.Enabled = True

        ' Help on the current item is shown for any open file here; MainForm_MdiChildActivate then
        ' limits it to item windows that have a class display name.
        Me._helpOnMenuItem.Visible = tmpIsFileOpen

        Me._aboutMenuItem.Enabled = True


    End Sub

    ''' <summary>
    ''' Decides for every item creator whether a new item of its class may be created. The result
    ''' goes to the evaluation menu and to the panel popup and buttons, including the enabled or
    ''' disabled icon and the child display name as button text; header states are then derived by
    ''' EvaluationRootMenuEnableState. A file must be open. In published mode, users passing
    ''' HaveExacltyRequiredAccessLevel(BIAuser) are limited to creators with
    ''' CanBeUserCreatedInPublishedMode. After that, the UI properties collection and finally the
    ''' manager must also allow creation.
    ''' </summary>
    Private Sub UpdateMenuesAndToolbarButtonsUIEnableState(ByVal isFileOpened As Boolean)
        Dim enable As Boolean
        For Each eic As EvaluationItemCreator In _evaluationManager.EvaluationItemCreators


            If isFileOpened Then

                If _evaluationManager.PublishedMode And CurrentUserAccessLevel.HaveExacltyRequiredAccessLevel(SolratoUserAccessLevels.BIAuser) And Not eic.CanBeUserCreatedInPublishedMode Then

                    enable = False

                Else

                    enable = True
                End If
            Else
                enable = False
            End If

            ' Every entry in _evaluationItemUIPropertiesCollection with this class name overwrites
            ' enable with its AllowMultipleInstances, and the last match wins. After
            ' EvaluationItemChanged the collection holds one entry per existing item, so a class
            ' that already has an item and does not allow more is disabled, while a class without
            ' items keeps the earlier result.
            If enable And _evaluationItemUIPropertiesCollection.Count > 0 Then
                For Each eviu As EvaluationItemUIProperties In _evaluationItemUIPropertiesCollection.Values
                    If eviu.ClassName = eic.className Then
                        enable = eviu.AllowMultipleInstances
                    End If
                Next
            End If


            ' The manager decides last, and is asked only when everything above allowed creation.
            If enable Then
                enable = _evaluationManager.CanEvaluationItemBeCreated(eic.className)

            End If

            _navigationPanel.UpdatePopUpMenu(eic.className, enable)
            ' Non-permissible creators have no evaluation menu entry, and
            ' EvaluationMenuEnableState would throw for them.
            If eic.Permissible Then
                EvaluationMenuEnableState(eic.className, enable)
            End If
            _navigationPanel.ButtonEnableState(eic.className, enable)
            ' The icon is picked by the final enable value and turned into a bitmap for the panel
            ' button.
            Using buttonIcon As System.Drawing.Icon = If(enable, eic.Icon, eic.DisabledIcon)
                _navigationPanel.ButtonImage(eic.className, buttonIcon.ToBitmap)
            End Using
            _navigationPanel.ButtonText(eic.className, eic.DisplayChildName)

        Next
        EvaluationRootMenuEnableState()
    End Sub

    ''' <summary>
    ''' Finds the evaluation menu entry whose Tag holds properties of the given class and sets its
    ''' Enabled state. The search covers top-level entries and one level of submenus, and OfType
    ''' skips separators. Headers that have a submenu are not candidates themselves; their state
    ''' comes from EvaluationRootMenuEnableState. Only the first match is updated. If nothing
    ''' matches, InvalidOperationException is thrown, so every permissible creator's class must have
    ''' a tagged entry.
    ''' </summary>
    Private Sub EvaluationMenuEnableState(ByVal classname As String, ByVal enable As Boolean)
        ' The evaluation menu itself is always enabled here; whether it is visible is decided in
        ' UpdateUI.
        _evaluationPopUpMenuItem.Enabled = True

        For Each item As ToolStripMenuItem In _evaluationPopUpMenuItem.DropDownItems.OfType(Of ToolStripMenuItem)()

            Dim list As IEnumerable(Of ToolStripMenuItem)
            If (item.DropDownItems.Count > 0) Then
                list = item.DropDownItems.OfType(Of ToolStripMenuItem)()
            Else
                list = {item}
            End If

            For Each dditem As ToolStripMenuItem In list
                Dim eviu As EvaluationItemUIProperties = DirectCast(dditem.Tag, EvaluationItemUIProperties)
                ' The comparison is ordinal, so class names must match exactly, including case.
                If Not eviu Is Nothing AndAlso String.Equals(eviu.ClassName, classname, StringComparison.Ordinal) Then
                    dditem.Enabled = enable
                    Return
                End If
            Next
        Next
        Throw New InvalidOperationException("Menu item not found.")
    End Sub

    ''' <summary>
    ''' A header entry is enabled exactly when at least one of its submenu entries is; entries
    ''' without a submenu keep the state set by EvaluationMenuEnableState. This therefore has to run
    ''' after all per-class updates.
    ''' </summary>
    Private Sub EvaluationRootMenuEnableState()

        For Each item As ToolStripMenuItem In _evaluationPopUpMenuItem.DropDownItems.OfType(Of ToolStripMenuItem)()

            If item.DropDownItems.Count > 0 Then

                item.Enabled = item.DropDownItems.OfType(Of ToolStripMenuItem)().Any(Function(m) m.Enabled)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Raises OnEvaluationItemAction with CreateItem, the class name and an empty optional
    ''' parameter.
    ''' </summary>
    Private Sub DoCreateItem(ByVal className As String)
        RaiseEvent OnEvaluationItemAction(Me, New EvaluationExplorerEventArgs(EvaluationItemAction.CreateItem, className, ""))
    End Sub

    ''' <summary>
    ''' Loads the kinetics/affinity assembly from the folder of this program's assembly on each call
    ''' and returns its ModelAdministration type. Assembly.GetType gives Nothing for an unknown type
    ''' name, and LoadFrom throws when the file is missing.
    ''' </summary>
    Private Shared Function GetKineticsAffinityAssemblyType() As Type
        Dim cfi As New System.IO.FileInfo(GetType(MainForm).Assembly.Location)
        Dim kineticsAssembly As Assembly = System.Reflection.Assembly.LoadFrom(cfi.DirectoryName & Path.DirectorySeparatorChar & _KINETICS_AFFINITY_ASSEMBLY_NAME)
        Return kineticsAssembly.GetType(_KINETICS_AFFINITY_MODEL_ADMINISTRATION_CLASS)
    End Function

    ''' <summary>
    ''' Calls the static GetIcon(modeText) of that type through reflection; Nothing as the target is
    ''' what makes the call static. MainForm_Load uses it with Kinetics and Affinity for the two
    ''' model menu icons.
    ''' </summary>
    Private Shared Function GetKineticsAffinityIcon(ByVal modeText As String) As Icon
        Return DirectCast(GetKineticsAffinityAssemblyType.GetMethod("GetIcon").Invoke(Nothing, New Object() {modeText}), System.Drawing.Icon)
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gives other code access to the manager; it is Nothing until MainForm_Load has created it.
    ''' </summary>
    Public ReadOnly Property EvaluationManager() As EvaluationManager
        Get
            Return _evaluationManager
        End Get
    End Property

    ''' <summary>
    ''' The active MDI child as an MDIChildBaseForm, or Nothing when there is no active child or it
    ''' is another kind of form.
    ''' </summary>
    Private ReadOnly Property ActiveMdiItemChild() As MDIChildBaseForm
        Get
            Return TryCast(Me.ActiveMdiChild, MDIChildBaseForm)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Set just before each print job and passed to every PrepareReportSection call, so all
    ''' sections of one report carry the same time.
    ''' </summary>
    Dim _printTime As DateTime
    ''' <summary>
    ''' Holds keyed UI properties that UpdateMenuesAndToolbarButtonsUIEnableState reads.
    ''' InitializeEvaluationMenu fills it with creator entries, keyed by item name and by
    ''' ItemName@ChildName for submenu children. EvaluationItemChanged clears it and refills it with
    ''' one entry per existing item, keyed by item name. Menu entries keep their own Tag objects, so
    ''' clearing this does not change what a click does.
    ''' </summary>
    Private _evaluationItemUIPropertiesCollection As New Generic.Dictionary(Of String, EvaluationItemUIProperties)

#Region "Event Handlers"

    ''' <summary>
    ''' Startup sequence: global initialization, menu icons, the access check that may end the
    ''' application, splash screen, help file, manager, annotations, evaluation menu, report
    ''' manager, recent file list, the maximized window with its first UpdateUI, and finally the
    ''' files named on the command line. The manager has to exist before InitializeEvaluationMenu
    ''' and UpdateUI, which read its item creators and state.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Attention: Do not call any other code, except GlobalInitialization(),
        '            in MainForm_Load before GlobalInitialization() 
        '            has been called! This is part of a global initialization!
        S200EvalGlobal.GlobalInitialization(Me)

        ' Set the application icon
        Me.Icon = S200EvalGlobal.ProductIcon
        ' Both model menu icons come from the kinetics/affinity assembly through
        ' GetKineticsAffinityIcon.
        Me._kineticsModelMenuItem.Image = GetKineticsAffinityIcon("Kinetics").ToBitmap
        Me._affinityModelMenuItem.Image = GetKineticsAffinityIcon("Affinity").ToBitmap

        ' With GxpPackageInstalled, a user whose level is LevelUnknown gets a message listing the
        ' accepted groups and the application exits; Return keeps the rest of the startup from
        ' running.
        If S200EvalSettings.GxpPackageInstalled AndAlso CurrentUserAccessLevel.CurrentUserLevel = SolratoUserAccessLevels.LevelUnknown Then
            AboutDialogBox.HideSplashScreen()
            Util.EvalMessageBox("Only users that are members of any of the following groups may run this software:" & ControlChars.Lf & "   BIAuser" & ControlChars.Lf & "   BIAdeveloper" & ControlChars.Lf & "   BIAadministrator" & ControlChars.Lf & "Contact your System Administrator.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Application.Exit()
            Return
        End If

        AboutDialogBox.ShowSplashScreen(Me)

        If S200EvalSettings.GxpPackageInstalled Then
            ' Installations with and without GxpPackageInstalled use different help files from the
            ' startup folder.
            Help.HelpManager.Instance.HelpFilePath = Path.Combine(Application.StartupPath, "Solrato.S200.EvaluationX.chm")
        Else
            Help.HelpManager.Instance.HelpFilePath = Path.Combine(Application.StartupPath, "Solrato.S200.Evaluation.chm")
        End If

        ' the settings as fitStatistics and qualityControl can be changed to constants after R1
        _evaluationManager = New EvaluationManager(Me, "Solrato S200 Evaluation Software", S200EvalGlobal.applicationVersion_gb, S200EvalGlobal.APPLICATION_MAJORVER, S200EvalGlobal.APPLICATION_MINORVER, _
                                                   S200EvalSettings.GxpPackageInstalled, S200EvalSettings.FitStatistics, S200EvalSettings.ShowQualityControl, "", False)

        ' Annotation preferences are read from the evaluation files special folder before the
        ' menus are built.
        AnnotationHandler.GetPreferenceAnnoations(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.EvaluationFiles))

        ' This needs _evaluationManager for its item creators, so it must follow the constructor
        ' call above.
        InitializeEvaluationMenu()

        _reportManager = New Solrato.Windows.Forms.ReportControl.ReportManager(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.ReportLayouts), False)

        _applyEvaluationMethodMenuItem.Visible = True
        _saveEvaluationMethodAsMenuItem.Visible = True
        _separatorFile3.Visible = True
        _modelsMenuItem.Visible = True

        ' Initialize the recent file list
        _recentFileList = New RecentFileList("Solrato S200 Evaluation Software", 8)
        ' Slots are registered in order, which is what ties the first menu slot to FileName(0) and
        ' the eighth to FileName(7).
        _recentFileList.AddMenuItem(_recentFileList1MenuItem)
        _recentFileList.AddMenuItem(_recentFileList2MenuItem)
        _recentFileList.AddMenuItem(_recentFileList3MenuItem)
        _recentFileList.AddMenuItem(_recentFileList4MenuItem)
        _recentFileList.AddMenuItem(_recentFileList5MenuItem)
        _recentFileList.AddMenuItem(_recentFileList6MenuItem)
        _recentFileList.AddMenuItem(_recentFileList7MenuItem)
        _recentFileList.AddMenuItem(_recentFileList8MenuItem)

        ' Show the monitor window window into maximized screen
        Me.WindowState = FormWindowState.Maximized
        ' The window is shown maximized before the first UpdateUI and before any file from the
        ' command line is opened.
        Me.Show()

        ' Update GUI elements
        UpdateUI()

        ' Scan the command line arguments for names of 
        ' files that should be opened initially.
        Dim commandLineCol As System.Collections.Specialized.StringCollection = Me.GetCommandLineArguments
        Dim commandString As String
        Dim i As Integer
        ' Each argument except -s is opened in order through FileOpen, which first closes the file
        ' opened before it. With several file arguments the last one therefore ends up open; for
        ' example, a.bme b.bme leaves b.bme open unless the user cancels a save prompt.
        For i = 0 To commandLineCol.Count - 1
            commandString = commandLineCol(i)
            ' Recognizing -s as start option for the system manager
            If commandString <> "-s" Then
                FileOpen(commandString)
            End If
        Next

    End Sub

    ''' <summary>
    ''' A disabled navigation panel means DisableUI is in effect, so closing is refused. Otherwise
    ''' FileClose may ask to save, and answering Cancel or a failed save keeps the window open.
    ''' Exceptions are only logged, and the window then still closes.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try

            If Not _navigationPanel.Enabled Then
                e.Cancel = True
                Exit Sub
            End If

            ' Let the user save the current file (if required)
            If Not FileClose() Then
                e.Cancel = True
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Settings are saved when the main window closes, whatever led to the close.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        Try
            S200EvalSettings.SaveSettings()
        Catch ex As Exception
            ' Don't show anything, current thread is on the way to complete termination
            Beep()
            Solrato.ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the evaluation explorer and the UI properties collection from the manager's current
    ''' items, then refreshes the Add entries. A new folder starts whenever an item's group index or
    ''' display index differs from the previous item's, so folders follow the order in which the
    ''' manager lists its items. evaluationItemName controls expansion: empty means every entry uses
    ''' shouldFolderBeExpanded; a matching name uses the flag and activates that item's entry only;
    ''' any other name adds every entry collapsed.
    ''' </summary>
    Private Sub EvaluationItemChanged(ByVal shouldFolderBeExpanded As Boolean, Optional ByVal evaluationItemName As String = "")
        Dim currentGroupIndex As Integer
        Dim currentItemIndex As Integer

        Dim parentNode As System.Windows.Forms.TreeNode = Nothing
        Try
            Me._navigationPanel.BeginUpdateTreeView()
            Me._navigationPanel.ClearItemsFromEvaluationExplorer()
            _evaluationItemUIPropertiesCollection.Clear()
            For Each evn As EvaluationItemBase In Me._evaluationManager.EvaluationItems
                ' parentNode Is Nothing forces a folder for the first item even when its indices
                ' equal the starting zeros.
                If parentNode Is Nothing OrElse currentGroupIndex <> evn.DisplayGroupIndex Or _
                currentItemIndex <> evn.DisplayIndex Then

                    parentNode = Me._navigationPanel.AddFolder(evn.ClassDisplayName)

                    currentGroupIndex = evn.DisplayGroupIndex
                    currentItemIndex = evn.DisplayIndex
                End If
                Dim eviu As EvaluationItemUIProperties

                If evn.Name = evaluationItemName Then
                    eviu = New EvaluationItemUIProperties(evn.Name, evn.ClassName, evn.ClassDisplayName, evn.IsEditable, evn.IsRenameAble, evn.IsRemovable, evn.AllowMultipleInstances, True)
                    ' Item names are the keys, so they must be unique; a repeated name throws, and
                    ' the Catch below reports it.
                    _evaluationItemUIPropertiesCollection.Add(evn.Name, eviu)
                    Me._navigationPanel.AddEvalItemToEvaluationExplorer(eviu, evn, _
                                                parentNode, shouldFolderBeExpanded)
                    Me._navigationPanel.ActivateItemInEvaluationExplorer(evn.Name)
                ElseIf evaluationItemName = "" Then
                    eviu = New EvaluationItemUIProperties(evn.Name, evn.ClassName, evn.ClassDisplayName, evn.IsEditable, evn.IsRenameAble, evn.IsRemovable, evn.AllowMultipleInstances, True)
                    _evaluationItemUIPropertiesCollection.Add(evn.Name, eviu)

                    Me._navigationPanel.AddEvalItemToEvaluationExplorer(eviu, evn, _
                                                parentNode, shouldFolderBeExpanded)
                Else
                    eviu = New EvaluationItemUIProperties(evn.Name, evn.ClassName, evn.ClassDisplayName, evn.IsEditable, evn.IsRenameAble, evn.IsRemovable, evn.AllowMultipleInstances, True)
                    _evaluationItemUIPropertiesCollection.Add(evn.Name, eviu)

                    Me._navigationPanel.AddEvalItemToEvaluationExplorer(eviu, evn, _
                                                parentNode, False)

                End If
            Next

            Me._navigationPanel.EndUpdateTreeView()
            ' Creation rights are refreshed now that the collection holds the current items; the
            ' file-open flag is passed as True here.
            UpdateMenuesAndToolbarButtonsUIEnableState(True)

            ' Clearing the tree removed the selection, so the entry of the active item window is
            ' selected again.
            Dim evi As MDIChildBaseForm = ActiveMdiItemChild
            If Not evi Is Nothing Then
                Me._navigationPanel.ActivateItemInEvaluationExplorer(evi.EvaluationItemName)
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Swaps the full navigation panel for the minimized one within a single suspended layout pass;
    ''' _minimizedPanel_ExpandButtonClick does the reverse.
    ''' </summary>
    Private Sub _navigationPanel_MinimizeButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _navigationPanel.MinimizeButtonClick
        Try
            Me.SuspendLayout()
            Try
                Me._minimizedPanel.Visible = True
                Me._navigationPanel.Visible = False
            Finally
                Me.ResumeLayout()
            End Try
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _minimizedPanel_ExpandButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _minimizedPanel.ExpandButtonClick
        Try
            Me.SuspendLayout()
            Try
                Me._navigationPanel.Visible = True
                Me._minimizedPanel.Visible = False
            Finally
                Me.ResumeLayout()
            End Try
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes explorer actions on to the manager. e.Parameter carries the item name, or the class
    ''' name for CreateItem, and for RenameItem e.OptionalParameter holds the new name. EditItem
    ''' goes through EditEvaluationItem, so the explorer selection is synchronized afterwards.
    ''' CreateItem calls the manager directly, without that resync and without showing the new item.
    ''' </summary>
    Private Sub _navigationPanel_OnEvaluationItemAction(ByVal sender As Object, ByVal e As EvaluationExplorerEventArgs) Handles _navigationPanel.OnEvaluationItemAction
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
                _evaluationManager.CreateEvaluationItem((Me), e.Parameter)
        End Select
    End Sub

    ''' <summary>
    ''' Click handler for evaluation menu entries, wired in InitializeEvaluationMenu. Entries whose
    ''' Tag is not an EvaluationItemUIProperties, or is one with IsExecutable False as on submenu
    ''' headers, do nothing. Otherwise an item of the tagged class is created and its window shown;
    ''' when creation returns Nothing, nothing is shown.
    ''' </summary>
    Protected Sub AddEvaluationItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim eic As EvaluationItemUIProperties = TryCast(CType(sender, ToolStripMenuItem).Tag, EvaluationItemUIProperties)
            If Not eic Is Nothing AndAlso eic.IsExecutable Then
                Dim className As String
                Dim eib As EvaluationItemBase
                className = eic.ClassName
                eib = CreateEvaluationItem(Me, className)
                If eib Is Nothing Then
                    Exit Sub
                End If
                _evaluationManager.ShowEvaluationItem(Me, eib.Name)
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as AddEvaluationItem_Click for the ToolStripButtons built in
    ''' InitializeEvaluationMenu. The Tag is recognized by comparing its runtime type name with the
    ''' string EvaluationItemUIProperties, so renaming that class silently stops these buttons from
    ''' working.
    ''' </summary>
    Protected Sub toolbarSubMenuEvaluationItem_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim eib As EvaluationItemBase
            Dim clickedButton As ToolStripButton = CType(sender, ToolStripButton)
            If Not IsNothing(clickedButton.Tag) Then
                If clickedButton.Tag.GetType.Name = "EvaluationItemUIProperties" Then
                    If CType(clickedButton.Tag, EvaluationItemUIProperties).IsExecutable Then
                        eib = CreateEvaluationItem(Me, CType(clickedButton.Tag, EvaluationItemUIProperties).ClassName)
                        If eib Is Nothing Then
                            Exit Sub
                        End If
                        _evaluationManager.ShowEvaluationItem(Me, eib.Name)
                    End If
                End If
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Navigation panel item buttons carry the class name in ItemEventArgs, and creation and
    ''' display follow the same steps as for the menu entries.
    ''' </summary>
    Private Sub _navigationPanel_ItemButtonClick(ByVal sender As Object, ByVal e As ItemEventArgs) Handles _navigationPanel.ItemButtonClick
        Try
            Dim eib As EvaluationItemBase
            eib = CreateEvaluationItem(Me, e.ClassName)
            If eib Is Nothing Then
                Exit Sub
            End If
            _evaluationManager.ShowEvaluationItem(Me, eib.Name)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same action as the keyword table menu entry.
    ''' </summary>
    Private Sub _navigationPanel_KeywordTableButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _navigationPanel.KeywordTableButtonClick
        Try
            ' Edit keyword table
            _evaluationManager.KeywordTable(Me)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the explorer selection and the help-on entry in step with the active item window.
    ''' IsActivating blocks re-entry while ActivateItemInEvaluationExplorer runs, and the Finally
    ''' clears it even after an exception. Children that are not item windows leave both unchanged.
    ''' The method is also called directly after an item is created or edited.
    ''' </summary>
    Private Sub MainForm_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        Try
            Dim activate As MDIChildBaseForm = ActiveMdiItemChild
            If activate Is Nothing Then
                Exit Sub
            End If

            If Not Me.IsActivating Then
                Try
                    ' Set lock to avoid loops in GUI updating
                    Me.IsActivating = True
                    Me._navigationPanel.ActivateItemInEvaluationExplorer(activate.EvaluationItemName)
                    ' Help on the item is offered only when the window's class display name is not
                    ' empty.
                    Me._helpOnMenuItem.Visible = Not activate.EvaluationItemClassDisplayName = ""
                Finally
                    Me.IsActivating = False
                End Try
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks every item window to close, one after another.
    ''' </summary>
    Private Sub _closeAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeAllToolStripMenuItem.Click
        For Each frm As MDIChildBaseForm In Me.ItemForms
            frm.Close()
        Next
    End Sub
    ''' <summary>
    ''' This has no Handles clause. Any failure is reduced to a fixed message here, while
    ''' KineticsSummaryToolStripMenuItem_Click shows the exception dialog.
    ''' </summary>
    Protected Sub _kineticsSummary_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            LaunchKineticsSummary()
        Catch ex As Exception
            Util.EvalMessageBox("Unable to start Kinetics Summary application.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub _publishedProceduresMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _publishedProceduresMenuItem.Click
    End Sub

    ''' <summary>
    ''' UpdateUI enables this only for published files with GxpPackageInstalled.
    ''' </summary>
    Private Sub _auditTrailMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _auditTrailMenuItem.Click
        Try
            _evaluationManager.ShowAuditTrail(Me)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the File menu and the panel's open button; FileOpen without a name shows the open
    ''' dialog.
    ''' </summary>
    Private Sub _openMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _openMenuItem.Click, _navigationPanel.OpenClick
        Try
            FileOpen()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Save keeps the current name when the manager has one, except with GxpPackageInstalled, where
    ''' FileSave shows the dialog on every save.
    ''' </summary>
    Private Sub _saveMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveMenuItem.Click, _navigationPanel.SaveButtonClick, _minimizedPanel.SaveButtonClick
        Try
            FileSave(False)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Save As shows the dialog on every call.
    ''' </summary>
    Private Sub _saveAsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveAsMenuItem.Click
        Try
            FileSave(True)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' FileClose asks about unsaved changes; its result is not needed here.
    ''' </summary>
    Private Sub _closeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeMenuItem.Click
        Try
            FileClose()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the menu entry and the panel's append button; both are enabled only under the
    ''' rules in UpdateUI.
    ''' </summary>
    Private Sub _appendFileMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _appendResultFileMenuItem.Click, _navigationPanel.AppendClick
        Try
            FileAppend()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The method save has its own retry loop, so only unexpected errors arrive here.
    ''' </summary>
    Private Sub _saveEvaluationMethodAsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveEvaluationMethodAsMenuItem.Click
        Try
            SaveEvaluationMethod()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves three export entries. The sender picks the format, and an unknown sender
    ''' does nothing. The dialog proposes the open file's full path without its last extension and
    ''' starts in that file's folder, or in the current directory when the folder is empty. With
    ''' GxpPackageInstalled, existing files are refused by the inline FileOk handler instead of the
    ''' overwrite prompt. The export runs with the UI disabled, and the Finally re-enables it.
    ''' </summary>
    Private Sub _exportMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _exportResultsToExcelMenuItem.Click, _exportResultsToXMLMenuItem.Click, _exportReportPointTableMenuItem.Click
        Try
            Dim exportType As Util.Export
            If sender Is _exportResultsToExcelMenuItem Then
                exportType = Util.Export.Excel
            ElseIf sender Is _exportResultsToXMLMenuItem Then
                exportType = Util.Export.XML
            ElseIf sender Is _exportReportPointTableMenuItem Then
                exportType = Util.Export.RptTable
            Else
                Exit Sub
            End If

            ' Select the specific target path
            Using exportFileDialog As New SaveFileDialog
                Dim fileName As String
                Dim exportFilePath As String
                Dim saveAPI As SaveFileDialogAPI = New SaveFileDialogAPI
                If S200EvalSettings.GxpPackageInstalled Then
                    exportFileDialog.CheckPathExists = False
                    saveAPI.NoTestFileCreate = True
                Else
                    exportFileDialog.CheckPathExists = True
                End If
                exportFileDialog.Title = "Export"
                exportFileDialog.CheckPathExists = True
                Select Case exportType
                    Case Util.Export.Excel
                        exportFileDialog.DefaultExt = "*.xls"
                        exportFileDialog.Filter = "Excel Workbook (*.xls)" & "|*.xls"

                    Case Util.Export.XML
                        exportFileDialog.DefaultExt = "*.xml"
                        exportFileDialog.Filter = "XML Text File (*.xml)|*.xml"

                    Case Util.Export.RptTable
                        exportFileDialog.DefaultExt = "*.rpt"
                        exportFileDialog.Filter = "Solrato Report Point File (*.rpt)|*.rpt"

                End Select
                fileName = _evaluationManager.OpenFileName
                ' GetFileNameWithoutExtension keeps the folder part, so the proposal is a full
                ' path, such as D:\r\run1 for D:\r\run1.bme.
                exportFileDialog.FileName = GetFileNameWithoutExtension(fileName)

                exportFilePath = System.IO.Path.GetDirectoryName(fileName)
                If Not String.IsNullOrEmpty(exportFilePath) Then
                    exportFileDialog.InitialDirectory = exportFilePath
                Else
                    exportFileDialog.InitialDirectory = System.Environment.CurrentDirectory
                End If

                If S200EvalSettings.GxpPackageInstalled Then
                    exportFileDialog.OverwritePrompt = False
                End If

                ' Configure the export file dialog to show only export files.
                If saveAPI.ShowAPIDialogIfNecessary(Me, exportFileDialog, _
                    Sub(okSender As Object, okEventArgs As System.ComponentModel.CancelEventArgs)
                        ' Runs when the user confirms a name: with GxpPackageInstalled, an
                        ' existing file cancels the confirmation and the dialog stays open.
                        If S200EvalSettings.GxpPackageInstalled Then
                            If File.Exists(CType(okSender, SaveFileDialog).FileName) Then
                                Util.EvalMessageBox("Existing export files may not be overwritten.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                okEventArgs.Cancel = True
                            End If
                        End If
                    End Sub) <> DialogResult.OK Then
                    Exit Sub
                End If

                Dim oldCursor As Cursor = Cursor
                Cursor = Cursors.WaitCursor
                DisableUI()
                Try
                    ' Export the file according to the chosen format
                    Select Case exportType
                        Case Util.Export.Excel
                            _evaluationManager.ExportToExcel(exportFileDialog.FileName)

                        Case Util.Export.XML
                            _evaluationManager.ExportToXML(exportFileDialog.FileName)

                        Case Util.Export.RptTable
                            _evaluationManager.ExportReportTable(exportFileDialog.FileName)
                    End Select
                Finally
                    EnableUI()
                    UpdateUI()
                    Cursor = oldCursor
                End Try
            End Using
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes everything from the last dot onward. InStr is called again from each dot it finds
    ''' until no further dot appears, so pos ends on the 1-based position of the last dot. Example:
    ''' run.v2.bme has dots at 4 and 7, giving run.v2. Without any dot the input is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetFileNameWithoutExtension(ByVal fileName As String) As String
        Dim pos As Integer
        Dim index As Integer
        Do
            index = InStr(pos + 1, fileName, ".")
            If index = 0 Then
                Exit Do
            End If
            pos = index
        Loop

        If pos > 0 Then
            GetFileNameWithoutExtension = fileName.Substring(0, pos - 1)
        Else
            GetFileNameWithoutExtension = fileName
        End If
    End Function

    ''' <summary>
    ''' Only unexpected errors reach this Catch; a cancelled or incompatible method simply returns
    ''' from ApplyEvaluationMethod.
    ''' </summary>
    Private Sub _applyEvaluationMethodMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _applyEvaluationMethodMenuItem.Click
        Try
            ApplyEvaluationMethod()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick a method file and applies it to the open evaluation. The loop reopens the
    ''' same file dialog whenever the method dialog answers Retry. If
    ''' CheckEvaluationMethodCompatibility rejects the file, the command ends without applying
    ''' anything. The method is applied from the method dialog's FileName with the UI disabled, and
    ''' UpdateUI follows EnableUI.
    ''' </summary>
    Private Sub ApplyEvaluationMethod()
        Dim evaluationMethodDialog As OpenFileDialog
        Dim htmlPreview As String
        Dim methodDialog As OpenEvalMethodDialog


        ' Apply the evaluation method
        ' Create and show thr file dialog, whichs extension filter is set to
        ' '*.evalmethod' on default.

        evaluationMethodDialog = New OpenFileDialog
        evaluationMethodDialog.Filter = "Solrato S200 Evaluation Methods (*.evalmethod)|*.evalmethod"
        evaluationMethodDialog.CheckFileExists = True
        evaluationMethodDialog.CheckPathExists = True
        evaluationMethodDialog.Multiselect = False
        evaluationMethodDialog.DefaultExt = "*.evalmethod"
        ' With GxpPackageInstalled and a forced methods folder, the dialog starts in that folder.
        If S200EvalSettings.GxpPackageInstalled And S200EvalSettings.ForceEvaluationMethodsToDirectory Then
            evaluationMethodDialog.InitialDirectory = S200EvalSettings.ForcedEvaluationMethodsDirectory
        End If

        Dim result As DialogResult
        Do
            ' Only Cancel ends the command here; any other result continues with the chosen file.
            If evaluationMethodDialog.ShowDialog(Me) = DialogResult.Cancel Then
                Return
            End If

            ' Check wether the file requested can be loaded with the actual evaluation software (version)
            If Not _evaluationManager.CheckEvaluationMethodCompatibility(evaluationMethodDialog.FileName) Then
                Exit Sub
            End If

            ' If a preview of the evaluation method is available, it should be
            ' shown in the evaluation method dialog.
            ' So, show it.
            htmlPreview = _evaluationManager.GetPreviewTextHTML(Me, evaluationMethodDialog.FileName)

            methodDialog = New OpenEvalMethodDialog(evaluationMethodDialog.FileName, htmlPreview, EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.ReportLayouts))
            methodDialog.Icon = Me.Icon
            result = methodDialog.ShowDialog(Me)
        Loop While result = DialogResult.Retry

        ' Retry never reaches this point; Cancel from the method dialog stops here, and any other
        ' result applies the method.
        If result = DialogResult.Cancel Then
            Return
        End If
        Try
            DisableUI()
            ' Apply evaluation method
            _evaluationManager.OpenMethod(Me, methodDialog.FileName, False)

        Finally
            EnableUI()
            UpdateUI()
        End Try
    End Sub

    ''' <summary>
    ''' Prints the evaluation through the report manager. The PrinterDialogConfiguration starts with
    ''' file properties on, the audit trail only in published mode and the keyword table when one is
    ''' available. The current item window is preselected if there is one; otherwise all items are,
    ''' with the current-window choice disabled. After the user confirms, the chosen sections are
    ''' defined on the report configuration and printed with the layout from the dialog.
    ''' PrintingFinished runs in the Finally on every path, including a cancelled dialog.
    ''' </summary>
    Private Sub _printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _printMenuItem.Click, _navigationPanel.PrintButtonClick, _minimizedPanel.PrintButtonClick
        Try

            Dim reportEngineConfiguration As New Solrato.Windows.Forms.ReportControl.ReportConfiguration
            Dim selectedItemNames As New System.Collections.Specialized.StringCollection
            Dim allItemNames As New System.Collections.Specialized.StringCollection
            Dim layoutName As String = ""
            Dim printConfiguration As New PrinterDialogConfiguration


            printConfiguration.containsFileProperties = True
            printConfiguration.containsAuditTrail = _evaluationManager.PublishedMode
            printConfiguration.containsKeywordTable = _evaluationManager.KeywordTableAvailable
            printConfiguration.evaluationItems.evalItems = _evaluationManager.EvaluationItems
            Dim eib As MDIChildBaseForm = ActiveMdiItemChild
            ' Set the evaluation item selection
            ' The current window is the active item window or if none is available, all items are selected
            If Not eib Is Nothing Then

                printConfiguration.evaluationItems.selection = EvaluationItemSelection.Current
                printConfiguration.evaluationItems.currentWindowName = eib.EvaluationItemName
            Else

                printConfiguration.evaluationItems.selection = EvaluationItemSelection.All

                printConfiguration.evaluationItems.allowCurrentWindow = False
            End If
            Dim rd As New PrinterDialog
            ' layoutName is passed to the dialog and then on to PrintReport.
            If rd.DoModal(Me, layoutName, printConfiguration) <> DialogResult.OK Then
                Return
            End If

            _evaluationManager.DefineDefaultPrintSections(reportEngineConfiguration, printConfiguration.containsFileProperties, printConfiguration.containsAuditTrail, printConfiguration.containsKeywordTable)

            Select Case printConfiguration.evaluationItems.selection

                Case EvaluationItemSelection.Current

                    ' The Current choice uses the item window captured before the dialog; when
                    ' there is none, no item sections are added.
                    If Not eib Is Nothing Then
                        _evaluationManager.DefineEvaluationItemPrintSections(eib.EvaluationItemName, reportEngineConfiguration)

                    End If
                Case EvaluationItemSelection.All

                    For Each evaluationItem As EvaluationItemBase In _evaluationManager.EvaluationItems

                        _evaluationManager.DefineEvaluationItemPrintSections(evaluationItem, reportEngineConfiguration)

                    Next
                Case EvaluationItemSelection.Selection
                    For Each entry As String In printConfiguration.evaluationItems.selectedEvalItemNames
                        _evaluationManager.DefineEvaluationItemPrintSections(entry, reportEngineConfiguration)
                    Next

                Case EvaluationItemSelection.None
                    ' Don't define any print sections
            End Select

            _printTime = DateTime.Now

            reportEngineConfiguration.ReportLayoutName = "Default"

            Me._reportManager.PrintReport(Me, layoutName, reportEngineConfiguration)


        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)

        Finally

            _evaluationManager.PrintingFinished()
        End Try
    End Sub


    Private Sub _propertiesMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _propertiesMenuItem.Click
        Try
            FilePropertiesDialog.DoModal(Me, _evaluationManager)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The recent-file slots one to eight open FileName(0) to FileName(7). FileOpen with a name
    ''' skips the dialog but still closes the current file first.
    ''' </summary>
    Private Sub _recentFileList1MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList1MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(0)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList2MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList2MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(1)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList3MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList3MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(2)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList4MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList4MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(3)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList5MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList5MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(4)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList6MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList6MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(5)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList7MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList7MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(6)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _recentFileList8MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recentFileList8MenuItem.Click
        Try
            Dim recentFile As String
            recentFile = _recentFileList.FileName(7)
            ' Open the specific file
            FileOpen(recentFile)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing goes through MainForm_Closing, which can still be cancelled at the save prompt.
    ''' </summary>
    Private Sub _exitMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _exitMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Preferences run with the UI disabled. On OK, the fit statistics and quality control settings
    ''' are passed on to the manager. The Finally re-enables the UI without calling UpdateUI.
    ''' </summary>
    Private Sub _preferencesMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _preferencesMenuItem.Click
        Try
            DisableUI()

            If PreferencesDialogBox.DoModal(Me) = DialogResult.OK Then

                ' Read back the new state for fit statistics and calculation of quality control
                _evaluationManager.SetFitStatistics(S200EvalSettings.FitStatistics)
                _evaluationManager.SetQualityControl(S200EvalSettings.ShowQualityControl)
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            EnableUI()
        End Try
    End Sub


    Private Sub _customReportPointsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _customReportPointsMenuItem.Click
        Try
            _evaluationManager.CustomReportPoints()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same action as the navigation panel's keyword table button.
    ''' </summary>
    Private Sub _keywordTableMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _keywordTableMenuItem.Click
        Try
            ' Edit keyword table
            _evaluationManager.KeywordTable(Me)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the kinetics or affinity model administration by constructing the ModelAdministration
    ''' type through reflection, passing this form and a mode text that the sender selects. The
    ''' created object is not kept here. A missing assembly, type or constructor ends up in the
    ''' exception dialog.
    ''' </summary>
    Private Sub KineticsAffinityModelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _affinityModelMenuItem.Click, _kineticsModelMenuItem.Click
        Try
            Dim mType As Type = GetKineticsAffinityAssemblyType()
            Dim modeText As String
            If sender Is _affinityModelMenuItem Then
                modeText = "Affinity"
            ElseIf sender Is _kineticsModelMenuItem Then
                modeText = "Kinetics"
            Else
                modeText = ""
            End If

            ' The binding flags limit the search to public instance constructors.
            System.Activator.CreateInstance(mType, BindingFlags.Instance Or BindingFlags.Public, Nothing, New Object() {Me, modeText}, Nothing)

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub KineticsSummaryToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _kineticsSummaryMenuItem.Click
        Try
            LaunchKineticsSummary()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the kinetics summary for the open evaluation, which has to be saved as a .bme file
    ''' first. An open .blr file or unsaved changes bring up a Yes/No/Cancel prompt: Yes saves and
    ''' reads the possibly new name, No continues unchanged, Cancel stops. If the open file still
    ''' does not end in .bme, an information message is shown instead. Example: with D:\r\run1.blr
    ''' open and the answer No, nothing is started. With no file open, the summary starts with
    ''' Nothing.
    ''' </summary>
    Private Sub LaunchKineticsSummary()
        Dim evaluationDataFileName As String = Nothing
        If KineticsSummaryLoader.IsKineticsSummaryInstalled Then
            If Not Me._evaluationManager Is Nothing And Me._evaluationManager.IsFileOpen Then
                evaluationDataFileName = Me._evaluationManager.OpenFileName
            End If

            'if there is an open Result file, save it as a BME
            If (Not String.IsNullOrEmpty(evaluationDataFileName) AndAlso
                evaluationDataFileName.ToUpper.EndsWith(".BLR") OrElse
               Me._evaluationManager.IsDirty) Then
                Select Case Util.EvalMessageBox(My.Resources.MESSAGE_KINETICS_SUMMARY_SAVE, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                    Case System.Windows.Forms.DialogResult.Yes
                        If Not FileSave(False) Then
                            Exit Sub
                        End If
                        ' The name is read again because the save may have stored the file under a
                        ' new name.
                        evaluationDataFileName = Me._evaluationManager.OpenFileName
                    Case System.Windows.Forms.DialogResult.No
                        ' Don't save 
                    Case System.Windows.Forms.DialogResult.Cancel
                        Exit Sub
                End Select
            End If

            'if there is an open Evaluation file make sure a *.BME has been saved
            If Not String.IsNullOrEmpty(evaluationDataFileName) AndAlso
            evaluationDataFileName.ToUpper.EndsWith(".BME") = False Then
                Util.EvalMessageBox(My.Resources.MESSAGE_KINETICS_SUMMARY_EVALUATION_FILES, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                ' Start failures show a fixed message rather than the exception.
                KineticsSummaryLoader.StartKineticsSummary(evaluationDataFileName)

            Catch ex As Exception
                Util.EvalMessageBox(My.Resources.MESSAGE_KINETICS_SUMMARY_UNABLE_TO_START, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Util.EvalMessageBox(My.Resources.MESSAGE_KINETICS_SUMMARY_NOT_INSTALLED, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' The Window menu layout commands map directly onto LayoutMdi; UpdateUI always hides arrange
    ''' icons.
    ''' </summary>
    Private Sub _arrangeIconsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _arrangeIconsMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.ArrangeIcons)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cascadeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cascadeMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.Cascade)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _tileVerticallyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tileVerticallyMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.TileVertical)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _tileHorizontallyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tileHorizontallyMenuItem.Click
        Try
            Me.LayoutMdi(MdiLayout.TileHorizontal)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpContentsMenuItemu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpContentsMenuItem.Click
        Try
            Help.HelpManager.Instance.ShowHelp(Me, HelpNavigator.TableOfContents)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpIndexMenuItemu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpIndexMenuItem.Click
        Try
            Help.HelpManager.Instance.ShowHelpIndex(Me)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The help topic comes from the active item window; without one the click does nothing.
    ''' </summary>
    Private Sub _helpOnMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpOnMenuItem.Click
        Dim modelForm As MDIChildBaseForm = ActiveMdiItemChild
        If Not modelForm Is Nothing Then
            Try
                Help.HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, modelForm.HelpTopic)

            Catch ex As Exception
                Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            End Try
        End If
    End Sub

    Private Sub _aboutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _aboutMenuItem.Click
        Try
            AboutDialogBox.ShowDialog(Me)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region "EvaluationManager Events"
    ''' <summary>
    ''' Creates an item through the manager and then runs MainForm_MdiChildActivate directly, so the
    ''' explorer selection follows whichever window is active after the creation. The manager's
    ''' result is returned as is, including Nothing.
    ''' </summary>
    Private Function CreateEvaluationItem(ByVal owner As MdiParentBaseForm, ByVal className As String) As EvaluationItemBase

        Dim item As EvaluationItemBase
        item = _evaluationManager.CreateEvaluationItem(owner, className)

        MainForm_MdiChildActivate(Me, New EventArgs)
        Return item
    End Function

    ''' <summary>
    ''' Follows the same pattern for editing. The navigation panel passes its e.Parameter as the
    ''' second argument.
    ''' </summary>
    Private Sub EditEvaluationItem(ByVal owner As MdiParentBaseForm, ByVal className As String)
        _evaluationManager.EditEvaluationItem(owner, className)
        MainForm_MdiChildActivate(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Renames oldName to newName through the manager, then synchronizes the explorer selection.
    ''' </summary>
    Private Sub DeleteEvaluationItem(ByVal oldName As String, ByVal newName As String)

        _evaluationManager.ChangeEvaluationItemName(oldName, newName, False)

        MainForm_MdiChildActivate(Me, New EventArgs)

    End Sub
    ''' <summary>
    ''' Rebuilds the status bar from scratch with one owner-drawn panel per manager status
    ''' indicator, in the manager's order; this runs whenever indicators are added or removed.
    ''' </summary>
    Private Sub ReinitializeStatusBar()
        ' Remove existing items
        Me._statusBar.Controls.Clear()
        Me._statusBar.Panels.Clear()

        Dim sii As StatusIndicatorItem
        For Each sii In Me._evaluationManager.StatusIndicators
            Me._statusBar.Panels.Add(New IndicatorStatusBarPanel(Me, sii, StatusBarPanelAutoSize.None))
        Next

    End Sub

    ''' <summary>
    ''' Owner draw for the indicator panels. A progress indicator fills a bar from the left edge in
    ''' proportion to its percent value, and no text is drawn for it. Example: a 150 pixel panel at
    ''' 33 gives 49.5, which CInt rounds to 50 pixels. An on/off indicator draws its text dark gray
    ''' when activated and black otherwise.
    ''' </summary>
    Private Sub statusBar_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.StatusBarDrawItemEventArgs) Handles _statusBar.DrawItem
        Try
            Dim sbPanel As IndicatorStatusBarPanel = CType(e.Panel, IndicatorStatusBarPanel)
            If sbPanel.StatusIndicator.Type = StatusIndicatorType.Progress Then
                ' The text should be drawn in left aligned style
                Dim progressRect As New System.Drawing.Rectangle(e.Bounds.Location, New Size(CInt(e.Bounds.Size.Width * sbPanel.StatusIndicator.Progress / 100), e.Bounds.Size.Height))
                e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, progressRect)
            ElseIf sbPanel.StatusIndicator.Type = StatusIndicatorType.OnOff Then
                ' The text should be drawn in centered style
                Using clonedFont As Font = CType(Me.Font.Clone, Font)
                If sbPanel.StatusIndicator.Activated Then
                    e.Graphics.DrawString(sbPanel.StatusIndicator.Text, Me.Font, Brushes.DarkGray, e.Bounds.Left, e.Bounds.Top)

                Else
                    e.Graphics.DrawString(sbPanel.StatusIndicator.Text, Me.Font, Brushes.Black, e.Bounds.Left, e.Bounds.Top)
                End If
                End Using
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each section prepared during PrintReport gets the time taken in _printMenu_Click.
    ''' </summary>
    Private Sub _reportManager_PrepareReportSection(ByVal sender As Object, ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs) Handles _reportManager.PrepareReportSection
        Try
            _evaluationManager.PrepareReportSection(e, _printTime, False)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the manager use the same DisableUI and EnableUI pair as the form itself.
    ''' </summary>
    Private Sub _evaluationManager_DisableMainGUI() Handles _evaluationManager.DisableMainGUI
        DisableUI()
    End Sub

    Private Sub _evaluationManager_EnableMainGUI() Handles _evaluationManager.EnableMainGUI
        EnableUI()
    End Sub

    ''' <summary>
    ''' For a new item, the explorer is rebuilt with that item's folder expanded and its entry
    ''' activated; errors here are only logged.
    ''' </summary>
    Private Sub _evaluationManager_OnNewEvaluationItem(ByVal evaluationItemName As String) Handles _evaluationManager.OnNewEvaluationItem
        Try
            EvaluationItemChanged(True, evaluationItemName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removal passes the removed name. If the item is no longer listed, no entry matches, and
    ''' every entry is added collapsed.
    ''' </summary>
    Private Sub _evaluationManager_OnRemoveEvaluationItem(ByVal evaluationItemName As String) Handles _evaluationManager.OnRemoveEvaluationItem
        Try
            EvaluationItemChanged(False, evaluationItemName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Editing rebuilds with the old name. It matches an entry only if the name did not change;
    ''' otherwise every entry is added collapsed.
    ''' </summary>
    Private Sub _evaluationManager_OnEditEvaluationItem(ByVal oldEvaluationItemName As String, ByVal newEvaluationItemName As String) Handles _evaluationManager.OnEditEvaluationItem
        Try
            EvaluationItemChanged(False, oldEvaluationItemName)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A full update rebuilds with an empty name, so every folder is expanded.
    ''' </summary>
    Private Sub _evaluationManager_OnUpdateAllEvaluationItems() Handles _evaluationManager.OnUpdateAllEvaluationItems
        Try
            EvaluationItemChanged(True)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    Private Sub _evaluationManager_StatusIndicatorChanged(ByVal indicator As StatusIndicatorItem) Handles _evaluationManager.StatusIndicatorChanged
        ' Update the status bar
        ' Control will be done by status bar default message handler.
    End Sub

    ''' <summary>
    ''' ReinitializeStatusBar rebuilds every panel, so panels for the other indicators are recreated
    ''' as well.
    ''' </summary>
    Private Sub _evaluationManager_StatusIndicatorAdded(ByVal indicator As StatusIndicatorItem) Handles _evaluationManager.StatusIndicatorAdded
        Try
            ' When a new indicator has been added, we have to re-init the status bar completely
            ReinitializeStatusBar()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    Private Sub _evaluationManager_StatusIndicatorRemoved(ByVal indicator As StatusIndicatorItem) Handles _evaluationManager.StatusIndicatorRemoved
        Try
            ' When an indicator has been removed, we have to re-init the status bar completely
            ReinitializeStatusBar()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

#End Region


#End Region


End Class
