' Runs the keyword table dialog. Its Add, Edit and Remove buttons open an AddKeywordForm in the
' matching mode, and the results go to the owner by raising events instead of changing the
' KeywordTable here. Keyword column names are built as injection number, injection name and
' keyword joined by underscores, and the helper functions split or rebuild those names so the
' dialog's combo boxes list only the keywords of the chosen injection. Edit and Remove store the
' full column names in fields before opening the dialog, because the combo-box handler reads those
' fields later while the dialog is open.
Imports System.ComponentModel
Imports System.ComponentModel.Design

Imports Solrato.Data.DataManagementBase
Imports Solrato.X100.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid
Imports System.Globalization

Friend Class KeywordTableForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    '----------------------------------------------------------------------
    ' private variables
    Private WithEvents _addKeywordForm As AddKeywordForm

    ''' <summary>
    ''' Supplied only by the parameterized constructor. InitControlsEnableStatus, the button
    ''' handlers and the help calls all read it, so Init must not run on an instance built with the
    ''' parameterless constructor.
    ''' </summary>
    Private _keywordTableInstance As KeywordTable

    ''' <summary>
    ''' Bare keyword names with no injection prefix, without duplicates, rebuilt by
    ''' RemoveInjectionNameFromKeywords for Edit. _removableKeywords is the matching list for
    ''' Remove.
    ''' </summary>
    Private _editableKeywords As New ArrayList
    Private _removableKeywords As New ArrayList
    ''' <summary>
    ''' Full column names such as "3_Inj_Conc", kept so the combo-box handler can filter keywords by
    ''' injection. Each one is overwritten each time its button is used.
    ''' </summary>
    Private _editableKeywordsWithInjectRef As New ArrayList
    Private _removableKeywordsWithInjectRef As New ArrayList
    ''' <summary>
    ''' Filled on each Add click and read by the Add branch of UpdateKeywordComboBoxesWithNewContent
    ''' to hide predefined keywords already present for an injection.
    ''' </summary>
    Private _preDefinedKeywordsWithInjectRef As New ArrayList
    Private _fileContainsAtLeastTwoSampleInject As Boolean
    Private _warningMessage As String

    Friend Const KEYWORD_TABLE_TITLE As String = "Keyword Table"
    Private Const REMOVE_KEYWORD_TITLE As String = "Remove Keyword"
    Private Const RENAME_KEYWORD_TITLE As String = "Rename Keyword"
    ''' <summary>
    ''' Index of the unit column in _concentrationUnitGrid, checked by the cell-validation handler.
    ''' </summary>
    Private Const COLUMN_UNIT As Integer = 2
    Private Const NO_KEYWORDS_TO_REMOVE As String = "There are no allowed keywords to remove."
    Private Const NO_KEYWORDS_TO_RENAME As String = "There are no allowed keywords to rename."

    '-----------------------------------------------------------------------
    ' Events and Delegates
    Friend Event AddNewKeyword()
    Friend Event EditKeyword()
    Friend Event RemoveKeyword()
    Friend Event SaveKeywordTable()
    Friend Event NewKeywordData(ByVal selectedSampleInjection As String, ByVal keywordName As String, ByVal keywordIsNumerical As Boolean, ByVal selectedKeyword As String)
    Friend Event UpdateKeywordComboBoxContent(ByVal selectedSampleInjection As String, ByVal currentChangingStatus As ChangingStatus)
    Friend Event SetFilteringSelection(ByVal resetFilterBar As Boolean)
    Friend Event SetConcentrationUnitOfHeader(ByVal concentrationUnit As String)


#Region "Public Methods"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' --- initialization for constructor with parameters
    Public Sub New(ByVal keywordTableInstance As KeywordTable)
        ' Chaining to the parameterless constructor runs InitializeComponent before the table
        ' reference is stored.
        Me.New()
        _keywordTableInstance = keywordTableInstance

    End Sub

    ' -------------------------------------------------------------------------------------------

    Friend Sub Init(ByVal parentIcon As System.Drawing.Icon, ByVal fileContainsAtLeastTwoSampleInject As Boolean, ByVal isPublished As Boolean, ByVal warningMessage As String)
        ' Must be called before the form is shown. It sets the button state from the table's
        ' injections and keeps the flag and warning text that the add/edit/remove and finish
        ' handlers use later.
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = KEYWORD_TABLE_TITLE
        Me.Icon = parentIcon

        'initialize the buttons disabled status
        InitControlsEnableStatus(isPublished)

        'disable horizontal scrollbar in concentroationUnitGrid
        _concentrationUnitGrid.HScrollBehavior = GridScrollbarMode.Disabled

        _fileContainsAtLeastTwoSampleInject = fileContainsAtLeastTwoSampleInject
        _warningMessage = warningMessage
    End Sub

    ''' <summary>
    ''' The publish state is applied first, and an empty injection list then disables the three
    ''' keyword buttons even for unpublished data. The unit grid stays governed by the publish state
    ''' only.
    ''' </summary>
    Private Sub InitControlsEnableStatus(ByVal isPublished As Boolean)
        _addButton.Enabled = Not isPublished
        _editButton.Enabled = Not isPublished
        _removeButton.Enabled = Not isPublished
        _concentrationUnitGrid.Enabled = Not isPublished

        'Controls enabable status depenend on the number pf injections
        If _keywordTableInstance.SampleInjections.Count = 0 Then
            _addButton.Enabled = False
            _editButton.Enabled = False
            _removeButton.Enabled = False
        End If

    End Sub

