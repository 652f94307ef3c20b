' Models one workflow as an ordered list of WorkflowAction objects, together with chip, kit,
' ligand, capture and detection settings, setup answers, runtime parameters and default wizard
' results. A workflow is built in one of two ways. It can come from a template XML section with
' validfor, action and parameter nodes. It can also come from a database record fetched through
' GuidedAssayService: that record's PROPERTIES XML fills the setting fields, and its RESULTS XML
' becomes actions linked to project items. Save runs the other way, regenerating both XML strings
' from the in-memory fields and actions, updating the data set and raising a workflow-updated
' event through ProjectManager.
Imports Solrato.X100.DatabaseInterface
Imports Solrato.Framework
Imports System.Xml
Imports Solrato.X100.SecurityManagement
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports System.Collections.Generic
Imports System.Windows.Forms


''' <summary>
''' Class describing a workflow , containing workflowSteps and workflowBranches.
''' </summary>
Public Class Workflow
    Implements IEnumerable(Of WorkflowAction), ICloneable

#Region "Variables"
    ''' <summary>
    ''' Set only by the database-backed constructors. Template-built workflows leave both fields
    ''' Nothing, so WorkflowId, CreatedBy, Purpose and both Save overloads need a workflow loaded
    ''' from or created in the database.
    ''' </summary>
    Private _dataSet As GaDataSet
    Private _dataRow As GaDataSet.GARow
    ''' <summary>
    ''' The order of this list matters: NextRecommendedAction, GetWizardResultParameter and
    ''' GenerateResultsXml all walk it from first to last.
    ''' </summary>
    Private _workflowActions As New List(Of WorkflowAction)
    ''' <summary>
    ''' Filled from template parameter nodes or from the DefaultParameters section of the properties
    ''' XML, and searched before any action result in GetWizardResultParameter.
    ''' </summary>
    Private _defaultWizardResults As New List(Of WizardResult)
    ''' <summary>
    ''' Filled from the template's validfor nodes; IsValidForChip matches with
    ''' StringCollection.Contains, which compares case-sensitively.
    ''' </summary>
    Private _validForChipTypes As New System.Collections.Specialized.StringCollection
    Private _chipName As String = ""
    Private _kitId As String = ""
    Private _ligandName As String = ""
    Private _useCapture As Boolean = False
    ''' <summary>
    ''' Starts True, so properties XML without a needscapturename element still requires a capture
    ''' molecule whenever capture is used.
    ''' </summary>
    Private _needsCaptureMolecule As Boolean = True
    Private _captureMoleculeName As String = ""
    Private _detection As String = ""
    Private _currentProject As Project
    Private _setupAnswers As SetupAnswers
    Private _runtimeParameters As New RuntimeParameters


    ''' <summary>
    ''' Element names are shared by GeneratePropertiesXML and ParsePropertiesXML; changing one
    ''' changes how stored properties are read back.
    ''' </summary>
    Private Const PROPERTIES_CHIP As String = "chip"
    Private Const PROPERTIES_KIT As String = "kit"
    Private Const PROPERTIES_LIGAND As String = "ligand"
    Private Const PROPERTIES_CAPTURE As String = "usecapture"
    Private Const PROPERTIES_REGENERATIONNEEDED As String = "regenerationneeded"
    Private Const PROPERTIES_CAPTURENAME As String = "capturename"
    Private Const PROPERTIES_NEEDSCAPTURENAME As String = "needscapturename"
    Private Const PROPERTIES_DETECTION As String = "detection"
    Private Const PROPERTIES_DEFAULTRESULTS As String = "DefaultParameters"
    Private Const PROPERTIES_SETUPANSWERS As String = "setupanswers"
    Private Const PROPERTIES_RUNTIMEPARAMETER As String = "runtimeparameters"

#End Region

