' Shows a workflow as a vertical list of action controls, with an overview panel at the top
' outside preview mode, and passes the actions' events on to the hosting code. DisplayWorkflow is
' the entry point: it stores the workflow and calls FillWorkflow, which tears down the previous
' controls through ClearLayoutPanel and then builds one bordered panel for each run of consecutive
' actions that share a group name. Each group panel can paint an arrow across its actions through
' FlowLayoutPanelPaintHandler and DrawArrow. The stored workflow is shared by the report, redraw
' and edit-dialog paths, so PrepareReportSection needs a workflow to have been displayed first.
Imports System.Drawing.Drawing2D
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.X100.DatabaseInterface
Imports Solrato.ExceptionManagement

Public Partial Class WorkflowControl

#Region " Private members "
    Private _workflow As Workflow
    ''' <summary>
    ''' Holds every action control created by FillWorkflow so that ClearLayoutPanel can detach this
    ''' control's handlers and dispose them before the next rebuild.
    ''' </summary>
    Private _workflowActionControls As List(Of WorkflowActionUserControl) = New List(Of WorkflowActionUserControl)
    ''' <summary>
    ''' Declared WithEvents, so the EditWorkflow handler below follows whichever overview control
    ''' FillWorkflow last assigned here.
    ''' </summary>
    Private WithEvents _assayOverviewControl As LigandAttachementOverviewControl
    ''' <summary>
    ''' The arrow is filled with the same colour the action controls use for required actions.
    ''' </summary>
    Private _arrowBrush As SolidBrush = New SolidBrush(WorkflowActionUserControl.RequiredColor)
    ''' <summary>
    ''' Background shared by the overview panel and every group panel.
    ''' </summary>
    Private _overViewBackColor As Color = Color.FromArgb(&HF5, &HF5, &HFF)
    Private Const ARROW_HEADWIDTH As Integer = 15
    ''' <summary>
    ''' Length of the arrow head, measured back from its tip.
    ''' </summary>
    Private Const ARROW_HEADHEIGHT As Integer = 15
    ''' <summary>
    ''' Width of the arrow shaft; the head is twice this wide.
    ''' </summary>
    Private Const ARROW_BASEWIDTH As Integer = 15
#End Region


    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region " Events "

    Public Event Run(ByVal sender As Object, ByVal e As RunActionEventArgs)
    Public Event OpenProjectItem(ByVal sender As Object, ByVal e As OpenProjectItemEventArgs)
    Public Event DisplayWizardResults As EventHandler(Of DisplayWizardResultEventArgs)
    Public Event DisplayEnterParametersManuallyDialogBox As EventHandler(Of DisplayEnterParametersManuallyDialogBoxEventArgs)
#End Region

#Region " Public Methods "

    Public Sub ClearWorkflow()
        ' Passing Nothing makes FillWorkflow clear the panel and add nothing, which leaves the
        ' control empty.
        DisplayWorkflow(Nothing, True)
        _workflow = Nothing
    End Sub

    Public Sub UpdateUserInterface()
    End Sub

    Public Sub PrepareReportSection(ByVal e As PrepareReportSectionEventArgs)
        ' Dereferences _workflow, so a workflow must be displayed before a report section is
        ' prepared.
        e.Variables.SetVariable("PageHeader.NameAndFolder", _workflow.Name)

        If _workflow.NeedsCapturesolution Then
            e.Variables.SetVariable("Assay.CaptureMolecule", _workflow.CaptureSolutionName)
        End If

        ' Stays empty when the workflow's kit id is not among the project manager's kits.
        Dim kitItemName As String = ""
        If ProjectManager.Instance.Kits.Contains(_workflow.KitId) Then
            kitItemName = ProjectManager.Instance.Kits(_workflow.KitId).Name
        End If

        e.Variables.SetVariable("Assay.KitName", kitItemName)
        ' IIf returns Object, so ToString turns the chosen literal into the string the report
        ' variable expects.
        e.Variables.SetVariable("Assay.IsCaptureAssay", IIf(_workflow.UseCapture, "True", "False").ToString)
        e.Variables.SetVariable("Assay.ChipName", _workflow.ChipName)
        e.Variables.SetVariable("Assay.NeedCaptureMolecule", IIf(_workflow.NeedsCapturesolution, "True", "False").ToString)

        e.Variables.SetVariable("Assay.Ligand", _workflow.LigandName)

        ' Adds one row for every action in the workflow, including actions that FillWorkflow hides
        ' because of runtime conditions.
        For Each action As WorkflowAction In _workflow
            Dim actionItem As TableRowItem = e.TableRows.AddTableRow
            actionItem.SetColumnVariable("ActionTable.GroupHeader", action.GroupName)
            actionItem.SetColumnVariable("ActionTable.Title", action.DisplayText)
            If action.WizardResult Is Nothing Then
                actionItem.SetColumnVariable("ActionTable.Result", "")
            Else
                Dim defaultParameter As IDefaultParameter = Common.GetDefaultParameterFromWizardResults(action.WizardResult)
                ' Line breaks in the formatted results are reduced to carriage returns for the
                ' report table.
                actionItem.SetColumnVariable("ActionTable.Result", defaultParameter.FormattedResults.Replace(Constants.vbNewLine, vbCr))
            End If
            If action.ResultsFile Is Nothing Then
                actionItem.SetColumnVariable("ActionTable.FileReference", "")
            Else
                actionItem.SetColumnVariable("ActionTable.FileReference", action.ResultsFile.Name)
            End If

        Next

    End Sub

    Public Sub EnableUserInterface(ByVal enable As Boolean)
        ' Disabling the outer panel also disables every group panel and action control inside it.
        _flowLayoutPanel.Enabled = enable
    End Sub

