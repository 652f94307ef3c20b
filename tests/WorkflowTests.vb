Imports System.Windows.Forms
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.DataAccessLayer
Imports Solrato.X100.ProjectManagement
Imports Solrato.X100.SecurityManagement

''' <summary>
''' The assay workflows of project management (013) on the SQL Server stand-in, with the options that ship in
''' bin/Options: New Kinetics/Affinity and Binding Analysis Workflow, and Edit Assay Workflow.
''' </summary>
Public Class WorkflowTests
    Implements IClassFixture(Of DatabaseServerFixture)

    Private ReadOnly _folder As Project

    Public Sub New(fixture As DatabaseServerFixture)
        ConnectionStringHandler.AssignSelectedConnectionName("DatabaseTests")
        SecurityManager.Instance.CheckUserAndSetCurrentUser(SecurityManager.ApplicationType.Evaluation)
        ProjectManager.Instance.Initialize("Solrato X100 Evaluation Tests", Path.Combine(Path.GetDirectoryName(GetType(WorkflowTests).Assembly.Location), "Options"))
        _folder = New Project("Workflows " & Guid.NewGuid().ToString("N"), "")
    End Sub

    ' The New Workflow dialog answered as a user does: the ligand is immobilized directly (the one recommended chip,
    ' CM5, is checked), the ligand is named, OK, and the workflow is saved under the name into the test's folder.
    Private Function CreateWorkflow(purpose As WorkflowPurpose, name As String) As Workflow
        Dim workflow As Workflow = Nothing
        Dim result = Drive(Function(owner) NewWorkflowDialogBox.DoModal(owner, purpose, workflow),
            [Step]("Create Assay Workflow", Sub(form)
                                                Find(Of ComboBox)(form, "_answersComboBox").SelectedItem = "Immobilized directly"
                                                Find(Of TextBox)(form, "_ligandNameTextBox").Text = "Protein A"
                                                Click(form, "_okButton")
                                            End Sub),
            [Step]("Save Assay Workflow As", Sub(form)
                                                 Dim tree = Find(Of TreeView)(form, "_quickFilterTreeView")
                                                 tree.SelectedNode = tree.Nodes.Find(_folder.Name, True).Single()
                                                 Find(Of TextBox)(form, "_nameTextBox").Text = name
                                                 Click(form, "_saveButton")
                                             End Sub))
        Assert.Equal(DialogResult.OK, result)
        Return workflow
    End Function

    ' What the database gives back for a workflow: its name, folder, purpose, chip, ligand, detection and action ids.
    Private Shared Function Stored(workflow As Workflow) As String()
        Dim read As New Workflow(workflow.WorkflowId)
        Return {read.Name, read.Project.Name, Workflow.GetPurposeText(read.Purpose), read.ChipName, read.LigandName, read.Detection, String.Join(" ", read.Select(Function(a) a.WizardId))}
    End Function

    <Fact>
    Public Sub NewWorkflowOfEachPurposeIsSavedWithItsPropertiesAndActions()
        Dim kinetics = CreateWorkflow(WorkflowPurpose.Kinetics, "Kinetics")
        Dim binding = CreateWorkflow(WorkflowPurpose.BindingAnalysis, "Binding")

        Assert.Equal({"Kinetics", _folder.Name, "Kinetics/Affinity", "CM5", "Protein A", "2-1", "ImmobilizationPh Immobilization KineticsAffinity"}, Stored(kinetics))
        Assert.Equal({"Binding", _folder.Name, "Binding Analysis", "CM5", "Protein A", "", "ImmobilizationPh Immobilization BindingAnalysis"}, Stored(binding))
    End Sub

    <Fact>
    Public Sub EditedWorkflowIsSavedWithTheOtherChipAndLigand()
        Dim workflow = CreateWorkflow(WorkflowPurpose.Kinetics, "To edit")

        Dim result = Drive(Function(owner) NewWorkflowDialogBox.DoModal(owner, workflow),
            [Step]("Edit Assay Workflow", Sub(form)
                                              Find(Of Control)(form, "_setupRecommendationUserControl").Controls.OfType(Of RadioButton)().Single(Function(b) b.Text = "Sensor Chip SA").Checked = True
                                              Find(Of TextBox)(form, "_ligandNameTextBox").Text = "Protein G"
                                              Click(form, "_okButton")
                                          End Sub))

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal({"To edit", _folder.Name, "Kinetics/Affinity", "SA", "Protein G", "2-1", "ImmobilizationPh Immobilization KineticsAffinity"}, Stored(workflow))
    End Sub

    ' The result of a run as the control software stores it: made in the workflow's folder for the workflow, tagged
    ' with the action's wizard, its wizard result setting the runtime parameter Capture.
    Private Shared Sub NewRunResult(workflow As Workflow, wizard As String)
        Dim result As New WizardResult("Wizard", wizard)
        result.AddRuntimeParameterCommand(True, "Capture")
        Dim metaData As New List(Of KeyValuePair(Of String, String)) From {New KeyValuePair(Of String, String)("Wizard", wizard)}
        Dim run As New ProjectItem(wizard & " " & Guid.NewGuid().ToString("N"), Path.GetTempFileName(), workflow.Project, workflow, metaData, result.ToString(), ProjectItemType.Result)
    End Sub

    <Fact>
    Public Sub RunResultSetsRuntimeParametersOnlyOnTheWorkflowItWasMadeIn()
        Dim shown = CreateWorkflow(WorkflowPurpose.Kinetics, "Shown")
        Dim other = CreateWorkflow(WorkflowPurpose.Kinetics, "Other")

        Using view As New WorkflowControl()
            view.DisplayWorkflow(shown, False)
            NewRunResult(other, "Immobilization")
            Assert.False(shown.RuntimeParameters.IsParameterSet("Capture"))
            NewRunResult(shown, "Immobilization")
            Assert.True(shown.RuntimeParameters.IsParameterSet("Capture"))
        End Using
    End Sub

End Class