#End Region

#Region "Private methods"

    Private Sub _addButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addButton.Click
        ' A new empty list is passed as the keyword list for Add. The add dialog receives whatever
        ' removable list the last Remove click stored, or an empty list if Remove has not been
        ' used.
        Dim editableKeywordsWithRef As New ArrayList

        Try
            ' open new form to get the new keyword name
            _addKeywordForm = New AddKeywordForm(_keywordTableInstance)

            'get the predefined keywords that are not already used (defined in the config file)
            _preDefinedKeywordsWithInjectRef = _keywordTableInstance.GetPreDefinedKeywordsWithRef

            ' While the dialog is open, its NewKeywordData and UpdateKeywordComboBoxesContent
            ' events reach SetNewKeywordData and UpdateKeywordComboBoxesWithNewContent through the
            ' WithEvents field. Those handlers therefore rely on the fields set above.
            _addKeywordForm.Init(Me.Icon, ChangingStatus.Add, editableKeywordsWithRef, _removableKeywordsWithInjectRef, _fileContainsAtLeastTwoSampleInject)
            If _addKeywordForm.ShowDialog = DialogResult.OK Then
                RaiseEvent AddNewKeyword()
            End If

            '##  => help 
            '##  <= help 
            _keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.KeywordTable, False)
        Catch exc As System.Exception
            ' Every handler in this form catches all exceptions and shows them through the
            ' exception manager, so a failure leaves the form open.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _editButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editButton.Click
        Dim editableKeywordsWithRef As ArrayList = Nothing

        Try
            ' get keyword to edit
            editableKeywordsWithRef = _keywordTableInstance.GetEditableKeywords(ChangingStatus.Edit)
            'In the keyword table, there are 3 disabled names for the keywords (Sample_Injection, Sample_ID, Note)
            If Not editableKeywordsWithRef.Count > 3 Then
                X100.Evaluation.Shared.Util.EvalMessageBox(NO_KEYWORDS_TO_RENAME, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                ' open new form to set the edit properties of the new name
                _addKeywordForm = New AddKeywordForm(_keywordTableInstance)
                ' The full names are stored before the prefixes are stripped. The combo-box
                ' handler still needs the injection part to match entries to the selected
                ' injection.
                _editableKeywordsWithInjectRef = editableKeywordsWithRef
                RemoveInjectionNameFromKeywords(editableKeywordsWithRef, ChangingStatus.Edit)

                _addKeywordForm.Init(Me.Icon, ChangingStatus.Edit, _editableKeywords, _removableKeywordsWithInjectRef, _fileContainsAtLeastTwoSampleInject)
                If _addKeywordForm.ShowDialog = DialogResult.OK Then
                    RaiseEvent EditKeyword()
                End If

                '##  => help 
                '##  <= help 
                _keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.KeywordTable, False)
            End If


        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _removeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeButton.Click
        Dim removableKeywordsWithRef As ArrayList = Nothing

        Try
            ' get keywords to remove
            removableKeywordsWithRef = _keywordTableInstance.GetEditableKeywords(ChangingStatus.Remove)

            ' Remove has no reserved-name threshold like Edit. Any non-empty list opens the
            ' dialog.
            If removableKeywordsWithRef.Count > 0 Then
                ' open new form to set the confirmation the of the removed keyword
                _addKeywordForm = New AddKeywordForm(_keywordTableInstance)
                ' Same ordering as in Edit: keep the prefixed names for the combo-box filter, then
                ' build the deduplicated bare list shown to the user.
                _removableKeywordsWithInjectRef = removableKeywordsWithRef
                RemoveInjectionNameFromKeywords(removableKeywordsWithRef, ChangingStatus.Remove)

                _addKeywordForm.Init(Me.Icon, ChangingStatus.Remove, _removableKeywords, _removableKeywordsWithInjectRef, _fileContainsAtLeastTwoSampleInject)
                If _addKeywordForm.ShowDialog = DialogResult.OK Then
                    RaiseEvent RemoveKeyword()
                End If

                '##  => help 
                '##  <= help 
                _keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.KeywordTable, False)
            Else
                X100.Evaluation.Shared.Util.EvalMessageBox(NO_KEYWORDS_TO_REMOVE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _resetFilterBarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _resetFilterBarButton.Click
        Try
            RaiseEvent SetFilteringSelection(True) 'reset the filter combo box to "All" injections

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _finishButton_Click(sender As Object, e As EventArgs) Handles _finishButton.Click
        Try

            Dim messageInWarning As DialogResult
            ' An empty warning is treated as confirmed, so the table is saved without a prompt.
            If Not _warningMessage = "" Then
                messageInWarning = X100.Evaluation.Shared.Util.EvalMessageBox(_warningMessage, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            Else
                messageInWarning = DialogResult.OK
            End If

            Select Case messageInWarning
                Case DialogResult.OK
                    RaiseEvent SaveKeywordTable()

                Case DialogResult.Cancel
                    ' Setting DialogResult to None keeps a modally shown form open after Cancel,
                    ' so the user can keep editing. Any other message-box result does nothing.
                    Me.DialogResult = DialogResult.None
            End Select

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try

    End Sub

    ''' <summary>
    ''' Both bare lists are cleared on every call, so only the list for the current status is valid
    ''' afterwards. The same keyword appears once per injection, so "1_A_Conc" and "2_B_Conc" both
    ''' give a single "Conc". Names that are empty or only spaces are dropped, and the duplicate
    ''' check is case-sensitive.
    ''' </summary>
    Private Sub RemoveInjectionNameFromKeywords(ByVal keywords As ArrayList, ByVal currentChangingStatus As ChangingStatus)

        Dim keywordCount As Integer = keywords.Count
        Dim injectionName As String
        Dim currentIndex As Integer

        _editableKeywords.Clear()
        _removableKeywords.Clear()

        For currentIndex = 0 To keywordCount - 1
            ' if the keyword name does not already exist, add it to the array
            If currentChangingStatus = ChangingStatus.Edit Then
                injectionName = RetrieveKeywordName(CStr(keywords(currentIndex)))
                If Not _editableKeywords.Contains(injectionName) And injectionName.Trim <> "" Then
                    _editableKeywords.Add(injectionName)
                End If
            Else
                injectionName = RetrieveKeywordName(CStr(keywords(currentIndex)))
                If Not _removableKeywords.Contains(injectionName) And injectionName.Trim <> "" Then
                    _removableKeywords.Add(injectionName)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' InStr positions start at 1 while Substring starts at 0, so the 1-based position of the
    ''' second underscore is already the 0-based index of the character after it. For "3_Inj_Conc",
    ''' the first underscore is at 2, the second at 6, and Substring(6, 4) gives "Conc". With fewer
    ''' than two underscores the index is 0 and the whole name is returned.
    ''' </summary>
    Private Function RetrieveKeywordName(ByVal columnName As String) As String
        Dim keynameLength As Integer
        Dim secondUnderscoreIndex As Integer

        keynameLength = columnName.Length
        ' The index of the second _ is the beginning of the keyword name
        secondUnderscoreIndex = InStr(columnName, "_")
        secondUnderscoreIndex = InStr(secondUnderscoreIndex + 1, columnName, "_")
        Return (columnName.Substring(secondUnderscoreIndex, keynameLength - secondUnderscoreIndex))
    End Function

    ''' <summary>
    ''' Returns the prefix up to and including the second underscore, so "3_Inj_Conc" gives
    ''' "3_Inj_". A name with fewer than two underscores gives a single space, which never equals a
    ''' prefix built by AddUnderscoreToInjectionName.
    ''' </summary>
    Friend Function RetrieveInjectionName(ByVal currentInjection As String) As String
        Dim nextUnderscoreIndex As Integer
        Dim injectionName As String

        nextUnderscoreIndex = InStr(currentInjection, "_")
        If nextUnderscoreIndex = 0 Then
            injectionName = " "
        Else
            nextUnderscoreIndex = InStr(nextUnderscoreIndex + 1, currentInjection, "_")
            If nextUnderscoreIndex = 0 Then
                injectionName = " "
            Else
                If nextUnderscoreIndex > 0 Then
                    injectionName = currentInjection.Substring(0, nextUnderscoreIndex)
                Else
                    injectionName = ""
                End If
            End If
        End If

        Return (injectionName)
    End Function

    ''' <summary>
    ''' Turns a displayed injection such as "3 Inj" into the column prefix "3_Inj_". The space is at
    ''' 1-based position 2, the number is the trimmed first two characters, and the rest is the text
    ''' after the space. With no space, InStr returns 0 and the result is "_" &amp; name &amp; "_".
    ''' </summary>
    Private Function AddUnderscoreToInjectionName(ByVal injectionName As String) As String
        Dim firstSpaceIndex As Integer
        Dim injectionNumber As String
        Dim injectionNamePart As String

        firstSpaceIndex = InStr(injectionName, " ")
        injectionNumber = Trim(injectionName.Substring(0, firstSpaceIndex))
        injectionNamePart = injectionName.Substring(firstSpaceIndex, injectionName.Length - firstSpaceIndex)

        Return injectionNumber & "_" & injectionNamePart & "_"
    End Function

    ''' <summary>
    ''' The comparison ignores case, using lower-casing in the current culture, so "3_inj_conc"
    ''' matches "3_Inj_Conc". The scan is linear and returns False for an empty list.
    ''' </summary>
    Friend Function KeywordExistsInArrayList(ByVal keyword As String, ByVal keywordCollectionWithInjectRef As ArrayList) As Boolean
        Dim currentIndex As Integer

        For currentIndex = 0 To keywordCollectionWithInjectRef.Count - 1
            If keyword.ToLower = keywordCollectionWithInjectRef.Item(currentIndex).ToString.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Passes the add dialog's data straight to this form's owner, which applies it to the table.
    ''' </summary>
    Private Sub SetNewKeywordData(ByVal selectedSampleInjection As String, ByVal keywordName As String, ByVal keywordIsNumerical As Boolean, ByVal selectedKeyword As String) Handles _addKeywordForm.NewKeywordData
        Try

            RaiseEvent NewKeywordData(selectedSampleInjection, keywordName, keywordIsNumerical, selectedKeyword)

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the add dialog's keyword combo box each time it raises this event, usually after
    ''' another injection is selected. Add mode fills the predefined-keywords box, while Edit and
    ''' Remove fill the selected-keyword box from the prefixed lists stored by the button handlers.
    ''' </summary>
    Private Sub UpdateKeywordComboBoxesWithNewContent(ByVal selectedSampleInjection As String, ByVal currentChangingStatus As ChangingStatus) Handles _addKeywordForm.UpdateKeywordComboBoxesContent
        ' Both lists start empty. existingKeywords is only filled in the Add case, so the loop
        ' over it runs only then.
        Dim existingKeywords, existingKeywordsWithRef As New ArrayList
        Dim count As Integer
        Dim selectedKeywordComboBox As ComboBox = Nothing
        Dim currentKeyword As String

        Try

            'Depending on the current (adding, editing, removing) - setting the variables
            Select Case currentChangingStatus
                Case ChangingStatus.Edit
                    selectedKeywordComboBox = _addKeywordForm._selectedKeywordComboBox
                    existingKeywordsWithRef = _editableKeywordsWithInjectRef
                Case ChangingStatus.Remove
                    selectedKeywordComboBox = _addKeywordForm._selectedKeywordComboBox
                    existingKeywordsWithRef = _removableKeywordsWithInjectRef
                Case ChangingStatus.Add
                    selectedKeywordComboBox = _addKeywordForm._preDefinedKeywordsComboBox
                    existingKeywordsWithRef = _preDefinedKeywordsWithInjectRef
                    existingKeywords = KeywordTableConfigSettings.PredefinedKeywords
            End Select

            selectedKeywordComboBox.Items.Clear()

            ' when adding keyword, updating the predefinedKetwords in the combobox
            If currentChangingStatus = 0 Then
                For count = 0 To existingKeywords.Count - 1
                    currentKeyword = AddUnderscoreToInjectionName(selectedSampleInjection) & KeywordTableConfigSettings.PredefinedKeywords(count).ToString
                    ' if current keyword text is not found in the existing keywords and
                    ' the combobox item has some value
                    If KeywordExistsInArrayList(currentKeyword, existingKeywordsWithRef) = False And
                       RetrieveKeywordName(currentKeyword).Trim <> "" Then
                        selectedKeywordComboBox.Items.Add(RetrieveKeywordName(currentKeyword))
                    End If
                Next

                ' when renaming keywords, updating the editable Ketwords in the combobox
            Else
                For count = 0 To existingKeywordsWithRef.Count - 1
                    ' An entry is kept when its prefix matches the selected injection. "3 Inj"
                    ' becomes "3_Inj_", which equals RetrieveInjectionName("3_Inj_Conc"), so
                    ' "Conc" is added.
                    If AddUnderscoreToInjectionName(selectedSampleInjection) = RetrieveInjectionName(CStr(existingKeywordsWithRef(count))) Then
                        currentKeyword = CStr(existingKeywordsWithRef.Item(count))
                        ' if the combobox item has some value
                        If RetrieveKeywordName(currentKeyword).Trim <> "" Then
                            selectedKeywordComboBox.Items.Add(RetrieveKeywordName(currentKeyword))
                        End If
                    End If
                Next
            End If

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub
#End Region

    Private Sub _concentrationUnitComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _concentrationUnitComboBox.SelectedIndexChanged
        Try
            RaiseEvent SetConcentrationUnitOfHeader(_concentrationUnitComboBox.Text)

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _concentrationUnitGrid_CurrentCellValidateString(sender As Object, e As GridCurrentCellValidateStringEventArgs) Handles _concentrationUnitGrid.CurrentCellValidateString
        Dim previousValue As String = ""
        Dim currentValue As String = ""
        Dim returnValue As String = ""
        Dim index As Integer

        Try
            'In case of unit, owerwrite all unit values if one row is changed
            If _concentrationUnitGrid.CurrentCell.ColIndex = COLUMN_UNIT Then
                ' The new text has not reached the grid yet, so the edited row uses e.Text and the
                ' other rows use their stored text. Rows 1 through RowCount are compared in order,
                ' and the first difference between two consecutive values yields "Varies". For
                ' example, "mg", "mg" and an edited "µg" give "Varies".
                For index = 1 To _concentrationUnitGrid.Model.RowCount
                    If index <> _concentrationUnitGrid.CurrentCell.RowIndex Then
                        currentValue = _concentrationUnitGrid(index, COLUMN_UNIT).Text
                    Else
                        currentValue = e.Text
                    End If

                    ' A blank previous value skips the comparison, so a blank cell before a filled
                    ' one does not count as a difference.
                    If currentValue <> previousValue And previousValue <> "" Then
                        returnValue = "Varies"
                        Exit For
                    End If
                    previousValue = currentValue
                Next

                ' All rows agreed, so the header takes the text just typed.
                If returnValue = "" Then returnValue = e.Text

                RaiseEvent SetConcentrationUnitOfHeader(returnValue)
            End If

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            '##  => help 
            '##  <= help 
            _keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.KeywordTable, True)

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _keywordGrid_CurrentCellValidating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _keywordGrid.CurrentCellValidating
        ' here comes the validation stuff
        Dim currentCell As GridCurrentCell = _keywordGrid.CurrentCell

        ' The binder maps the grid's column index to the bound field index. That field's column
        ' style tells whether the column holds numbers.
        Dim colIndex As Integer = _keywordGrid.Binder.ColIndexToField(currentCell.ColIndex)

        Try
            ' Only rows above index 2 in columns typed as Double are checked. Other columns accept
            ' any text.
            If currentCell.RowIndex > 2 AndAlso _keywordGrid.Binder.InternalColumns.Item(colIndex).StyleInfo.CellValueType Is GetType(Double) Then

                ' Empty text is allowed. Any other text must parse as a Double under
                ' NumberStyles.Any with the current culture, since Nothing is passed as the format
                ' provider.
                If currentCell.Renderer.ControlText.Length > 0 AndAlso Not (Double.TryParse(currentCell.Renderer.ControlText, _
                                                                                    NumberStyles.Any, Nothing, New Double())) Then
                    ' Cancelling keeps the focus in the cell. The editor text is then reset to the
                    ' value stored in the grid, so the invalid entry is discarded.
                    e.Cancel = True
                    currentCell.ErrorMessage = "Not a valid number!"

                    currentCell.Renderer.ControlText = _keywordGrid(currentCell.RowIndex, currentCell.ColIndex).Text
                End If
            End If

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _keywordGrid_ResizingRows(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs) Handles _keywordGrid.ResizingRows
        Try
            'Desable row sizing, cancel event, all rows have equal height
            e.Cancel = True

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    Private Sub _concentrationUnitGrid_ResizingRows(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs) Handles _concentrationUnitGrid.ResizingRows
        Try
            'Desable row sizing, cancel event, all rows have equal height
            e.Cancel = True

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

    ' Windows keeps a dialog centred on a narrower owner on the screen; Mono puts its left part off the screen.
    Private Sub KeywordTableForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Only the left and top edges are clamped to the working area of the form's current
        ' screen. The right and bottom edges are left as placed.
        Location = New Point(System.Math.Max(Left, Screen.FromControl(Me).WorkingArea.Left), System.Math.Max(Top, Screen.FromControl(Me).WorkingArea.Top))
    End Sub

    ''' <summary>
    ''' The help topic is refreshed with False each time the form becomes active. The Help button
    ''' makes the same call with True.
    ''' </summary>
    Private Sub KeywordTableForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            '##  => help 
            '##  <= help 
            _keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.KeywordTable, False)

        Catch exc As System.Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, exc)
        End Try
    End Sub

End Class