#End Region


#Region " Public properties"
    Public ReadOnly Property CurrentWorkflow() As Workflow
        Get
            Return _workflow
        End Get
    End Property

    Public Sub DisplayWorkflow(ByVal workflow As Workflow, ByVal displayForPreview As Boolean)
        ' Layout is suspended while all the child panels are replaced, and the Finally block
        ' resumes it even if building fails, so the panel is never left suspended.
        Try
            _flowLayoutPanel.SuspendLayout()
            _workflow = workflow
            FillWorkflow(displayForPreview)
        Finally
            _flowLayoutPanel.ResumeLayout()
            ' Forces a repaint so the group panels redraw their arrows for the new content.
            _flowLayoutPanel.Refresh()
        End Try
    End Sub
#End Region


#Region " private methods "

    Private Sub FillWorkflow(ByVal displayForPreview As Boolean)
        Dim isNewGroup As Boolean = False
        Dim currentgroup As String = ""
        Dim actionControlGroupContainer As FlowLayoutPanel = Nothing

        Dim displayAction As Boolean = False
        ClearLayoutPanel()

        ' A null or empty workflow leaves the panel cleared with no overview and no groups.
        If (_workflow IsNot Nothing) AndAlso (_workflow.Count <> 0) Then
            Dim assayOverviewGroupContainer As FlowLayoutPanel

            ' The overview control is created even in preview mode, because each added action
            ' control sets its width.
            _assayOverviewControl = New LigandAttachementOverviewControl(_workflow)

            'When in preview mode, don't add the overview panel..
            If Not (displayForPreview) Then
                assayOverviewGroupContainer = New FlowLayoutPanel
                assayOverviewGroupContainer.BackColor = _overViewBackColor
                assayOverviewGroupContainer.BorderStyle = BorderStyle.FixedSingle
                assayOverviewGroupContainer.FlowDirection = FlowDirection.TopDown
                assayOverviewGroupContainer.AutoSize = True
                assayOverviewGroupContainer.AutoSizeMode = AutoSizeMode.GrowOnly
                assayOverviewGroupContainer.Controls.Add(_assayOverviewControl)
                _flowLayoutPanel.Controls.Add(assayOverviewGroupContainer)
            End If

            For Each action As WorkflowAction In _workflow
                displayAction = False

                'Do not display if a runtime parameter condition is not met.
                For Each runTimeParam As String In action.IfRuntimeConditions
                    ' Setting displayAction to True marks the action to be skipped: this happens
                    ' when any required runtime parameter is not set.
                    If _workflow.RuntimeParameters.IsParameterSet(runTimeParam) = False Then
                        displayAction = True
                        Exit For
                    End If
                Next
                For Each runTimeParam As String In action.ifNotRuntimeConditions
                    ' The action is also skipped when any parameter in its "if not" list is set.
                    If _workflow.RuntimeParameters.IsParameterSet(runTimeParam) = True Then
                        displayAction = True
                        Exit For
                    End If
                Next

                If displayAction = False Then
                    ' Only consecutive actions share a panel: groups A, A, B, A give three panels,
                    ' the second A starting a new one because currentgroup is B by then.
                    If actionControlGroupContainer IsNot Nothing AndAlso action.GroupName = currentgroup Then
                        isNewGroup = False
                    Else
                        isNewGroup = True
                        'Add a new group of actions
                        actionControlGroupContainer = New FlowLayoutPanel
                        actionControlGroupContainer.BackColor = _overViewBackColor
                        actionControlGroupContainer.BorderStyle = BorderStyle.FixedSingle
                        actionControlGroupContainer.FlowDirection = FlowDirection.TopDown
                        actionControlGroupContainer.AutoSize = True
                        ' Group panels grow and shrink with their actions, while the overview
                        ' panel only grows.
                        actionControlGroupContainer.AutoSizeMode = AutoSizeMode.GrowAndShrink

                        ' Each group panel draws its own arrow; ClearLayoutPanel removes this
                        ' handler again before disposing the panel.
                        AddHandler actionControlGroupContainer.Paint, AddressOf FlowLayoutPanelPaintHandler
                        _flowLayoutPanel.Controls.Add(actionControlGroupContainer)
                    End If
                    ' isNewGroup tells the action control whether it is the first one in its
                    ' panel.
                    Dim ua As WorkflowActionUserControl = New WorkflowActionUserControl(action, displayForPreview, isNewGroup)
                    actionControlGroupContainer.Controls.Add(ua)
                    ' The overview takes the width of the most recently added action control, so
                    ' it ends up as wide as the last one.
                    _assayOverviewControl.Width = ua.Width
                    _workflowActionControls.Add(ua)

                    AddHandler ua.Run, AddressOf RunActionEventHandler
                    AddHandler ua.OpenProjectItem, AddressOf OpenActionEventHandler
                    AddHandler ua.DisplayWizardResults, AddressOf DisplayResultsEventHandler
                    AddHandler ua.DisplayEnterParametersManuallyDialogBox, AddressOf DisplayEnterParametersManuallyDialogBoxHandler
                    AddHandler ua.RedrawWorkflow, AddressOf RedrawEventHandler
                    currentgroup = action.GroupName
                End If
            Next action
        End If
    End Sub

    Private Sub ClearLayoutPanel()
        Dim oldPanels As List(Of FlowLayoutPanel) = New List(Of FlowLayoutPanel)
        ' The children are copied to a list before Controls.Clear so they can still be disposed
        ' after being detached; every child added by FillWorkflow is a FlowLayoutPanel.
        For Each child As FlowLayoutPanel In _flowLayoutPanel.Controls
            RemoveHandler child.Paint, AddressOf FlowLayoutPanelPaintHandler
            oldPanels.Add(child)
        Next
        _flowLayoutPanel.Controls.Clear()
        For Each ua As WorkflowActionUserControl In _workflowActionControls
            RemoveHandler ua.Run, AddressOf RunActionEventHandler
            RemoveHandler ua.OpenProjectItem, AddressOf OpenActionEventHandler
            RemoveHandler ua.DisplayWizardResults, AddressOf DisplayResultsEventHandler
            RemoveHandler ua.DisplayEnterParametersManuallyDialogBox, AddressOf DisplayEnterParametersManuallyDialogBoxHandler
            RemoveHandler ua.RedrawWorkflow, AddressOf RedrawEventHandler
            ' Handlers are removed before disposal so the disposed controls no longer hold
            ' references back to this control.
            ua.Dispose()

        Next
        _workflowActionControls.Clear()
        For Each child As FlowLayoutPanel In oldPanels
            child.Dispose()
        Next
        If _assayOverviewControl IsNot Nothing Then
            _assayOverviewControl.Dispose()
        End If
    End Sub

    Private Sub RunActionEventHandler(ByVal sender As Object, ByVal e As RunActionEventArgs)
        Try
            ' Re-raised with Me as the sender, so subscribers see this control rather than the
            ' action control; an exception from a subscriber is shown in a dialog over the
            ' containing form instead of reaching the action control.
            RaiseEvent Run(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub DisplayResultsEventHandler(ByVal sender As Object, ByVal e As DisplayWizardResultEventArgs)
        Try
            RaiseEvent DisplayWizardResults(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub DisplayEnterParametersManuallyDialogBoxHandler(ByVal sender As Object, ByVal e As DisplayEnterParametersManuallyDialogBoxEventArgs)
        Try
            RaiseEvent DisplayEnterParametersManuallyDialogBox(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub OpenActionEventHandler(ByVal sender As Object, ByVal e As OpenProjectItemEventArgs)
        Try
            RaiseEvent OpenProjectItem(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a seven-point arrow pointing down. For from (100,10) to (100,200), the shaft runs
    ''' from about x 92–108 at y 10 down to y 185, the head spans x 85–115 at y 185, and the tip is
    ''' at (100,200). Half the base width is 7.5, so coordinates are rounded when converted to
    ''' Point.
    ''' </summary>
    Private Sub DrawArrow(ByRef g As Graphics, ByVal fromPoint As Point, ByVal toPoint As Point)

        Dim points As Point() = New Point() _
            {New Point(fromPoint.X - (ARROW_BASEWIDTH / 2), fromPoint.Y) _
             , New Point(fromPoint.X + (ARROW_BASEWIDTH / 2), fromPoint.Y) _
             , New Point(fromPoint.X + (ARROW_BASEWIDTH / 2), toPoint.Y - ARROW_HEADHEIGHT) _
             , New Point(toPoint.X + (ARROW_BASEWIDTH / 2) + (ARROW_BASEWIDTH / 2), toPoint.Y - ARROW_HEADHEIGHT) _
             , toPoint _
             , New Point(toPoint.X - (ARROW_BASEWIDTH / 2) - (ARROW_BASEWIDTH / 2), toPoint.Y - ARROW_HEADHEIGHT) _
             , New Point(toPoint.X - (ARROW_BASEWIDTH / 2), toPoint.Y - ARROW_HEADHEIGHT) _
             }

        ' Filled first and then outlined in gray so the edge stays visible over the fill.
        g.FillPolygon(_arrowBrush, points)
        g.DrawPolygon(Pens.Gray, points)
    End Sub

    Private Sub FlowLayoutPanelPaintHandler(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try
            Dim panel As FlowLayoutPanel = DirectCast(sender, FlowLayoutPanel)
            Dim includeArrow As Boolean = True

            ' A panel with at most one control gets no arrow.
            If panel.Controls.Count <= 1 Then
                'A single action does execute it is done automatically so no arrow will be needed.
                Exit Sub
            End If
            Dim actionControl As WorkflowActionUserControl

            For Each ctrl As Control In panel.Controls
                actionControl = TryCast(ctrl, WorkflowActionUserControl)
                If actionControl IsNot Nothing Then
                    ' The arrow is drawn only if at least one action in the panel is not required;
                    ' a panel whose actions are all required exits below without one.
                    If actionControl.ActionIsRequired = False Then
                        includeArrow = False
                        Exit For
                    End If
                End If
            Next
            If includeArrow = True Then
                Exit Sub
            End If

            Dim startPoint, endPoint As Point

            actionControl = DirectCast(panel.Controls(0), WorkflowActionUserControl)
            startPoint = actionControl.ArrowStartPoint
            ' The arrow points come from the action controls, and adding each control's Top moves
            ' their Y into the group panel's coordinates.
            startPoint.Y += actionControl.Top

            ' The arrow runs from the first control in the panel to the last one.
            actionControl = DirectCast(panel.Controls(panel.Controls.Count - 1), WorkflowActionUserControl)
            endPoint = actionControl.ArrowEndPoint
            endPoint.Y += actionControl.Top

            DrawArrow(e.Graphics, startPoint, endPoint)
        Catch ex As Exception
            'panel not found or no gfx.
        End Try

    End Sub

    Private Sub RedrawEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' Rebuilds every control from the stored workflow, always in non-preview mode.
        DisplayWorkflow(_workflow, False)
    End Sub
#End Region

#Region " Assay overview events "

    Private Sub WorkflowControl_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Enter
        Try
            ' Shows the workflow help topic whenever focus enters this control.
            ProjectManager.Instance.ShowHelp(ParentForm, "ProjectManagement_ViewWorkflow", "gs_ProjectManagement_ViewWorkflow", False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _assayOverviewControl_EditWorkflow(ByVal sender As Object, ByVal e As EventArgs) Handles _assayOverviewControl.EditWorkflow
        Try
            ' The dialog is given the stored workflow itself, and the same object is displayed
            ' again only when the user confirms with OK.
            Dim result As DialogResult = NewWorkflowDialogBox.DoModal(FindForm, _workflow)

            If (result <> DialogResult.OK) Then
                Exit Sub
            End If
            DisplayWorkflow(_workflow, False)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub


#End Region

End Class
