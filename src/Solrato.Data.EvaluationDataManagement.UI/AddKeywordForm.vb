' Dialog for adding, renaming or removing a keyword of a KeywordTable, with the mode fixed by the
' ChangingStatus passed to Init. The form must be built with the KeywordTable constructor and then
' given Init, which lays out the panels for the mode and fills the sample injection combo box;
' that fill starts the first selection change. Each change of sample injection raises
' UpdateKeywordComboBoxesContent so the subscriber can refill the keyword combo boxes. The radio
' buttons and combo boxes keep the value type and the close button's enabled state in step.
' Clicking the close button checks the name and reports it through NewKeywordData; a failed check
' sets DialogResult to None so the form stays open.
Imports Solrato.X100.Evaluation.Shared

Friend Class AddKeywordForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' Raised only by the close button. The last argument is the keyword picked in the selected
    ''' keyword combo box, which is the one being renamed or removed. In Remove mode the name
    ''' argument is the raw text of the hidden name text box.
    ''' </summary>
    Friend Event NewKeywordData(ByVal selectedSampleInjection As String, ByVal keywordName As String, _
                ByVal keywordIsNumerical As Boolean, _
                ByVal selectedKeyword As String)
    ''' <summary>
    ''' Raised on every sample injection change except the Add-mode early exit for General, Capture
    ''' or Enhancement injections. The subscriber gets the injection text and the mode so it can
    ''' refresh the keyword lists.
    ''' </summary>
    Friend Event UpdateKeywordComboBoxesContent(ByVal selectedSampleInjection As String, ByVal currentChangingStatus As ChangingStatus)

    ''' <summary>
    ''' Set only by the KeywordTable constructor. Init reads from it at once, so a form built with
    ''' the parameterless constructor fails there.
    ''' </summary>
    Private _keywordTableInstance As KeywordTable
    Private _editableKeywords As New ArrayList
    ''' <summary>
    ''' Filled in Init from the table's pre-defined keywords and later copied item by item into the
    ''' pre-defined keyword combo box.
    ''' </summary>
    Private _preDefinedKeywordsWithInjectRef As New ArrayList
    ''' <summary>
    ''' Entries start with an injection prefix in the form produced by AddUnderscoreToInjectionName.
    ''' ContainsRemovableKeywords matches on that leading prefix.
    ''' </summary>
    Private _removableKeywordsWithInjectRef As New ArrayList
    Private _changingStatus As ChangingStatus

    Private Const ADD_NEW_KEYWORD_TITLE As String = "Add New Keyword"
    Private Const EDIT_KEYWORD_TITLE As String = "Rename Keyword"
    Private Const REMOVE_KEYWORD_TITLE As String = "Remove Keyword"

    Private Const SAMPLEINJECT_CONTAINS_ONLY_ONE_KEYWORD As String = "The sample injection only contains one keyword. To remove keywords from a sample injection" & Chr(13) & Chr(10) & _
                                                "the sample injection must contain more then one keywords."
    Private Const KEYWORD_EXISTS As String = "The keyword table already contains the selected keyword. " & Chr(13) & Chr(10) & _
                                             "Give another name of the keyword."
    Private Const PREDEFINED_NAME_IS_NOT_ALLOWED As String = "The keyword name you gave is a pre-defined keyword name, and it is not allowed to be used for user-defined keywords." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                             "Give another keyword name or create a pre-defined keyword with the name you gave."
    Private Const CHARACTER_IS_NOT_ALLOWED As String = "The keyword name contains the character # which is not allowed."
    Private Const PREDEFINED_NAME_IS_NOT_ALLOWED_EDIT As String = "The keyword name you gave is a pre-defined keyword name, and it is not allowed to be used for user-defined keywords." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                             "Give another keyword name."
    Private Const SPCACES_IN_KEYWORD As String = "The keyword name contains space character(s) which is not allowed."

    ''' <summary>
    ''' Pixel tops and window heights for the three layouts. Each value except
    ''' POS_SAMPLE_INJECT_PANEL is shifted by -24 when the sample injection panel is hidden.
    ''' </summary>
    Private Const POS_KEYWORD_TYPE_PANEL As Integer = 8
    Private Const POS_SAMPLE_INJECT_PANEL As Integer = 8
    Private Const POS_SELECTED_KEYWORD_PANEL As Integer = 40
    Private Const POS_DATA_PANEL_TOP_ADD As Integer = 96
    Private Const POS_DATA_PANEL_TOP_EDIT As Integer = 72
    Private Const POS_RADIBUTTON_PANEL_POS As Integer = 128
    Private Const WINDOW_HEIGHT_SIZE_ADDMODE As Integer = 258
    Private Const WINDOW_HEIGHT_SIZE_REMOVEMODE As Integer = 148
    Private Const WINDOW_HEIGHT_SIZE_EDITMODE As Integer = 180

    Private Const KEYWORD_NAME As String = "Keyword name:"
    Private Const NEW_KEYWORD_NAME As String = "New keyword name:"
    Private Const KEYWORD_SAMPLE As String = "Sample"

    'The max length is dependant on the format of the saved file. If the number of characters is to be changed
    'then the saving must me checked, and the reading in the prodess parameters, and vice versa. Ask for good example in Salsa!
    Private Const MAX_LENGTH As Integer = 20


    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Fields must be set before the combo box is filled. Filling sets SelectedIndex and so runs
    ''' the selection handler, which reads the mode and the keyword lists. The Numerical radio
    ''' button is checked first so Add mode starts with a default value type.
    ''' </summary>
    Friend Sub Init(ByVal parentIcon As System.Drawing.Icon, ByVal currentChangingStatus As ChangingStatus, _
            ByVal editableKeywords As ArrayList, ByVal removableKeywordsWithInjectRef As ArrayList, ByVal fileContainsAtLeastTwoSampleInject As Boolean)

        Me.StartPosition = FormStartPosition.CenterParent
        Me.Icon = parentIcon

        Me._changingStatus = currentChangingStatus
        Me._editableKeywords = editableKeywords

        ' Throws if the form was not built with a KeywordTable instance.
        Me._preDefinedKeywordsWithInjectRef = Me._keywordTableInstance.GetPreDefinedKeywordsWithRef
        Me._removableKeywordsWithInjectRef = removableKeywordsWithInjectRef

        Me.InitiateWindowLayoutAndWindowName(fileContainsAtLeastTwoSampleInject)

        Me._numericalValues.Checked = True
        Me.FillSampleInjectionComboBox()

        Me.SetStatusOfCloseButton()
    End Sub


    ''' <summary>
    ''' Set keyword window layout, title and dimension
    ''' </summary>
    Private Sub InitiateWindowLayoutAndWindowName(ByVal fileContainsAtLeastTwoSampleInject As Boolean)

        ' The height is set while the border is sizable, and the form is then locked by switching
        ' to a fixed dialog border at the end.
        Me.FormBorderStyle = FormBorderStyle.Sizable

        Dim positionCorrVar As Integer
        If fileContainsAtLeastTwoSampleInject Then
            Me._sampleInjectionPanel.Visible = True
            positionCorrVar = 0
        Else
            Me._sampleInjectionPanel.Visible = False
            ' With one sample injection its panel is hidden and everything below moves up. For
            ' example, Add mode gets height 258-24=234, a data panel top of 96-24=72 and a radio
            ' panel top of 128-24=104.
            positionCorrVar = -24
        End If

        Select Case Me._changingStatus
            Case ChangingStatus.Add
                Me.Text = Me.ADD_NEW_KEYWORD_TITLE

                Me.Height = Me.WINDOW_HEIGHT_SIZE_ADDMODE + positionCorrVar
                Me._keywordDataPanel.Top = Me.POS_DATA_PANEL_TOP_ADD + positionCorrVar
                Me._radioButtonPanel.Top = Me.POS_RADIBUTTON_PANEL_POS + positionCorrVar
                Me._selectedKeywordPanel.Visible = False


                Me._keywordNameLabel.Text = Me.KEYWORD_NAME
                ' Checking this radio button fires ChangeKeywordTypeEvent. That handler shows the
                ' pre-defined combo box in place of the text box and disables the value type
                ' panel.
                Me._preDefinedRadioButton.Checked = True

            Case ChangingStatus.Edit
                Me.Text = Me.EDIT_KEYWORD_TITLE

                Me.Height = Me.WINDOW_HEIGHT_SIZE_EDITMODE + positionCorrVar
                Me._sampleInjectionPanel.Top = Me.POS_SAMPLE_INJECT_PANEL
                Me._selectedKeywordPanel.Top = Me.POS_SELECTED_KEYWORD_PANEL + positionCorrVar
                Me._keywordDataPanel.Top = Me.POS_DATA_PANEL_TOP_EDIT + positionCorrVar
                Me._keywordTypePanel.Visible = False
                Me._radioButtonPanel.Visible = False

                Me._keywordNameLabel.Text = Me.NEW_KEYWORD_NAME
                ' Edit and Remove always use the free-text box; the pre-defined combo box is only
                ' for Add.
                Me.SetKeywordNameEditControl(False)

            Case ChangingStatus.Remove
                Me.Text = Me.REMOVE_KEYWORD_TITLE

                Me.Height = Me.WINDOW_HEIGHT_SIZE_REMOVEMODE + positionCorrVar
                Me._sampleInjectionPanel.Top = Me.POS_SAMPLE_INJECT_PANEL
                Me._selectedKeywordPanel.Top = Me.POS_SELECTED_KEYWORD_PANEL + positionCorrVar
                Me._keywordTypePanel.Visible = False
                Me._keywordDataPanel.Visible = False
                Me._radioButtonPanel.Visible = False
                Me.SetKeywordNameEditControl(False)
        End Select

        Me.FormBorderStyle = FormBorderStyle.FixedDialog
    End Sub

    ''' <summary>
    ''' Exactly one of the two name inputs is visible at a time: True shows the pre-defined combo
    ''' box and False shows the text box.
    ''' </summary>
    Private Sub SetKeywordNameEditControl(ByVal showPreDefinedKeywordComboBox As Boolean)
        Me._preDefinedKeywordsComboBox.Visible = showPreDefinedKeywordComboBox
        Me._keywordNameTextBox.Visible = Not showPreDefinedKeywordComboBox
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal keywordTableInstance As KeywordTable)

        ' Runs the designer constructor first so the controls exist before the table is stored.
        MyClass.New()

        Me._keywordTableInstance = keywordTableInstance
    End Sub

    ''' <summary>
    ''' Click close, the OK or Add button
    ''' </summary>
    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click

        Try
            Dim keywordName As String

            ' Remove needs no name checks, so the event is raised with the selected keyword and
            ' whatever the hidden text box holds.
            If Me._changingStatus = ChangingStatus.Remove Then
                RaiseEvent NewKeywordData(Me._sampleInjectionComboBox.Text, Me._keywordNameTextBox.Text, _
                    Me._numericalValues.Checked, Me._selectedKeywordComboBox.Text)
            Else
                If Me._changingStatus = ChangingStatus.Add Then
                    ' ArrayListContainsString returns False when the name is found. This branch
                    ' therefore rejects a custom name that matches a pre-defined keyword, ignoring
                    ' case and surrounding spaces.
                    If Me._customRadioButton.Checked And Not ArrayListContainsString(KeywordTableConfigSettings.PredefinedKeywords, Me._keywordNameTextBox.Text) Then
                        Util.EvalMessageBox(Me.PREDEFINED_NAME_IS_NOT_ALLOWED, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaving DialogResult at None keeps the modal form from closing on this
                        ' click.
                        Me.DialogResult = DialogResult.None
                        Exit Sub
                    ElseIf Me._keywordNameTextBox.Text.Contains("#") Then
                        Util.EvalMessageBox(Me.CHARACTER_IS_NOT_ALLOWED, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.DialogResult = DialogResult.None
                        Exit Sub
                    End If
                ElseIf Me._changingStatus = ChangingStatus.Edit Then

                    ' In Edit mode the same pre-defined name test applies without the radio button
                    ' condition, because renaming always uses the text box.
                    If Not ArrayListContainsString(KeywordTableConfigSettings.PredefinedKeywords, Me._keywordNameTextBox.Text) Then
                        Util.EvalMessageBox(Me.PREDEFINED_NAME_IS_NOT_ALLOWED_EDIT, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.DialogResult = DialogResult.None
                        Exit Sub
                    ElseIf Me._keywordNameTextBox.Text.Contains("#") Then
                        Util.EvalMessageBox(Me.CHARACTER_IS_NOT_ALLOWED, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.DialogResult = DialogResult.None
                        Exit Sub
                    End If
                End If

                ' Only a pre-defined Add takes the combo box text untrimmed; every other path
                ' trims the text box.
                If Me._preDefinedRadioButton.Checked And Me._changingStatus = ChangingStatus.Add Then
                    keywordName = Me._preDefinedKeywordsComboBox.Text


                Else
                    keywordName = Me._keywordNameTextBox.Text.Trim
                End If

                ' Internal spaces are rejected here; leading and trailing ones were already
                ' trimmed. For example, "my key" gives IndexOf 2 and shows the spaces message.
                If keywordName.Trim.IndexOf(" "c) = -1 Then
                    ' When IsNameValid returns False, only DialogResult is reset here, so any
                    ' message must come from IsNameValid itself.
                    If Util.IsNameValid("Keyword name", keywordName.Trim, Me.MAX_LENGTH) = True Then
                        ' The candidate is the injection prefix plus the name, for example
                        ' "Inj1_Sample_" & "Height". HashtableContainsKey compares this against
                        ' the table's values. A match is still accepted when it equals the
                        ' selected keyword ignoring case, so a rename that changes only letter
                        ' case passes.
                        If Not Me.HashtableContainsKey(Me._keywordTableInstance.AvailableKeywords, Me.AddUnderscoreToInjectionName(Me._sampleInjectionComboBox.Text) & keywordName) Or Me._selectedKeywordComboBox.Text.ToUpper = keywordName.ToUpper Then
                            RaiseEvent NewKeywordData(Me._sampleInjectionComboBox.Text, keywordName, Me._numericalValues.Checked, Me._selectedKeywordComboBox.Text)
                        Else
                            Util.EvalMessageBox(Me.KEYWORD_EXISTS, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.DialogResult = DialogResult.None
                        End If
                    Else
                        Me.DialogResult = DialogResult.None
                    End If
                Else
                    Util.EvalMessageBox(Me.SPCACES_IN_KEYWORD, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.DialogResult = DialogResult.None
                End If
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try
    End Sub

    ''' <summary>
    ''' If another sample injection in combobox choosen
    ''' </summary>
    Private Sub _sampleInjectionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sampleInjectionComboBox.SelectedIndexChanged
        Try

            ' General, Capture and Enhancement injections force a user-defined keyword with the
            ' type choice locked. The handler exits before raising UpdateKeywordComboBoxesContent
            ' for them.
            If Me._changingStatus = ChangingStatus.Add Then
                'the check if default keywords are selected will only have effect in my ArrayList table was already updated with the new inputs in function FillPreDefinedKeywordNamesComoboBox()
                'in addition, I need to add the checks in this function if calles for selected keywords, because only then will this function be filled the right way
                If Me._sampleInjectionComboBox.Text.IndexOf("General") <> -1 Or Me._sampleInjectionComboBox.Text.IndexOf("Capture") <> -1 Or Me._sampleInjectionComboBox.Text.IndexOf("Enhancement") <> -1 Then
                    Me._customRadioButton.Checked = True
                    Me._KeywordTypeGroupBox.Enabled = False
                    Exit Sub
                Else
                    Me._KeywordTypeGroupBox.Enabled = True
                End If
            End If


            RaiseEvent UpdateKeywordComboBoxesContent(Me._sampleInjectionComboBox.Text, Me._changingStatus)
            If Not Me._editableKeywords Is Nothing Then


                ' If current editing status is Remove, check if current sample injection does not have only one keyword ("sample")
                If Me._changingStatus = ChangingStatus.Remove Then


                    ' The one-keyword warning only applies to other injections. It shows when the
                    ' injection has no "Sample" keyword in AvailableKeywords or the editable list
                    ' is empty after the update event, but it does not block the dialog.
                    If Me._sampleInjectionComboBox.Text.IndexOf("General") = -1 And Me._sampleInjectionComboBox.Text.IndexOf("Capture") = -1 And Me._sampleInjectionComboBox.Text.IndexOf("Enhancement") = -1 Then
                        If Not Me.SampleInjectionContainsKeywordSample() Or Me._editableKeywords.Count = 0 Then
                            Util.EvalMessageBox("The sample injection " & Me._sampleInjectionComboBox.Text & " only contains one keyword. To remove keywords from a sample injection" & Chr(13) & Chr(10) & _
                                "the sample injection must contain more then one keywords.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                End If

                ' Runs after the update event because the subscriber may have changed the selected
                ' keyword text that this check reads.
                Me.SetStatusOfCloseButton()
            End If


        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pre-defined or user-defined keyword radiobutton selection changed
    ''' </summary>
    Private Sub ChangeKeywordTypeEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _preDefinedRadioButton.CheckedChanged, _customRadioButton.CheckedChanged
        Try
            Me.SetStatusOfCloseButton()

            If Me._preDefinedRadioButton.Checked Then
                Me.SetKeywordNameEditControl(True)
                Dim keywordTypeString As String
                If Me._preDefinedKeywordsComboBox.SelectedItem IsNot Nothing Then
                    ' The selected pre-defined name is looked up to get its type string, and
                    ' Mapping turns that into a value type. NoValue leaves the value radio buttons
                    ' as they were.
                    keywordTypeString = KeywordTableConfigSettings.PredefinedKeywordTypes(Me._preDefinedKeywordsComboBox.SelectedItem.ToString)

                    Select Case Mapping.GetValueTypeForKeywordType(keywordTypeString)
                        Case KeywordValueType.Numerical
                            Me._numericalValues.Checked = True
                        Case KeywordValueType.Alphanumerical
                            Me._alphabeticalValues.Checked = True
                        Case KeywordValueType.NoValue

                    End Select
                End If

                ' For pre-defined keywords the value type comes from the lookup above, so the user
                ' cannot change it.
                Me._radioButtonPanel.Enabled = False
            Else
                Me.SetKeywordNameEditControl(False)
                Me._radioButtonPanel.Enabled = True
            End If


        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try
    End Sub

    ''' <summary>
    ''' If another pre-defined keyword is chosed in combobox
    ''' </summary>
    Private Sub _preDefinedKeywordsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _preDefinedKeywordsComboBox.SelectedIndexChanged

        Try
            Dim keywordTypeString As String

            Me.SetStatusOfCloseButton()

            ' SelectedItem is read without a null test; an exception from an empty selection is
            ' caught below and shown through the exception manager.
            keywordTypeString = KeywordTableConfigSettings.PredefinedKeywordTypes(Me._preDefinedKeywordsComboBox.SelectedItem.ToString)

            Select Case Mapping.GetValueTypeForKeywordType(keywordTypeString)
                Case KeywordValueType.Numerical
                    Me._numericalValues.Checked = True
                Case KeywordValueType.Alphanumerical
                    Me._alphabeticalValues.Checked = True
                Case KeywordValueType.NoValue

            End Select
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fill all existing keywords in select keyword combo box
    ''' </summary>
    ''' <remarks>
    ''' Used when renaming or removing a keyword
    ''' </remarks>
    Private Sub FillAvailableKeywordComboBox(ByVal editableKeywords As ArrayList)
        Dim counter As Integer

        ' The list is cleared before refilling so repeated calls do not duplicate entries.
        Me._selectedKeywordComboBox.Items.Clear()
        For counter = 0 To editableKeywords.Count - 1
            Me._selectedKeywordComboBox.Items.Add(editableKeywords.Item(counter))
        Next

    End Sub

    ''' <summary>
    ''' Fill keywords in sample injection combo box
    ''' </summary>
    Private Sub FillSampleInjectionComboBox()

        Dim counter As Integer

        ' In Remove mode only injections that have at least one removable keyword are listed;
        ' other modes list every injection.
        For counter = 0 To Me._keywordTableInstance.SampleInjections.Count - 1
            If Me._changingStatus = ChangingStatus.Remove Then

                If Me.ContainsRemovableKeywords(Me.AddUnderscoreToInjectionName(Me._keywordTableInstance.SampleInjections.Item(counter).ToString)) Then
                    Me._sampleInjectionComboBox.Items.Add(Me._keywordTableInstance.SampleInjections.Item(counter))
                End If

            Else
                Me._sampleInjectionComboBox.Items.Add(Me._keywordTableInstance.SampleInjections.Item(counter))
            End If
        Next

        ' Requires at least one item, and it raises SelectedIndexChanged even when index 0 was
        ' already selected. This is what runs the first layout and content update for the chosen
        ' injection.
        Me._sampleInjectionComboBox.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Checks if current sample injection is in ArrayList with removable keywords
    ''' </summary>
    ''' <remarks>
    ''' Used in menu Remove Keyword from sample injection
    ''' </remarks>
    Private Function ContainsRemovableKeywords(ByVal currentSampleInjection As String) As Boolean
        Dim counter As Integer

        For counter = 0 To Me._removableKeywordsWithInjectRef.Count - 1
            ' InStr returning 1 means the entry begins with the prefix. For example,
            ' "Inj1_Sample_Height" begins with "Inj1_Sample_".
            If InStr(Me._removableKeywordsWithInjectRef.Item(counter).ToString, currentSampleInjection) = 1 Then
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Fill all pre-defined keyword names in combobox
    ''' </summary>
    Private Sub FillPreDefinedKeywordNamesComoboBox()

        Dim counter As Integer

        ' Items are appended without clearing, so each call adds the whole list again.
        For counter = 0 To Me._preDefinedKeywordsWithInjectRef.Count - 1
            Me._preDefinedKeywordsComboBox.Items.Add(Me._preDefinedKeywordsWithInjectRef.Item(counter))
        Next

    End Sub

    ''' <summary>
    ''' Adds underscore to given string
    ''' </summary>
    Private Function AddUnderscoreToInjectionName(ByVal injectionName As String) As String

        Dim InjectNameString As String
        Dim TypeString As String
        Dim pos As Integer

        ' InStr is 1-based while Substring is 0-based, so pos is both the length up to and
        ' including the first space and the index just after it. For "Inj1 Sample", pos=5 gives
        ' "Inj1" and "Sample", so the result is "Inj1_Sample_".
        pos = InStr(injectionName, " ")
        ' With no space pos is 0, the first part is empty and the whole string becomes the second
        ' part, giving "_" & name & "_".
        InjectNameString = Trim(injectionName.Substring(0, pos))
        TypeString = injectionName.Substring(pos, injectionName.Length - pos)

        Return InjectNameString & "_" & TypeString & "_"

    End Function


    ''' <summary>
    ''' The close button is disabled while the input that the current mode needs is blank. Edit
    ''' needs both the new name and a selected keyword, Remove needs a selected keyword, and Add
    ''' needs either the text box or the pre-defined combo box, depending on which radio button is
    ''' checked.
    ''' </summary>
    Private Sub SetStatusOfCloseButton()
        If ((Me._keywordNameTextBox.Text.Trim = "" And Me._changingStatus = ChangingStatus.Edit) Or _
            (Me._changingStatus <> ChangingStatus.Add And Me._selectedKeywordComboBox.Text.Trim = "") Or _
            (Me._changingStatus = ChangingStatus.Add And Me._keywordNameTextBox.Text.Trim = "" And Me._customRadioButton.Checked) Or _
            (Me._changingStatus = ChangingStatus.Add And Me._preDefinedKeywordsComboBox.Text.Trim = "" And Me._preDefinedRadioButton.Checked)) Then
            Me._closeButton.Enabled = False
        Else
            Me._closeButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks if current sample injection contains userdefined keyword sample
    ''' </summary>
    ''' <remarks>
    ''' Used in menu Remove Keyword from sample injection
    ''' </remarks>
    Private Function SampleInjectionContainsKeywordSample() As Boolean
        Dim currentSampleInjection As String

        currentSampleInjection = Me.AddUnderscoreToInjectionName(Me._sampleInjectionComboBox.Text)
        ' AvailableKeywords is a Hashtable here, so Contains tests keys such as
        ' "Inj1_Sample_Sample". HashtableContainsKey tests values instead.
        If Me._keywordTableInstance.AvailableKeywords.Contains(currentSampleInjection & Me.KEYWORD_SAMPLE) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Checks if a keyword name is not in the Predefinedkeyword arraylist
    ''' </summary>
    Private Function ArrayListContainsString(ByVal currentArrayList As ArrayList, ByVal nameToCheck As String) As Boolean
        ' The result is inverted from the name: True means no entry equals the trimmed name
        ' ignoring case, and False means a match was found. An empty list therefore returns True.
        Dim counter As Integer

        For counter = 0 To currentArrayList.Count - 1
            If currentArrayList.Item(counter).ToString.ToUpper = nameToCheck.Trim.ToUpper Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Checks if a key is already in the hashTable
    ''' </summary>
    Private Function HashtableContainsKey(ByVal currentHashtable As Hashtable, ByVal keyToCheck As String) As Boolean
        Dim keys As Integer = currentHashtable.Keys.Count
        Dim keyText As String

        Dim HashEnumerator As IEnumerator


        HashEnumerator = currentHashtable.Keys.GetEnumerator
        While HashEnumerator.MoveNext()

            keyText = HashEnumerator.Current()

            ' Despite its name, this compares each entry's value, not its key, with the trimmed
            ' text, ignoring case. The first match returns True.
            If currentHashtable.Item(keyText).ToString.ToUpper = keyToCheck.Trim.ToUpper Then
                Return True
            End If
        End While

        Return False
    End Function


    ''' <summary>
    ''' Typing a name or picking a keyword re-evaluates whether the close button may be enabled.
    ''' </summary>
    Private Sub _keywordDataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _keywordNameTextBox.TextChanged, _selectedKeywordComboBox.SelectedIndexChanged
        Try
            Me.SetStatusOfCloseButton()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handle Enter or spacebar pressed
    ''' </summary>
    Private Sub _keywordNameTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _keywordNameTextBox.KeyPress


        Try
            ' Backspace always passes. Space is always swallowed, and any other character is
            ' swallowed once the text already has MAX_LENGTH characters, so typing stops at 20.
            If CStr(e.KeyChar) <> Chr(Keys.Back) And (e.KeyChar = Chr(Keys.Space) Or Me._keywordNameTextBox.Text.Length >= MAX_LENGTH) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Start help topic
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click

        Try

            ' Each mode opens its own help topic with True.
            Select Case Me._changingStatus
                Case ChangingStatus.Add
                    Me._keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.AddKeyword, True)
                Case ChangingStatus.Edit
                    Me._keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.RenameKeyword, True)
                Case ChangingStatus.Remove
                    Me._keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.RemoveKeyword, True)
            End Select

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Add form acts as child of main window
    ''' </summary>
    Private Sub AddKeywordForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try

            ' Every activation of the form makes the same call as the help button for the current
            ' mode, but with False.
            Select Case Me._changingStatus
                Case ChangingStatus.Add
                    Me._keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.AddKeyword, False)
                Case ChangingStatus.Edit
                    Me._keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.RenameKeyword, False)
                Case ChangingStatus.Remove
                    Me._keywordTableInstance.ShowHelpTopic(Me, KeywordTableHelpTopic.RemoveKeyword, False)
            End Select

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.Owner, ex)
        End Try
    End Sub

End Class
