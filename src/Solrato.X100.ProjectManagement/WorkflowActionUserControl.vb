' Shows one workflow action as a coloured box with its results text, results file link and an
' edited-values marker, and offers buttons to run the action or enter values by hand. The control
' runs nothing itself: clicks raise events such as Run, OpenProjectItem and
' DisplayEnterParametersManuallyDialogBox for the host to handle. Outside preview it listens to
' the action's ResultsUpdated and the project manager's ProjectItemUpdated. Both handlers copy
' runtime-parameter commands from a wizard result into the workflow, raising RedrawWorkflow when
' any parameter changes, and refresh the display. The "All results" link is shown only when a
' database query finds a project item whose metadata ties it to this action's wizard.
Imports System.Text
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.ExceptionManagement

''' <summary>
''' This control displays the status of a single workflow action, and provides buttons to
''' run the action and enter the results.
''' </summary>
''' <remarks></remarks>
Friend Class WorkflowActionUserControl

#Region " Fields "
    Private _action As WorkflowAction
    Private _projectManager As ProjectManager

    ''' <summary>
    ''' Shared by every instance and exposed through RequiredColor and OptionalColor, so other code
    ''' can match the box colours.
    ''' </summary>
    Private Shared _requiredColor As Color = Color.FromArgb(255, 255, 170) 'pale yellow
    Private Shared _optionalColor As Color = Color.FromArgb(224, 224, 255) 'pale purple
#End Region

#Region " Events "
    Public Event Run As EventHandler(Of RunActionEventArgs)
    Public Event OpenProjectItem As EventHandler(Of OpenProjectItemEventArgs)
    Public Event DisplayWizardResults As EventHandler(Of DisplayWizardResultEventArgs)
    Public Event DisplayEnterParametersManuallyDialogBox As EventHandler(Of DisplayEnterParametersManuallyDialogBoxEventArgs)
    Public Event RedrawWorkflow As EventHandler
#End Region

#Region " Constructors, destructors "
    ''' <summary>
    ''' When displayForPreview is true, the interactive parts are hidden and no events are
    ''' subscribed; withGroup decides whether the group header takes up space.
    ''' </summary>
    Public Sub New(ByVal action As WorkflowAction, ByVal displayForPreview As Boolean, ByVal withGroup As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _action = action
        _projectManager = ProjectManager.Instance

        _groupLabel.Text = _action.GroupName

        If withGroup = False Then
            ' The height is reduced before the panel is hidden, so the control closes the gap
            ' instead of leaving blank space where the header was.
            Me.Height -= _groupPanel.Height
            _groupPanel.Visible = False
        End If

        _boxTitleLabel.Text = action.DisplayText

        ' A required box starts at 14 and is 387 wide, while an optional one starts at 78 and is
        ' 323 wide, so both end at 401. Only optional actions keep the Enter values button.
        If action.Required Then
            _boxPanel.BackColor = _requiredColor
            _boxPanel.Left = 14
            _boxPanel.Width = 387
            _enterValuesButton.Visible = False
            _runButton.Text = "Run"
        Else
            _boxPanel.BackColor = _optionalColor
            _boxPanel.Left = 78
            _boxPanel.Width = 323
        End If

        ' The status marker is set in both modes, but results and event subscriptions are only set
        ' up when not previewing.
        UpdateActionStatus()
        If displayForPreview Then
            _fileLinkLabel.Visible = False
            _resultsLabel.Visible = False
            _runButton.Visible = False
            _enterValuesButton.Visible = False
            _boxTitleLabel.Left = 10
            _boxPanel.Width = 250
            Me.Width = 333
            _boxTitleLabel.TextAlign = ContentAlignment.MiddleLeft
            Me.Height -= 20
            _mainPanel.Height -= 20
            ' The main panel moves down 20 and loses 20 of height, so its bottom edge stays where
            ' it was while the control itself shrinks by 20.
            _mainPanel.Top += 20
        Else
            UpdateActionResults()
            ' These subscriptions are the only way the control learns of later changes, so a
            ' preview control never refreshes after construction.
            AddHandler _action.ResultsUpdated, AddressOf _action_ResultsUpdated

            AddHandler _projectManager.ProjectItemUpdated, _
                AddressOf _projectManager_ProjectItemUpdated
        End If

        _groupLabel.Left = 14
    End Sub
#End Region

#Region " Private methods "
    Private Sub UpdateActionStatus()
        ' The marker appears only when a wizard result exists and its default parameter reports
        ' edited values; with no result it is hidden.
        If _action.WizardResult IsNot Nothing AndAlso Common.GetDefaultParameterFromWizardResults(_action.WizardResult).HaveEditedValues Then
            _statusPictureBox.Visible = True
        Else
            _statusPictureBox.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the "All results..." link, depending on whether there are any 
    ''' results that can be displayed using that link.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetVisibleStateOnAllResultsLinkLabel()
        Dim displayLink As Boolean = False

        ' One query fetches every project item of the workflow, then each item costs a separate
        ' metadata query, and the loop stops at the first match.
        Dim paService As New ProjectItemMapService
        Dim projectItems As DataTable = paService.GetAllProjectItemsGuidedAssayBelongsTo(_action.Workflow.WorkflowId).PROJECTITEM

        For Each row As ProjectItemDataSetNoLob.PROJECTITEMRow In projectItems.Rows
            Dim projectItem As New ProjectItemNoLob(row)
            If IsProjectItemCreatedInAction(projectItem) Then
                displayLink = True
                Exit For
            End If
        Next

        _allFilesLinkLabel.Visible = displayLink
    End Sub

    ''' <summary>
    ''' Runs on construction and on every results update; because it ends by refreshing the All
    ''' results link, each call also queries the database.
    ''' </summary>
    Private Sub UpdateActionResults()
        If _action.WizardResult Is Nothing Then
            _resultsLabel.Text = ""
        Else
            Dim defaultParam As IDefaultParameter = Common.GetDefaultParameterFromWizardResults(_action.WizardResult)
            _resultsLabel.Text = defaultParam.FormattedResults
            _commentToolTip.SetToolTip(_resultsLabel, defaultParam.Comment)
        End If

        _fileLinkLabel.Visible = _action.ResultsFile IsNot Nothing
        If _action.ResultsFile Is Nothing Then
            _fileLinkLabel.Text = ""
        Else
            _fileLinkLabel.Text = _action.ResultsFile.Name
        End If

        SetVisibleStateOnAllResultsLinkLabel()
    End Sub

    ''' <summary>
    ''' Commands from GetRuntimeParameterCommands(True) are set and those from False are cleared; a
    ''' True return from either marks a change, and RedrawWorkflow is raised once at the end rather
    ''' than once per command.
    ''' </summary>
    Private Sub UpdateRuntimeParametersFromResult(ByVal result As WizardResult)
        Dim parametersChanged As Boolean = False

        For Each paramCommand As String In result.GetRuntimeParameterCommands(True)
            If _action.Workflow.RuntimeParameters.SetParameter(paramCommand) Then
                parametersChanged = True
            End If
        Next
        For Each paramCommand As String In result.GetRuntimeParameterCommands(False)
            If _action.Workflow.RuntimeParameters.ClearParameter(paramCommand) Then
                parametersChanged = True
            End If
        Next

        If parametersChanged Then
            RaiseEvent RedrawWorkflow(Me, EventArgs.Empty)
        End If
    End Sub
#End Region

#Region " Friend properties "
    Friend Shared ReadOnly Property RequiredColor() As Color
        Get
            Return _requiredColor
        End Get
    End Property

    Friend Shared ReadOnly Property OptionalColor() As Color
        Get
            Return _optionalColor
        End Get
    End Property
#End Region

#Region " Public properties "
    ''' <summary>
    ''' Both arrow points use x = 40 in this control's coordinates; the start sits at the bottom of
    ''' the group label, and the end sits at the top of the main panel.
    ''' </summary>
    Public ReadOnly Property ArrowStartPoint() As Point
        Get
            Return New Point(40, _groupPanel.Top + _groupLabel.Bottom)
        End Get
    End Property

    Public ReadOnly Property ArrowEndPoint() As Point
        Get
            Return New Point(40, _mainPanel.Top)
        End Get
    End Property

    Public ReadOnly Property ActionIsRequired() As Boolean
        Get
            Return _action.Required
        End Get
    End Property
#End Region

#Region " Event handlers "
    Private Sub _fileLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _fileLinkLabel.LinkClicked
        Try
            ' The single results file is always opened with the control software, unlike the All
            ' results dialog, which can choose either program.
            RaiseEvent OpenProjectItem(Me, New OpenProjectItemEventArgs(New ProjectItem(_action.ResultsFile), _action.Workflow, _
                OpenProjectItemWith.ControlSoftware))
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _allFilesLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _allFilesLinkLabel.LinkClicked
        Try
            ' This uses the same filter as SetVisibleStateOnAllResultsLinkLabel, so the list holds
            ' exactly the items that made the link visible.
            Dim projectItemList As New List(Of ProjectItemNoLob)

            Dim projectItemSelected As ProjectItemNoLob = Nothing
            Dim paService As New ProjectItemMapService
            Dim projectItems As DataTable = paService.GetAllProjectItemsGuidedAssayBelongsTo(_action.Workflow.WorkflowId).PROJECTITEM

            For Each row As ProjectItemDataSetNoLob.PROJECTITEMRow In projectItems.Rows
                Dim projectItem As New ProjectItemNoLob(row)
                If IsProjectItemCreatedInAction(projectItem) Then
                    projectItemList.Add(projectItem)
                End If
            Next

            Dim open As Boolean = False
            ' The dialog returns the chosen item and an open flag through its ByRef arguments; any
            ' result other than OK ends here without raising an event.
            If OpenDialogBox.DoModal(FindForm(), _action.DisplayText & " Results", projectItemList, _
                "ProjectManagement_AllResults", projectItemSelected, open) <> DialogResult.OK Then Exit Sub

            ' An open flag of True sends the item to the evaluation software, and otherwise it
            ' goes to the control software.
            If open Then
                RaiseEvent OpenProjectItem(Me, New OpenProjectItemEventArgs(New ProjectItem(projectItemSelected), _
                    _action.Workflow, OpenProjectItemWith.EvaluationSoftware))
            Else
                RaiseEvent OpenProjectItem(Me, New OpenProjectItemEventArgs(New ProjectItem(projectItemSelected), _
                    _action.Workflow, OpenProjectItemWith.ControlSoftware))
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Function IsProjectItemCreatedInAction(ByVal projectItem As ProjectItemNoLob) As Boolean
        Dim projectItemService As New ProjectItemService

        ' Builds a DataTable.Select filter on the metadata rows, for example key = 'Wizard' AND
        ' value = '<this action's WizardId>', since an enum's ToString gives the member name.
        Dim where As New StringBuilder
        where.Append("key = '")
        where.Append(FilterKeys.Wizard.ToString)
        where.Append("' AND value = '")
        where.Append(_action.WizardId)
        where.Append("'")

        ' An item counts as created by this action when at least one of its metadata rows matches
        ' the filter.
        If projectItemService.GetMetaDataForProjectItem( _
            projectItem.ProjectItemId).PROJECTITEMMETADATA.Select(where.ToString).Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub _enterValuesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _enterValuesButton.Click
        Try
            Dim result As WizardResult = _action.WizardResult
            Dim args As New DisplayEnterParametersManuallyDialogBoxEventArgs(_action.WizardId, result, _
                _action.Workflow)

            ' The handler is expected to fill in args.DialogResult and args.WizardResult; the
            ' result is stored and the workflow saved only when the dialog reports OK.
            RaiseEvent DisplayEnterParametersManuallyDialogBox(Me, args)
            If args.DialogResult <> DialogResult.OK Then Exit Sub

            _action.SetWizardResult(args.WizardResult)
            _action.Workflow.Save()
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(FindForm, ex)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _runButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _runButton.Click
        Try
            RaiseEvent Run(Me, New RunActionEventArgs(_action))
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _action_ResultsUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Runtime parameters are applied before the display refresh, so a RedrawWorkflow
            ' raised here happens before this control updates its own labels.
            UpdateRuntimeParametersFromResult(_action.WizardResult)
            UpdateActionStatus()
            UpdateActionResults()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _projectManager_ProjectItemUpdated(ByVal sender As Object, ByVal e As ProjectItemUpdatedEventArgs)
        Try
            ' This runs for any updated project item, so runtime parameters are applied only from a
            ' result made for this workflow in this action.
            If e.ProjectItem.WizardResult IsNot Nothing AndAlso e.ProjectItem.Workflow IsNot Nothing AndAlso _
                e.ProjectItem.Workflow.WorkflowId = _action.Workflow.WorkflowId AndAlso _
                String.Equals(e.ProjectItem.GetMetaDataValue(FilterKeys.Wizard), _action.WizardId, StringComparison.OrdinalIgnoreCase) Then
                UpdateRuntimeParametersFromResult(e.ProjectItem.WizardResult)
            End If
            ' This runs for every updated item, even when the check above fails, because any new
            ' item might be a result of this action and change whether the link should show.
            SetVisibleStateOnAllResultsLinkLabel()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _resultsLabel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _resultsLabel.MouseEnter
        Try
            ' The tooltip is rebuilt on each mouse entry so it shows the current comment; with no
            ' wizard result, all tooltips stay removed.
            _commentToolTip.RemoveAll()
            If _action.WizardResult Is Nothing Then Exit Sub

            Dim defaultParam As IDefaultParameter = Common.GetDefaultParameterFromWizardResults(_action.WizardResult)
            _commentToolTip.SetToolTip(_resultsLabel, defaultParam.Comment)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub
#End Region
End Class
