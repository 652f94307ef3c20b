' Hosts a data view and a set of run and workflow buttons, and turns user actions into events for
' whatever form contains it. InitializeData must be called first: it subscribes to the project
' manager's update events and fills the data view, and each later update from the project manager
' rebuilds the view with the same settings. The host sets button availability through
' UpdateUserInterface or EnableUserInterface, and whichever is called last decides the state.
' Exceptions thrown while raising events are caught here and shown in a dialog, with database
' errors getting their own dialog where they are caught separately.
Imports Solrato.X100.DatabaseInterface

Public Class MainViewUserControl

    ''' <summary>
    ''' Because the field is declared WithEvents, assigning it in InitializeData attaches the
    ''' Handles-marked handlers below; until then it is Nothing and no project updates reach this
    ''' control.
    ''' </summary>
    Private WithEvents _projectManager As ProjectManager

    ''' <summary>
    ''' Kept so every rebuild of the data view after a project update uses the same flag the host
    ''' passed to InitializeData.
    ''' </summary>
    Private _hideAllOpenButtons As Boolean

    Public Event OpenProjectItem(ByVal sender As Object, ByVal e As OpenProjectItemEventArgs)
    Public Event OpenWorkflow(ByVal sender As Object, ByVal e As OpenWorkflowEventArgs)
    Public Event RunManualRun(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event RunWizard(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub InitializeData(ByVal hideAllOpenButtons As Boolean)
        ' Listen for updates from other sources
        _projectManager = ProjectManager.Instance

        _hideAllOpenButtons = hideAllOpenButtons
        _viewDataControl.InitializeData(_hideAllOpenButtons, True, ViewDataTypes.All)
    End Sub

    Public Sub UpdateUserInterface(ByVal isOnline As Boolean, ByVal isInstrumentRunning As Boolean, ByVal chipDocked As Boolean)
        ' Manual run needs all three conditions: online, not running and a docked chip. For
        ' example, online with no run but no chip gives False, and offline gives False whatever
        ' the other two values are.
        _runManualRunButton.Enabled = If(isOnline, Not isInstrumentRunning AndAlso chipDocked, False)
        ' The remaining controls depend only on whether the instrument is running, not on
        ' connection or chip state.
        _runWizardButton.Enabled = Not isInstrumentRunning
        _advancedRunsButton.Enabled = Not isInstrumentRunning
        _hideAdvancedRunsButton.Enabled = Not isInstrumentRunning
        _newKineticsWorkflowButton.Enabled = Not isInstrumentRunning
        _newBindingWorkflowButton.Enabled = Not isInstrumentRunning
        _viewDataControl.Enabled = Not isInstrumentRunning
    End Sub

    ''' <summary>
    ''' Sets every control to the same value, so True enables manual run even when offline or with
    ''' no chip docked, overriding what UpdateUserInterface worked out.
    ''' </summary>
    Public Sub EnableUserInterface(ByVal enable As Boolean)
        _runManualRunButton.Enabled = enable
        _runWizardButton.Enabled = enable
        _advancedRunsButton.Enabled = enable
        _hideAdvancedRunsButton.Enabled = enable
        _newKineticsWorkflowButton.Enabled = enable
        _newBindingWorkflowButton.Enabled = enable
        _viewDataControl.Enabled = enable
    End Sub

    ''' <summary>
    ''' Passes the refresh to the data view, whereas the project-manager handlers call
    ''' InitializeData again instead.
    ''' </summary>
    Public Sub RefreshData()
        _viewDataControl.RefreshData()
    End Sub

#Region "Open Events"
    Private Sub _newKineticsWorkflowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _newKineticsWorkflowButton.Click
        Try
            Dim newWorkflow As Workflow = Nothing
            ' The dialog's owner is the containing form, and the purpose argument is the only
            ' difference from the binding-analysis handler below.
            Dim result As DialogResult = NewWorkflowDialogBox.DoModal(Me.FindForm, WorkflowPurpose.Kinetics, newWorkflow)
            ' OpenWorkflow is raised only on OK and carries whatever newWorkflow holds once
            ' DoModal returns; cancelling raises nothing.
            If result = System.Windows.Forms.DialogResult.OK Then
                RaiseEvent OpenWorkflow(Me, New OpenWorkflowEventArgs(newWorkflow))
            End If

        Catch ex As DatabaseInterfaceException
            ' This catch must stay before the general Exception catch, or database errors would
            ' fall into the generic dialog instead.
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.ParentForm, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub
    Private Sub _newBindingWorkflowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newBindingWorkflowButton.Click
        Try
            Dim newWorkflow As Workflow = Nothing
            Dim result As DialogResult = NewWorkflowDialogBox.DoModal(Me.FindForm, WorkflowPurpose.BindingAnalysis, newWorkflow)
            If result = System.Windows.Forms.DialogResult.OK Then
                RaiseEvent OpenWorkflow(Me, New OpenWorkflowEventArgs(newWorkflow))
            End If

        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.ParentForm, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _advancedRunsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _advancedRunsButton.Click
        Try
            ' These two handlers form a toggle: the advanced button is hidden exactly while the
            ' advanced group box is shown.
            _advancedRunsButton.Visible = False
            _advancedRunsGroupBox.Visible = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _hideAdvancedRunsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _hideAdvancedRunsButton.Click
        Try
            _advancedRunsButton.Visible = True
            _advancedRunsGroupBox.Visible = False
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _runManualRunButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _runManualRunButton.Click
        Try
            ' RaiseEvent runs the host's handlers synchronously, so any exception they throw is
            ' caught and shown by this method.
            RaiseEvent RunManualRun(Me, New EventArgs())
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.ParentForm, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _runWizardButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _runWizardButton.Click
        Try
            RaiseEvent RunWizard(Me, New EventArgs())
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.ParentForm, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _viewDataControl_OpenProjectItem(ByVal sender As Object, ByVal e As OpenProjectItemEventArgs) Handles _viewDataControl.OpenProjectItem
        Try
            ' The event arguments are forwarded unchanged, but the sender becomes this control
            ' instead of the inner data view.
            RaiseEvent OpenProjectItem(Me, e)
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.ParentForm, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _viewDataControl_OpenWorkflow(ByVal sender As System.Object, ByVal e As OpenWorkflowEventArgs) Handles _viewDataControl.OpenWorkflow
        Try
            RaiseEvent OpenWorkflow(Me, e)
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.ParentForm, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub
#End Region

#Region "Events from ProjectManager"
    Private Sub _projectManager_FolderUpdated(ByVal sender As Object, ByVal e As FolderUpdatedEventArgs) Handles _projectManager.FolderUpdated
        Try
            ' Each update rebuilds the whole data view with the same arguments InitializeData
            ' used, whatever the folder change was.
            _viewDataControl.InitializeData(_hideAllOpenButtons, True, ViewDataTypes.All)
        Catch ex As DatabaseInterfaceException
            DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me.ParentForm, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _projectManager_ProjectItemUpdated(ByVal sender As Object, ByVal e As ProjectItemUpdatedEventArgs) Handles _projectManager.ProjectItemUpdated
        Try
            ' Unlike the folder handler, this one has no separate database catch, so database
            ' errors here go to the general exception dialog; the same holds for the two handlers
            ' below.
            _viewDataControl.InitializeData(_hideAllOpenButtons, True, ViewDataTypes.All)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _projectManager_SearchKeyUpdated(ByVal sender As Object, ByVal e As SearchKeyUpdatedEventArgs) Handles _projectManager.SearchKeyUpdated
        Try
            _viewDataControl.InitializeData(_hideAllOpenButtons, True, ViewDataTypes.All)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    Private Sub _projectManager_WorkflowUpdated(ByVal sender As Object, ByVal e As WorkflowUpdatedEventArgs) Handles _projectManager.WorkflowUpdated
        Try
            ' Workflow updates refresh the view the same way as every other project-manager event,
            ' so the event arguments are never read.
            _viewDataControl.InitializeData(_hideAllOpenButtons, True, ViewDataTypes.All)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub
#End Region
End Class
