' Guides the user through a chain of setup questions loaded from an XML file, shows the chip
' recommendation that the answers lead to, previews the resulting workflow, and saves it either as
' a new workflow or into an existing one. Each question control raises either a next-question
' event or a recommendation event; the handlers first trim the stack of question controls back to
' the sender, then append the next question or show the recommendation. Selecting a chip builds an
' adapted clone of that chip's workflow for the preview. The OK handler validates the inputs,
' merges kit default wizard results into the preview's defaults, and writes metadata, properties
' XML and results XML. The constructor is private, so the dialog is only opened through the two
' shared DoModal functions.
Imports Solrato.X100.DatabaseInterface
Imports System.Windows.Forms
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.SharedModules
Imports Solrato.ExceptionManagement

Public Class NewWorkflowDialogBox

#Region "Member Variables"
    ''' <summary>
    ''' Result handed back to the DoModal caller; assigned only when the OK handler completes.
    ''' </summary>
    Private _workflow As Workflow
    ''' <summary>
    ''' Non-Nothing means edit mode: the OK handler saves into this workflow instead of asking for a
    ''' name and target project.
    ''' </summary>
    Private _workflowToEdit As Workflow = Nothing

    ''' <summary>
    ''' Set by DoModal before ShowDialog; it feeds the title, the keyword list for default
    ''' parameters and the detection written into the properties XML.
    ''' </summary>
    Private _currentPurpose As WorkflowPurpose

    Private _rootQuestion As SetupQuestion 'initial highest level of questions
    ''' <summary>
    ''' Ordered stack of the question controls on screen: position i is question level i+1, and it
    ''' mirrors the controls in _questionsLayoutPanel.
    ''' </summary>
    Private _questionControls As New List(Of SetupQuestionUserControl)
    ''' <summary>
    ''' Last capture name typed by the user. It is restored when a chip without a kit is selected
    ''' after a kit has filled the box with its own capture solution.
    ''' </summary>
    Private _captureNameEnteredByUser As String = ""
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Loads "Project.Questions" from the options directory and shows the root question as the
    ''' first level. XmlDocument.Load throws if the file is missing or not well-formed, so the
    ''' dialog cannot be created then.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        InitializeComponent()

        Dim questionsDocument As New System.Xml.XmlDocument
        questionsDocument.Load(System.IO.Path.Combine(ProjectManager.Instance.OptionsDirectory, "Project.Questions"))
        ' SelectSingleNode on the document with this relative path matches only a top-level
        ' element named "Question".
        Dim questionsSection As New XmlManagement.XmlSection(questionsDocument.SelectSingleNode("Question"))

        'Create root question for the head level-question. 
        _rootQuestion = New ProjectManagement.SetupQuestion(questionsSection)

        'Show root question
        ShowQuestion(_rootQuestion)
    End Sub
#End Region

#Region "DoModal"
    ''' <summary>
    ''' Create mode. The ByRef workflow is assigned only on OK, so on Cancel the caller keeps its
    ''' own value. The dialog result is read inside the Using block, before the form is disposed.
    ''' </summary>
    Public Shared Function DoModal(ByVal parent As Form, ByVal purpose As WorkflowPurpose, ByRef workflow As Workflow) As DialogResult
        Using newWorkflowDialogBox As New NewWorkflowDialogBox
        newWorkflowDialogBox._currentPurpose = purpose
        newWorkflowDialogBox.Text = "Create Assay Workflow - " & Workflow.GetPurposeText(purpose)
        ' Autocomplete lists are filled before the dialog is shown.
        newWorkflowDialogBox.AddAutoCompleteValues()
        If newWorkflowDialogBox.ShowDialog(parent) = DialogResult.OK Then
            workflow = newWorkflowDialogBox._workflow
        End If

        Return newWorkflowDialogBox.DialogResult
        End Using
    End Function

    ''' <summary>
    ''' Edit mode. Ligand, capture, answers and chip are prefilled from workflowToEdit. If any
    ''' project item already belongs to this workflow, a message is shown and the dialog opens with
    ''' only Cancel and Help enabled. On OK the ByRef argument is replaced with a workflow reloaded
    ''' by id.
    ''' </summary>
    Public Shared Function DoModal(ByVal parent As Form, ByRef workflowToEdit As Workflow) As DialogResult
        Using newWorkflowDialogBox As New NewWorkflowDialogBox

        Dim projectItemMapService As New ProjectItemMapService
        newWorkflowDialogBox._currentPurpose = workflowToEdit.Purpose

        newWorkflowDialogBox.Text = "Edit Assay Workflow - " & Workflow.GetPurposeText(workflowToEdit.Purpose)
        newWorkflowDialogBox._workflowToEdit = workflowToEdit
        newWorkflowDialogBox.AddAutoCompleteValues()
        ' Runs before the project item check, so the stored answers are shown even when editing is
        ' blocked.
        newWorkflowDialogBox.InitializeDialog(workflowToEdit)
        If projectItemMapService.GetAllProjectItemsGuidedAssayBelongsTo(workflowToEdit.WorkflowId).PROJECTITEM.Count > 0 Then
            MyShowMessage(parent, ProjectManagementMessages.WorkflowEditNotPossible)
            'Disable the whole dialog box
            For Each control As Control In newWorkflowDialogBox.Controls
                control.Enabled = False
            Next
            ' Re-enabled so the user can still leave the dialog or open help.
            newWorkflowDialogBox._cancelButton.Enabled = True
            newWorkflowDialogBox._helpButton.Enabled = True
        End If

        If newWorkflowDialogBox.ShowDialog(parent) = DialogResult.OK Then
            workflowToEdit = newWorkflowDialogBox._workflow
        End If

        Return newWorkflowDialogBox.DialogResult
        End Using
    End Function
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Raised when an answer leads to a recommendation rather than to a further question. Hides the
    ''' preview and capture panel, drops every question level below the sender, and hands the
    ''' recommendation to the chip selection control.
    ''' </summary>
    Private Sub NexRecommendationHandler(ByVal sender As Object, ByVal e As NewSetupRecommendationEventArgs)
        Try
            _overviewGroupBox.Visible = False
            _capturePanel.Visible = False
            _workflowPreviewControl.ClearWorkflow()

            Me.SetCurrentQuestionLevel(_questionControls.IndexOf(DirectCast(sender, SetupQuestionUserControl)))
            _setupRecommendationUserControl.Recommendation = e.Recommendation
            _recommendationGroupBox.Visible = True
        Catch ex As Exception
            Exceptionmanager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raised when an answer leads to a further question. Deeper levels are cut first and the new
    ''' question is appended, so re-answering an earlier question replaces the whole branch below
    ''' it. The recommendation and preview are cleared because they belonged to the old branch.
    ''' </summary>
    Private Sub NextSetupQuestionHandler(ByVal sender As Object, ByVal e As NextSetupQuestionEventArgs)
        Try
            Dim senderQuestionUserControl As SetupQuestionUserControl = DirectCast(sender, SetupQuestionUserControl)
            SetCurrentQuestionLevel(_questionControls.IndexOf(senderQuestionUserControl))
            ShowQuestion(e.NextSetupQuestion)

            'remove recommendation and selection
            _setupRecommendationUserControl.Recommendation = Nothing
            'hide recommendation buttons
            _recommendationGroupBox.Visible = False
            'Hide Preview Related stuff
            _overviewGroupBox.Visible = False
            _capturePanel.Visible = False
            _overviewControl.Visible = False
            _workflowPreviewControl.ClearWorkflow()

        Catch ex As Exception
            Exceptionmanager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the OK button. Steps run in this order: validate, build metadata keys, merge kit
    ''' defaults, collect answers, then create or save. DialogResult is set only at the end, so a
    ''' failed check, a cancelled Save As dialog or an exception leaves the dialog open.
    ''' </summary>
    Private Sub _saveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Try
            If Not Verify() Then
                Return
            End If

            ' Verify has already ensured a chip is selected.
            Dim selectedChip As RecommendedChip = _setupRecommendationUserControl.SelectedChip

            Dim guidedAssayMetaDataKeys As List(Of KeyValuePair(Of String, String)) = _
                        New List(Of KeyValuePair(Of String, String))

            ' Ligand and chip type are always stored; capture only when the chip needs a capture
            ' molecule. Names are trimmed here, while the properties XML below receives the
            ' untrimmed text.
            guidedAssayMetaDataKeys.Add(New KeyValuePair(Of String, String)(FilterKeys.Ligand.ToString, _ligandNameTextBox.Text.Trim))
            guidedAssayMetaDataKeys.Add(New KeyValuePair(Of String, String)(FilterKeys.ChipType.ToString, selectedChip.ChipName))

            If selectedChip.NeedsCaptureMolecule Then
                guidedAssayMetaDataKeys.Add(New KeyValuePair(Of String, String)(FilterKeys.Capture.ToString, _captureNameTextBox.Text.Trim))
            End If

            ' The merge below removes and adds entries on the list held in this variable.
            Dim defaultWizardResults As List(Of WizardResult) = _
                           _workflowPreviewControl.CurrentWorkflow.DefaultWizardResults

            'first add default wizard values (e.g. kit related results or default protein values)
            If Not selectedChip.Kit Is Nothing Then
                ' Each kit default replaces at most one entry, the first with the same wizard id,
                ' and is then appended. Example: defaults with ids A and B plus a kit result with
                ' id B end as A followed by the kit's B.
                For Each wizardResult As WizardResult In selectedChip.Kit.DefaultWizardResult
                    Dim defaultParameter As IDefaultParameter = GetDefaultParameterFromWizardResults(wizardResult)

                    'check if there is already a parameter with same wizard id and replace it
                    Dim wizardResultWithSameWizardId As WizardResult = Nothing

                    'most of the time there won'T make a difference in runtumeParameters as it is a single top.
                    'only multi parameters can have several values and if one of them is replaced by a default value
                    'default parameter list must be adopted. 
                    For Each wizardResultUnderReview As WizardResult In defaultWizardResults
                        ' Entries are matched by the wizard id of the default parameter derived
                        ' from each wizard result.
                        If GetDefaultParameterFromWizardResults(wizardResultUnderReview).WizardId = _
                        defaultParameter.WizardId Then
                            wizardResultWithSameWizardId = wizardResultUnderReview
                            Exit For
                        End If
                    Next

                    If Not wizardResultWithSameWizardId Is Nothing Then
                        defaultWizardResults.Remove(wizardResultWithSameWizardId)
                    End If

                    defaultWizardResults.Add(wizardResult)

                Next
            End If

            'Create setupANswers object
            Dim setupAnswers As New ProjectManagement.SetupAnswers(GetQuestionAndAnswers, _setupRecommendationUserControl.SelectedRecommendation)

            ' New workflow: the user picks a name and a target project, and cancelling that dialog
            ' returns with this one still open. Edit: the existing record is saved in place and
            ' then reloaded by id.
            If _workflowToEdit Is Nothing Then
                Dim workflowName As String = ""
                Dim targetProject As Project = Nothing
                If SaveAsDialogBox.DoModal(Me, "Save Assay Workflow As", ViewDataTypes.Workflows, _
                                           workflowName, targetProject, Nothing) <> DialogResult.OK Then
                    Return
                End If

                ' The capture name is passed only when the chip needs a capture molecule,
                ' otherwise an empty string.
                _workflow = New Workflow(targetProject, workflowName, _
                                         guidedAssayMetaDataKeys, _
                                         "", _
                                         _currentPurpose, _
                                         Workflow.GeneratePropertiesXML(selectedChip.ChipName, selectedChip.KitId, _ligandNameTextBox.Text, _
                                                                        selectedChip.IsCaptureAssay, selectedChip.NeedsCaptureMolecule, _
                                                                        IIf(selectedChip.NeedsCaptureMolecule, _
                                                                            _captureNameTextBox.Text, _
                                                                            "").ToString, _
                                                                        Workflow.GetDetectionFromPurpose(_currentPurpose), _
                                                                        defaultWizardResults, _
                                                                        setupAnswers,
                                                                        New RuntimeParameters), _
                                         _workflowPreviewControl.CurrentWorkflow.GenerateResultsXml.ToString)
            Else
                _workflowToEdit.Save(guidedAssayMetaDataKeys, _
                                     Workflow.GeneratePropertiesXML(selectedChip.ChipName, selectedChip.KitId, _ligandNameTextBox.Text, _
                                                                    selectedChip.IsCaptureAssay, selectedChip.NeedsCaptureMolecule, _
                                                                    IIf(selectedChip.NeedsCaptureMolecule, _
                                                                        _captureNameTextBox.Text, _
                                                                        "").ToString, _
                                                                    Workflow.GetDetectionFromPurpose(_currentPurpose), _
                                                                    defaultWizardResults, _
                                                                    setupAnswers,
                                                                    New RuntimeParameters), _
                                     _workflowPreviewControl.CurrentWorkflow.GenerateResultsXml.ToString)

                ' Reloaded from its id so the caller receives a fresh object for the saved
                ' workflow.
                _workflow = New Workflow(_workflowToEdit.WorkflowId)
            End If

            ' Setting DialogResult on a modally shown form closes it.
            DialogResult = DialogResult.OK

        Catch databaseException As DatabaseInterfaceException
            ' Database errors get their own dialog; any other exception goes to the generic
            ' exception dialog.
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me, databaseException)
        Catch ex As Exception
            Exceptionmanager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cloning keeps the adaptation below from changing the workflow carried by the event. The
    ''' keyword list is uppercased: "CAPTURE" for capture assays, "PURPOSE:" followed by the
    ''' purpose's enum name, and each kit keyword key.
    ''' </summary>
    Private Sub _setupRecommendationUserControl_ChipSelectionChanged(ByVal sender As Object, ByVal e As ChipSelectionChangedEventArgs) Handles _setupRecommendationUserControl.ChipSelectionChanged
        Try
            Dim newWorkflow As Workflow = DirectCast(e.Workflow.Clone, Workflow)
            _overviewControl.Visible = True
            _overviewGroupBox.Visible = True

            'AdeptToUserSettings Workflow
            Dim keyWordsForDefaultParameters As New System.Collections.Specialized.StringCollection
            If e.Chip.IsCaptureAssay Then
                keyWordsForDefaultParameters.Add("Capture".ToUpper)
            End If
            keyWordsForDefaultParameters.Add(("Purpose:" & _currentPurpose.ToString).ToUpper)
            If Not e.Chip.Kit Is Nothing Then
                For Each keyValuePair As KeyValuePair(Of String, String) In e.Chip.Kit.Keywords
                    keyWordsForDefaultParameters.Add(keyValuePair.Key.ToUpper)
                Next
            End If

            newWorkflow.AdeptToUserSettings(_currentPurpose, keyWordsForDefaultParameters)

            _capturePanel.Visible = e.Chip.NeedsCaptureMolecule
            If Not e.Chip.Kit Is Nothing Then
                ' A kit with a capture solution locks the box to that value. Editability is set
                ' before the text, so an empty kit capture solution is written while the box is
                ' editable; if the panel is visible, TextChanged then records the empty text as
                ' the user's value.
                SetCaptureNameTextBoxEditable(String.IsNullOrEmpty(e.Chip.Kit.CaptureSolution))

                _captureNameTextBox.Text = e.Chip.Kit.CaptureSolution

                'add values from kit to the workflow's default wizard results
                For Each wizardResult As WizardResult In e.Chip.Kit.DefaultWizardResult
                    newWorkflow.AddDefaultWizardResults(wizardResult)
                Next
            Else
                SetCaptureNameTextBoxEditable(True)
                ' No kit: the box becomes editable again and shows the last name the user typed.
                _captureNameTextBox.Text = _captureNameEnteredByUser
            End If

            _workflowPreviewControl.DisplayWorkflow(newWorkflow, True)

            Dim kitName As String = ""
            If Not e.Chip.Kit Is Nothing Then
                kitName = e.Chip.Kit.Name
            End If

            ' The kit name stays empty when the chip has no kit.
            _overviewControl.SetValues(e.Chip.IsCaptureAssay, e.Chip.NeedsCaptureMolecule, _
                                       e.Chip.ChipName, kitName)
        Catch ex As Exception
            Exceptionmanager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Same help topic as on activation, with the last argument True instead of False.
            ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_CreateWorkflow", "gs_ProjectManagement_CreateWorkflow", True)
        Catch ex As Exception
            Exceptionmanager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Text changes are recorded as user input only while the box is editable and visible; a
    ''' read-only box means the text came from a kit.
    ''' </summary>
    Private Sub _captureNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _captureNameTextBox.TextChanged
        Try
            'Capturename is changed, but passiert due to an update of the control or manually changed?
            'If text is is set by program: Textbox is readonly. 
            If Not _captureNameTextBox.ReadOnly AndAlso _
               _captureNameTextBox.Visible Then
                _captureNameEnteredByUser = _captureNameTextBox.Text
            End If
        Catch ex As Exception
            Exceptionmanager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub NewWorkflowDialogBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ProjectManager.Instance.ShowHelp(Me, "ProjectManagement_CreateWorkflow", "gs_ProjectManagement_CreateWorkflow", False)
        Catch ex As Exception
            Exceptionmanager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Initializes the SetupswizardDialog for Editmode.  
    ''' </summary>
    ''' <param name="workflow">The workflow that should be loaded for editmode. </param>
    Private Sub InitializeDialog(ByVal workflow As Workflow)
        ' Edit-mode prefill, called after the autocomplete lists are filled and before the dialog
        ' is shown.
        _ligandNameTextBox.Text = workflow.LigandName

        'load capture if aplicaple
        If workflow.NeedsCapturesolution Then
            _captureNameTextBox.Text = workflow.CaptureSolutionName
            _captureNameEnteredByUser = workflow.CaptureSolutionName
        End If

        ' Levels are 1-based, matching GetCurrentQuestionLevel.
        Dim questionLevelCounter As Integer = 1

        'Set the answers
        For Each questionAndAnswer As KeyValuePair(Of String, String) In workflow.SelectedSetupAnswers.QuestionAndAnswers
            'get SetupQuestionUserControl
            If questionLevelCounter > _questionControls.Count Then
                ' The count is read on every pass, so it includes controls added while earlier
                ' answers were applied. When stored answers outnumber the shown levels the method
                ' returns here, and the chip selection at the end is skipped as well.
                Return
            End If
            Dim setupQuestionUserControl As SetupQuestionUserControl = _
            GetCurrentQuestionLevel(questionLevelCounter)

            If setupQuestionUserControl Is Nothing Then
                Return
            End If

            ' Stored answers are applied by position only; the question text in the key is not
            ' compared.
            setupQuestionUserControl.Answer = questionAndAnswer.Value
            questionLevelCounter += 1
        Next

        'Show selected chip
        _setupRecommendationUserControl.SetSelectedRecommendation(workflow.SelectedSetupAnswers.SelectedRecommendation)

    End Sub

    ''' <summary>
    ''' Collects every level shown, in order, as question text and answer pairs. This is the list
    ''' InitializeDialog replays by position in edit mode.
    ''' </summary>
    Private Function GetQuestionAndAnswers() As List(Of KeyValuePair(Of String, String))
        Dim result As New List(Of KeyValuePair(Of String, String))

        'Collect the questions and answers
        For Each setupQuestionUserControl As SetupQuestionUserControl In _questionControls
            result.Add(New KeyValuePair(Of String, String)(setupQuestionUserControl.Question, _
                                                           setupQuestionUserControl.Answer))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Values from both services are appended, so a value known to both appears twice in the
    ''' autocomplete source.
    ''' </summary>
    Private Sub AddAutoCompleteValues()
        Dim projectItemService As New ProjectItemService
        _ligandNameTextBox.AutoCompleteCustomSource.AddRange(DirectCast(projectItemService.GetDestinctMetaDataValues(FilterKeys.Ligand.ToString).ToArray(GetType(String)), String()))
        _captureNameTextBox.AutoCompleteCustomSource.AddRange(DirectCast(projectItemService.GetDestinctMetaDataValues(FilterKeys.Capture.ToString).ToArray(GetType(String)), String()))

        Dim guidedAssayService As New GuidedAssayService()
        _ligandNameTextBox.AutoCompleteCustomSource.AddRange(DirectCast(guidedAssayService.GetDestinctMetaDataValues(FilterKeys.Ligand.ToString).ToArray(GetType(String)), String()))
        _captureNameTextBox.AutoCompleteCustomSource.AddRange(DirectCast(guidedAssayService.GetDestinctMetaDataValues(FilterKeys.Capture.ToString).ToArray(GetType(String)), String()))
    End Sub

    ''' <summary>
    ''' Appends a new question level. The width matches the panel once, at creation. The handlers
    ''' attached here are detached again in SetCurrentQuestionLevel.
    ''' </summary>
    Private Sub ShowQuestion(ByVal question As SetupQuestion)
        Dim setupQuestionUserControl As New SetupQuestionUserControl(question)
        _questionsLayoutPanel.Controls.Add(setupQuestionUserControl)
        setupQuestionUserControl.Width = _questionsLayoutPanel.Width
        AddHandler setupQuestionUserControl.NewRecommendation, AddressOf NexRecommendationHandler
        AddHandler setupQuestionUserControl.NextSetupQuestion, AddressOf NextSetupQuestionHandler

        _questionControls.Add(setupQuestionUserControl)
    End Sub

    ''' <summary>
    ''' Shifts the current question level (and therefore in the _QuestionControls collection) by a certain number of 
    ''' levels and removes QuestionControls with higher levels
    ''' </summary>
    ''' <param name="index">The index of the questionControl, whose next questionControl should be the current level
    ''' </param>
    Private Sub SetCurrentQuestionLevel(ByVal index As Integer)
        ' Example: sender at index 1 with 4 levels gives index 2; the loop removes indexes 3 and 2
        ' and keeps 0 and 1. If the sender is the last level, nothing is removed.
        index += 1 'we want to set questionControl with next index to current controlstack 
        If index < _questionControls.Count Then
            ' Walking backwards means each removal leaves the indexes still to be visited
            ' unchanged.
            For i As Integer = _questionControls.Count - 1 To index Step -1
                Dim questionToRemove As SetupQuestionUserControl = _questionControls.Item(i)
                ' Detached so removed controls no longer call back into the dialog.
                RemoveHandler questionToRemove.NewRecommendation, AddressOf NexRecommendationHandler
                RemoveHandler questionToRemove.NextSetupQuestion, AddressOf NextSetupQuestionHandler
                _questionsLayoutPanel.Controls.Remove(questionToRemove)
                _questionControls.Remove(questionToRemove)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Offsetfunction to avoid calulating levels and indexes for setupQuestionuserControls multiples times.  
    ''' </summary>
    ''' <param name="index">The level that should be returned. (I.e. Level 1 is index 0 in datasource) </param>
    ''' <returns>The controllevel</returns>
    Private Function GetCurrentQuestionLevel(ByVal index As Integer) As SetupQuestionUserControl
        ' Level 1 maps to index 0. List.Item throws ArgumentOutOfRangeException for a level
        ' outside 1 to Count.
        Return _questionControls.Item(index - 1)
    End Function

    ''' <summary>
    ''' Runs the checks in order; the first failure shows its message, focuses the related field and
    ''' returns False. The length checks matter because MaxLength limits typing but not text set
    ''' from code, as in edit mode.
    ''' </summary>
    Private Function Verify() As Boolean
        'Check if a name has been entered for the ligand
        Dim ligandName As String = _ligandNameTextBox.Text.Trim()
        If ligandName.Length = 0 Then
            MyShowMessage(Me, ProjectManagementMessages.MissingLigandName)
            _ligandNameTextBox.Focus()
            Return False
        End If

        'check if ligand name does not exceed maximum length
        If ligandName.Length > _ligandNameTextBox.MaxLength Then
            MyShowMessage(Me, ProjectManagementMessages.LigandNameTooLong)
            _ligandNameTextBox.Focus()
            Return False
        End If

        'check that there is a chip selected
        If _setupRecommendationUserControl.SelectedChip Is Nothing Then
            MyShowMessage(Me, ProjectManagementMessages.AChipMustBeSelected)
            _setupRecommendationUserControl.Focus()
            Return False
        End If

        'check that a capture molecule is entered if based on chip selection one is needed'
        If _setupRecommendationUserControl.SelectedChip.NeedsCaptureMolecule Then
            ' The same variable now holds the trimmed capture name.
            ligandName = _captureNameTextBox.Text.Trim()
            If ligandName.Length = 0 Then
                MyShowMessage(Me, ProjectManagementMessages.MissingCaptureName)
                _captureNameTextBox.Focus()
                Return False
            End If

            'check if capture name does not exceed maximum length
            If ligandName.Length > _captureNameTextBox.MaxLength Then
                MyShowMessage(Me, ProjectManagementMessages.CaptureNameTooLong)
                _captureNameTextBox.Focus()
                Return False
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' A read-only box takes its parent's background to look locked, and ReadOnly also tells the
    ''' TextChanged handler that the text came from code.
    ''' </summary>
    Private Sub SetCaptureNameTextBoxEditable(ByVal editable As Boolean)
        If editable Then
            _captureNameTextBox.ReadOnly = False
            _captureNameTextBox.BackColor = SystemColors.Window
        Else
            _captureNameTextBox.ReadOnly = True
            _captureNameTextBox.BackColor = _captureNameTextBox.Parent.BackColor
        End If
    End Sub
#End Region

End Class