#Region " Construction "
    ''' <summary>
    ''' Constructor used to create a workflow from workflow.xml file.
    ''' </summary>
    Public Sub New(ByVal workFlowSection As XmlManagement.XmlSection)
        ' Template path: no database record is loaded, so the setting fields keep their initial
        ' values and _setupAnswers stays Nothing.
        Dim validfor As XmlNode
        For Each validfor In workFlowSection.GetNodes("validfor")
            _validForChipTypes.Add(validfor.InnerText)
        Next
        Dim actionNode As XmlNode
        ' Each action node becomes a WorkflowAction owned by this workflow, kept in document
        ' order.
        For Each actionNode In workFlowSection.GetNodes("action")
            _workflowActions.Add(New WorkflowAction(Me, actionNode))
        Next

        Dim parameterNode As XmlNode
        For Each parameterNode In workFlowSection.GetNodes("parameter")
            ' Only the first result child of each parameter node is turned into a default wizard
            ' result.
            Dim wizardResult As XmlNode = parameterNode.SelectSingleNode("result")
            _defaultWizardResults.Add(New WizardResult(wizardResult))
        Next
    End Sub


    Public Sub New(ByVal workflowNoLob As WorkflowNoLob)
        ' Only the id of the lightweight record is used; the full record, including its XML
        ' columns, is reloaded.
        Me.New(workflowNoLob.WorkflowId)
    End Sub

    Public Sub New(ByVal workflowId As Long)
        Dim service As New GuidedAssayService()
        _dataSet = service.GetGuidedAssay(workflowId)
        ' The first row of the returned table is taken as this workflow's record.
        _dataRow = _dataSet.GA(0)

        ' A new Project is built from the stored project id, not shared with any existing Project
        ' instance.
        _currentProject = New Project(_dataRow.PROJECTID)


        ' Properties fill the setting fields; results become actions, each linked to its project
        ' item where a wizard id matches.
        ParsePropertiesXML(New XmlManagement.XmlSection(_dataRow.PROPERTIES))
        ParseResultsXML(New XmlManagement.XmlSection(_dataRow.RESULTS))
    End Sub

    Public Sub New(ByVal project As Project, ByVal name As String, ByVal metaDataList As List(Of System.Collections.Generic.KeyValuePair(Of String, String)), ByVal description As String, ByVal purpose As WorkflowPurpose, ByVal properties As String, ByVal results As String)
        Dim service As New GuidedAssayService()
        Dim WorkflowId As Long
        ' With no project given, -1 is passed to the service as the project id.
        Dim projectID As Long = -1
        If project IsNot Nothing Then
            projectID = project.ProjectId
        End If
        ' Creates the record with the current user as creator, then reloads it by the returned id,
        ' so _dataRow holds what the service stored.
        WorkflowId = service.CreateGuidedAssay(projectID, name, metaDataList, description, purpose.ToString(), SecurityManager.Instance.CurrentUser.UserId, properties, results)

        _currentProject = project

        _dataSet = service.GetGuidedAssay(WorkflowId)
        _dataRow = _dataSet.GA(0)

        ' Parses the caller's strings rather than the reloaded columns; ParseResultsXML still uses
        ' the new row's id to find project items.
        ParsePropertiesXML(New XmlManagement.XmlSection(properties))
        ParseResultsXML(New XmlManagement.XmlSection(results))

        ' Raised only after all fields are populated, so Create handlers see a complete workflow.
        ProjectManager.Instance.RaiseWorkflowUpdated(New WorkflowUpdatedEventArgs(UpdateType.Create, Me))
    End Sub

#End Region

#Region " Properties "
    Public ReadOnly Property Name() As String
        Get
            ' Template-built workflows have no record, so their name is Nothing.
            If _dataRow Is Nothing Then
                Return Nothing
            Else
                Return _dataRow.NAME
            End If
        End Get
    End Property

    Public ReadOnly Property WorkflowId() As Long
        Get
            Return _dataRow.GAID
        End Get
    End Property

    Private _createdBy As User

    Public ReadOnly Property CreatedBy() As User
        Get
            ' Cached User is reused until the row's CREATEDBY no longer equals its id.
            If _createdBy Is Nothing OrElse _createdBy.UserId <> _dataRow.CREATEDBY Then
                _createdBy = New User(_dataRow.CREATEDBY)
            End If
            Return _createdBy
        End Get
    End Property

    Public ReadOnly Property CreatedDate() As Date
        Get
            Return _dataRow.CREATEDDATE
        End Get
    End Property

    Public ReadOnly Property ModifiedBy() As User
        Get
            ' Unlike CreatedBy, a new User is built on every read.
            Return New User(_dataRow.MODIFIEDBY)
        End Get
    End Property

    Public ReadOnly Property ModifiedDate() As Date
        Get
            Return _dataRow.MODIFIEDDATE
        End Get
    End Property

    Public ReadOnly Property Project() As Project
        Get
            Return _currentProject
        End Get
    End Property

    Public ReadOnly Property NextRecommendedAction() As WorkflowAction
        Get
            ' Picks a ReadyToStart action whose predecessor has any other status, keeping the last
            ' such match; if none qualifies, the first action wins. Example: statuses Done, Ready,
            ' Ready give index 1, because index 2 follows a Ready step. Done, Ready, Done, Ready
            ' give index 3. Ready, Ready give index 0 by default. An empty list gives Nothing.
            Dim nextRecommendedSequenceStep As WorkflowAction = Nothing
            Dim foundCurrent As Boolean = False
            Dim sequenceStep As WorkflowAction
            For Each sequenceStep In _workflowActions
                If nextRecommendedSequenceStep Is Nothing Then
                    'Just save the first in case nothing else is found
                    nextRecommendedSequenceStep = sequenceStep
                End If
                If foundCurrent AndAlso sequenceStep.Status = WorkflowActionStatus.ReadyToStart Then
                    nextRecommendedSequenceStep = sequenceStep
                End If
                ' foundCurrent describes the step just seen, so the test above always looks only
                ' one step back.
                foundCurrent = (sequenceStep.Status <> WorkflowActionStatus.ReadyToStart)
            Next
            Return nextRecommendedSequenceStep
        End Get
    End Property

    Public ReadOnly Property Purpose() As WorkflowPurpose
        Get
            Dim purposeEnum As New WorkflowPurpose
            ' The instance only supplies the enum type. The stored PURPOSE text must match a
            ' member name exactly, or Enum.Parse throws.
            Return CType([Enum].Parse(purposeEnum.GetType, _dataRow.PURPOSE), WorkflowPurpose)
        End Get
    End Property

    Public ReadOnly Property ChipName() As String
        Get
            Return _chipName
        End Get
    End Property

    Public ReadOnly Property LigandName() As String
        Get
            Return _ligandName
        End Get
    End Property

    Public ReadOnly Property UseCapture() As Boolean
        Get
            Return _useCapture
        End Get
    End Property

    Public ReadOnly Property NeedsCapturesolution() As Boolean
        Get
            ' True only when capture is used and the properties did not set needscapturename to
            ' False.
            Return Me.UseCapture AndAlso _needsCaptureMolecule
        End Get
    End Property

    Public ReadOnly Property CaptureSolutionName() As String
        Get
            ' Reading the name of a non-capture workflow throws instead of returning the stored
            ' text.
            If Not _useCapture Then
                Throw New ProjectManagementException(ProjectManagementExceptionType.CaptureIsNotAvailable)
            End If
            Return _captureMoleculeName
        End Get
    End Property

    Public ReadOnly Property Detection() As String
        Get
            Return _detection
        End Get
    End Property

    Public ReadOnly Property KitId() As String
        Get
            Return _kitId
        End Get
    End Property

    Public ReadOnly Property SampleParameters() As SampleParameters
        Get
            ' Each read builds a new wrapper from the current lookup; when no result exists,
            ' Nothing is passed in, which is what ContainsSampleParameters tests for.
            Return New SampleParameters(GetWizardResultParameter(SampleParameters.ResultsParameterId))
        End Get
    End Property

    Public ReadOnly Property CaptureParameters() As CaptureParameters
        Get
            Return New CaptureParameters(GetWizardResultParameter(CaptureParameters.ResultsParameterId))
        End Get
    End Property

    Public ReadOnly Property OnlyRunParameters() As OnlyRunParameters
        Get
            Return New OnlyRunParameters(GetWizardResultParameter(Solrato.X100.ProjectManagement.OnlyRunParameters.ResultsParameterId))
        End Get
    End Property

    Public ReadOnly Property ImmobilizationPhParameters() As ImmobilizationPhParameters
        Get
            Return New ImmobilizationPhParameters(GetWizardResultParameter(ImmobilizationPhParameters.ResultsParameterId))
        End Get
    End Property

    <Obsolete("This function is obselete. Use 'ImmobilizationPhParameters' instead")> _
    Public ReadOnly Property ImmobilizationParameters() As ImmobilizationPhParameters
        Get
            ' Same lookup and type as ImmobilizationPhParameters.
            Return New ImmobilizationPhParameters(GetWizardResultParameter(ImmobilizationPhParameters.ResultsParameterId))
        End Get
    End Property

    Public ReadOnly Property RegenerationParameters() As RegenerationParameters
        Get
            Return New RegenerationParameters(GetWizardResultParameter(RegenerationParameters.ResultsParameterId))
        End Get
    End Property

    Public ReadOnly Property DefaultWizardResults() As List(Of WizardResult)
        Get
            ' Returns the live list, so a caller's additions are written by the next Save.
            Return _defaultWizardResults
        End Get
    End Property

    Public ReadOnly Property SelectedSetupAnswers() As SetupAnswers
        Get
            Return _setupAnswers
        End Get
    End Property

    Public ReadOnly Property RuntimeParameters() As RuntimeParameters
        Get
            Return _runtimeParameters
        End Get
    End Property

    Friend Function IsNextRecommendedAction(ByVal workflowAction As WorkflowAction) As Boolean
        ' Reference comparison against a fresh scan of the action list on every call.
        Return NextRecommendedAction Is workflowAction
    End Function

    Friend Function IsValidForChip(ByVal chip As String) As Boolean
        Return _validForChipTypes.Contains(chip)
    End Function

    Public Function ContainsSampleParameters() As Boolean
        ' Each Contains method runs the same lookup the matching parameter property uses.
        Return GetWizardResultParameter(SampleParameters.ResultsParameterId) IsNot Nothing
    End Function

    Public Function ContainsCaptureParameters() As Boolean
        Return GetWizardResultParameter(CaptureParameters.ResultsParameterId) IsNot Nothing
    End Function

    Public Function ContainsImmobilizationPhParameters() As Boolean
        Return GetWizardResultParameter(ImmobilizationPhParameters.ResultsParameterId) IsNot Nothing
    End Function

    Public Function ContainsRegenerationParameters() As Boolean
        Return GetWizardResultParameter(RegenerationParameters.ResultsParameterId) IsNot Nothing
    End Function

    Public Function ContainsOnlyRunParameters() As Boolean
        Return GetWizardResultParameter(Solrato.X100.ProjectManagement.OnlyRunParameters.ResultsParameterId) IsNot Nothing
    End Function

    Public Function GetWizardResultParameter(ByVal parameterName As String) As WizardResult
        ' For defaults, the whole WizardResult that contains the parameter is returned. For
        ' actions, the nested result found by GetResult is returned instead.
        For Each defaultResult As WizardResult In _defaultWizardResults
            If defaultResult.GetResult(parameterName) IsNot Nothing Then
                Return defaultResult
            End If
        Next
        For Each workflowAction As WorkflowAction In _workflowActions
            If workflowAction.WizardResult IsNot Nothing Then
                Dim wizardResult As WizardResult = workflowAction.WizardResult.GetResult(parameterName)
                If wizardResult IsNot Nothing Then
                    Return wizardResult
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Sub UpdateWorkflowWithProjectItemData(ByVal projectItem As ProjectItem)
        Dim wizardID As String = ""
        Dim wfAction As WorkflowAction = Nothing

        If projectItem.WizardResult IsNot Nothing Then
            ' Only a wizard result named "Wizard" supplies an id; otherwise wizardID keeps its
            ' initial value.
            If projectItem.WizardResult.Name = "Wizard" Then
                wizardID = projectItem.WizardResult.Value
            End If

            For Each w As WorkflowAction In Me
                ' The first action whose WizardId matches, ignoring case, receives the item. The
                ' change is then saved at once, which also raises the Modify event.
                If w.WizardId.Equals(wizardID, StringComparison.OrdinalIgnoreCase) Then
                    wfAction = w
                    Exit For
                End If
            Next

            If wfAction IsNot Nothing Then
                wfAction.SetSelectedProjectItem(projectItem)
                Save()
            End If
        End If
    End Sub

#End Region

#Region "Import/Export"
    ''' <summary>
    ''' Booleans are written with ToString ("True"/"False"), which Boolean.Parse in
    ''' ParsePropertiesXML reads back. The ligand goes into a CDATA section, so markup characters in
    ''' its name survive. setupAnswers and runtimeParameters are dereferenced, so both must be set.
    ''' </summary>
    Friend Shared Function GeneratePropertiesXML(ByVal chipName As String, ByVal kitName As String, ByVal ligandName As String, ByVal isCaptureAssay As Boolean, ByVal needsCaptureMolecule As Boolean, ByVal captureName As String, ByVal detection As String, ByVal defaultResults As List(Of WizardResult), ByVal setupAnswers As SetupAnswers, ByVal runtimeParameters As RuntimeParameters) As String
        Dim propertiesXML As New XmlManagement.XmlSection("<Properties></Properties>")
        propertiesXML.AddChildNode(PROPERTIES_CHIP, chipName, XmlManagement.XmlSectionValueNodeType.Text)
        propertiesXML.AddChildNode(PROPERTIES_KIT, kitName, XmlManagement.XmlSectionValueNodeType.Text)
        propertiesXML.AddChildNode(PROPERTIES_LIGAND, ligandName, XmlManagement.XmlSectionValueNodeType.NodeTypeCDataSection)
        propertiesXML.AddChildNode(PROPERTIES_CAPTURE, isCaptureAssay.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        propertiesXML.AddChildNode(PROPERTIES_NEEDSCAPTURENAME, needsCaptureMolecule.ToString, XmlManagement.XmlSectionValueNodeType.Text)
        propertiesXML.AddChildNode(PROPERTIES_CAPTURENAME, captureName, XmlManagement.XmlSectionValueNodeType.Text)
        propertiesXML.AddChildNode(PROPERTIES_DETECTION, detection, XmlManagement.XmlSectionValueNodeType.Text)
        propertiesXML.AddChildSection(setupAnswers.ToXmlSection)
        propertiesXML.AddChildSection(runtimeParameters.ToXmlSection)
        If defaultResults IsNot Nothing Then
            ' The DefaultParameters section is written only for a non-Nothing list; an empty list
            ' still writes an empty section.
            Dim defaultResultsSection As XmlManagement.XmlSection = propertiesXML.CreateChildSection(PROPERTIES_DEFAULTRESULTS)
            For Each defaultResult As WizardResult In defaultResults
                defaultResultsSection.AddChildSection(New XmlManagement.XmlSection(defaultResult.ToXml))
            Next
            propertiesXML.AddChildSection(defaultResultsSection)
        End If
        Return propertiesXML.ToXml
    End Function

    Friend Shared Function GetDetectionFromPurpose(ByVal purpose As WorkflowPurpose) As String
        ' Only these two purposes get a detection string; every other purpose gets an empty one.
        Select Case purpose
            Case WorkflowPurpose.KineticsAffinity, WorkflowPurpose.TCRpMHC
                Return "2-1"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Drops an action if any IfConditions entry is missing from definedConditions, or any
    ''' ifNotconditions entry is present. Entries are upper-cased before lookup, so
    ''' definedConditions must hold upper-case text. Example: with {"CAPTURE"}, an IfConditions
    ''' entry "capture" keeps the action, while an ifNotconditions entry "Capture" removes it.
    ''' </summary>
    Friend Sub AdeptToUserSettings(ByVal purpose As WorkflowPurpose, ByVal definedConditions As System.Collections.Specialized.StringCollection)
        Dim removeFromList As New List(Of WorkflowAction)
        For Each workflowAction As WorkflowAction In _workflowActions
            For Each ifConditions As String In workflowAction.IfConditions
                If Not definedConditions.Contains(ifConditions.ToUpper) Then
                    ' Removal is deferred to the loop below, because changing _workflowActions
                    ' inside its own For Each would throw. An action queued twice is removed once;
                    ' the second Remove finds nothing.
                    removeFromList.Add(workflowAction)
                End If
            Next
            For Each ifNotconditions As String In workflowAction.ifNotconditions
                If definedConditions.Contains(ifNotconditions.ToUpper) Then
                    removeFromList.Add(workflowAction)
                End If
            Next

        Next

        For Each workflowAction As WorkflowAction In removeFromList
            _workflowActions.Remove(workflowAction)
        Next
    End Sub

    Friend Sub ParsePropertiesXML(ByVal xmlSection As XmlManagement.XmlSection)
        ' The chip, kit, ligand and usecapture elements are required; a missing one leaves Item as
        ' Nothing and InnerText throws. Later elements are optional and keep the current field
        ' values when absent.
        _chipName = xmlSection.Root.Item(PROPERTIES_CHIP).InnerText
        _kitId = xmlSection.Root.Item(PROPERTIES_KIT).InnerText
        _ligandName = xmlSection.Root.Item(PROPERTIES_LIGAND).InnerText
        _useCapture = Boolean.Parse(xmlSection.Root.Item(PROPERTIES_CAPTURE).InnerText)

        If xmlSection.ContainsSetting(PROPERTIES_CAPTURENAME) Then
            _captureMoleculeName = xmlSection.Root.Item(PROPERTIES_CAPTURENAME).InnerText
        End If

        If xmlSection.ContainsSetting(PROPERTIES_NEEDSCAPTURENAME) Then
            _needsCaptureMolecule = Boolean.Parse(xmlSection.Root.Item(PROPERTIES_NEEDSCAPTURENAME).InnerText)
        End If

        If xmlSection.ContainsSetting(PROPERTIES_DETECTION) Then
            _detection = xmlSection.Root.Item(PROPERTIES_DETECTION).InnerText
        End If

        If xmlSection.ContainsSetting(PROPERTIES_SETUPANSWERS) Then
            ' Without a setupanswers element, an empty SetupAnswers is used, so Save can always
            ' serialize it.
            _setupAnswers = New SetupAnswers(New XmlManagement.XmlSection(xmlSection.Root.Item(PROPERTIES_SETUPANSWERS)))
        Else
            _setupAnswers = New SetupAnswers
        End If

        ' Receives the whole properties section, not a child element.
        _runtimeParameters = New RuntimeParameters(xmlSection)

        If xmlSection.Root.Item(PROPERTIES_DEFAULTRESULTS) IsNot Nothing Then
            ' Appends to the existing list rather than replacing it, so parsing a second time
            ' duplicates the defaults.
            For Each parameterNode As XmlNode In xmlSection.Root.Item(PROPERTIES_DEFAULTRESULTS).ChildNodes
                _defaultWizardResults.Add(New WizardResult(parameterNode))
            Next
        End If
    End Sub

    Friend Sub Save()
        Dim workflowService As New GuidedAssayService

        ' Both columns are regenerated from in-memory state before the data set is written.
        ' Subscribers are notified only after UpdateGuidedAssay returns.
        _dataRow.RESULTS = GenerateResultsXml.ToString
        _dataRow.PROPERTIES = GeneratePropertiesXML(_chipName, _kitId, _ligandName, _useCapture, _needsCaptureMolecule, _captureMoleculeName, _detection, _defaultWizardResults, _setupAnswers, _runtimeParameters)

        workflowService.UpdateGuidedAssay(_dataSet, True)
        ProjectManager.Instance.RaiseWorkflowUpdated(New WorkflowUpdatedEventArgs(UpdateType.Modify, Me))
    End Sub

    ''' <summary>
    ''' Save workflow by the input data
    ''' </summary>
    Friend Sub Save(ByVal metaDataList As List(Of System.Collections.Generic.KeyValuePair(Of String, String)), ByVal properties As String, ByVal results As String)
        Dim workflowService As New GuidedAssayService

        ' Metadata is added one service call per pair before the row is updated.
        For Each MetaData As KeyValuePair(Of String, String) In metaDataList
            workflowService.AddGuidedAssayMetaData(_dataRow.GAID, MetaData.Key, MetaData.Value)
        Next

        ' Strings are stored as given and not parsed, so the in-memory fields and actions stay as
        ' they were until the workflow is reloaded.
        _dataRow.RESULTS = results
        _dataRow.PROPERTIES = properties

        workflowService.UpdateGuidedAssay(_dataSet, True)
        ProjectManager.Instance.RaiseWorkflowUpdated(New WorkflowUpdatedEventArgs(UpdateType.Modify, Me))
    End Sub

    ''' <summary>
    ''' Generates the results xml from the workflow actions.
    ''' </summary>
    Friend Function GenerateResultsXml() As XmlManagement.XmlSection
        ' One child per action, in list order; ParseResultsXML rebuilds the actions from these
        ' children in the same order.
        Dim workflowXML As New XmlManagement.XmlSection("<Workflow></Workflow>")

        For Each workflowStep As WorkflowAction In _workflowActions
            workflowXML.AddChildSection(workflowStep.GetXML())
        Next


        Return workflowXML
    End Function

#End Region

#Region "Parsing"
    ''' <summary>
    ''' Reads the workflow actions from the results XML stored on the database.
    ''' </summary>
    Private Sub ParseResultsXML(ByVal xmlSection As XmlManagement.XmlSection)
        ' Maps each wizard id to a project item id, ignoring case. When two items share a wizard
        ' id, the first one found keeps the entry.
        Dim projectItemIdLookup As New Dictionary(Of String, Long)(StringComparer.CurrentCultureIgnoreCase)
        Dim mapService As New ProjectItemMapService
        Dim map As ProjectItemDataSetNoLob.PROJECTITEMRow
        For Each map In mapService.GetAllProjectItemsGuidedAssayBelongsTo(_dataRow.GAID, True).PROJECTITEM
            ' Project items without results cannot give a wizard id. Outside Silverlight builds
            ' the user is told, and the item is skipped.
            If map.IsRESULTSNull Then
#If Not Silverlight Then
                MessageBox.Show("Failed to reference result " & map.NAME & " from the workflow", "Solrato X100", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
#End If
            Else
                'Find the projectitemid from the results
                Dim parameters As New Solrato.X100.ProjectManagement.EmptyParameters(New Solrato.X100.ProjectManagement.WizardResult(map.RESULTS))
                If Not projectItemIdLookup.ContainsKey(parameters.WizardId) Then
                    projectItemIdLookup.Add(parameters.WizardId, map.PROJECTITEMID)
                End If
            End If
        Next

        Dim workflowRoot As XmlNode
        ' Each child of the node returned by GetNode("") becomes one action.
        For Each workflowRoot In xmlSection.GetNode("").ChildNodes
            Dim newAction As WorkflowAction = New WorkflowAction(Me, workflowRoot)
            If projectItemIdLookup.ContainsKey(newAction.WizardId) Then
                ' Only actions whose wizard id appears in the lookup are connected to a project
                ' item.
                newAction.ConnectToProjectItem(projectItemIdLookup.Item(newAction.WizardId))
            End If
            Me._workflowActions.Add(newAction)
        Next
    End Sub

#End Region

#Region " IEnumerable "

    Protected Sub Add(ByVal sequenceStep As WorkflowAction)
        ' Nothing is rejected here, so the list holds only real actions.
        If sequenceStep Is Nothing Then
            Throw New ArgumentNullException
        Else
            Me._workflowActions.Add(sequenceStep)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As WorkflowAction
        Get
            Return Me._workflowActions(index)
        End Get
    End Property

    Friend Sub Remove(ByVal index As Integer)
        ' Removes by position without saving or raising an event; the caller decides when to
        ' persist.
        Me._workflowActions.RemoveAt(index)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Me._workflowActions.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of WorkflowAction) Implements System.Collections.Generic.IEnumerable(Of WorkflowAction).GetEnumerator
        Return Me._workflowActions.GetEnumerator
    End Function

    ''' <summary>
    ''' GetEnumerator1 and the generic enumerator both hand out the list's enumerator, so changing
    ''' the actions during enumeration throws.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.IEnumerator
        Return Me._workflowActions.GetEnumerator
    End Function

    Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.GetEnumerator1()
    End Function

    Public Shared Function GetPurposeText(ByVal purpose As WorkflowPurpose) As String
        Dim purposeText As String = ""

        ' Only these two purposes have text; any other purpose, including TCRpMHC, returns an
        ' empty string.
        Select Case purpose
            Case WorkflowPurpose.KineticsAffinity
                purposeText = "Kinetics/Affinity"
            Case WorkflowPurpose.BindingAnalysis
                purposeText = "Binding Analysis"
        End Select

        Return purposeText
    End Function

    Public ReadOnly Property Type() As String
        Get
            Return Common.TranslateObjectTypeToName(ViewDataTypes.Workflows)
        End Get
    End Property
#End Region

#Region "ICloneable Members"

    Public Sub AddDefaultWizardResults(wizardResult As WizardResult)
        _defaultWizardResults.Add(wizardResult)
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies references, so the clone shares the data set, data row, project,
        ' setup answers, runtime parameters and valid chip types with the original. A Save on the
        ' clone writes to the same row.
        Dim workFlow As Workflow = DirectCast(Me.MemberwiseClone(), Workflow)

        'Workflow actions
        workFlow._workflowActions = New List(Of WorkflowAction)()
        For Each workflowAction As WorkflowAction In _workflowActions
            ' Actions are cloned with the new workflow as owner, so each clone's actions refer
            ' back to it.
            workFlow._workflowActions.Add(workflowAction.Clone(workFlow))
        Next

        'Default wizard results
        workFlow._defaultWizardResults = New List(Of WizardResult)()
        For Each wizardResult As WizardResult In _defaultWizardResults
            ' A new list is made, but it holds the same WizardResult objects as the original's
            ' list.
            workFlow._defaultWizardResults.Add(wizardResult)
        Next

        Return workFlow
    End Function

#End Region

End Class
