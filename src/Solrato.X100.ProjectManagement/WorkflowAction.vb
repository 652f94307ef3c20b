Imports System.Xml
Imports Solrato.X100.DatabaseInterface
Imports Solrato.XmlManagement
Imports Solrato.X100.DatabaseInterface.DataServiceLayer


''' <summary>
''' One action taken in a workflow. Implementation is not yet covering all features.
''' </summary>
Public Class WorkflowAction
    Implements ICloneable

#Region "Members"
    ''' <summary>
    ''' Only the linked project item decides Completed; _wizardResults and _status do not.
    ''' </summary>
    Private _workflow As Workflow
    Private _runType As WorkflowActionRunType = WorkflowActionRunType.Wizard
    Private _displayText As String
    Private _resultsId As String
    Private _wizardId As String
    Private _groupName As String
    Private _wizardResults As WizardResult
    Private _selectedProjectItem As ProjectItemNoLob
    Private _required As Boolean = False
    Private _status As WorkflowActionStatus = WorkflowActionStatus.Empty

    ''' <summary>
    ''' These lists are created only by the XML constructor. After the other constructor they
    ''' stay Nothing, and so do the condition properties.
    ''' </summary>
    Private _onlyIfConditions As List(Of String)
    Private _onlyIfNotConditions As List(Of String)
    Private _onlyIfRuntimeConditions As List(Of String)
    Private _onlyIfNotRuntimeConditions As List(Of String)
#End Region

    Private Const ACTION_RUNTYPE As String = "runtype"
    Private Const ACTION_DISPLAYNAME As String = "displayname"
    Private Const ACTION_WIZARDID As String = "id"
    Private Const ACTION_GROUPNAME As String = "group"
    Private Const ACTION_RESULTS As String = "result"
    Private Const ACTION_REQUIRED As String = "required"
    Private Const ACTION_STATUS As String = "status"
    Private Const ACTION_RESULTSID As String = "resultid"
    Private Const ACTION_IFCONDITION As String = "if"
    Private Const ACTION_IFNOTCONDITION As String = "ifnot"
    Private Const ACTION_IFRUNTIMECONDITION As String = "runtimeif"
    Private Const ACTION_IFNOTRUNTIMECONDITION As String = "runtimeifnot"

#Region " Events "
    ''' <summary>
    ''' This event is raised when an action is updated with results.
    ''' It is needed to update the action buttons in WorkflowViwe.
    ''' </summary>
    Friend Event ResultsUpdated As EventHandler(Of EventArgs)
#End Region

#Region " Constructors "
    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="workflow">The workflow</param>
    ''' <param name="displayText">The text that is displayed when the action is shown on the user interface.</param>
    ''' <param name="wizardId">The identifier for the wizard to be run when the action is activated for run.</param>
    ''' <param name="groupName">Connect actions to groups. The group name defines the place of the actions in the user interface.</param>
    Public Sub New(ByVal workflow As Workflow, ByVal displayText As String, ByVal wizardId As String, _
                                                  ByVal groupName As String)
        ' This constructor leaves _resultsId and all condition lists Nothing, _required False
        ' and _status Empty.
        _workflow = workflow
        _runType = WorkflowActionRunType.Wizard
        _displayText = displayText
        _wizardId = wizardId
        _groupName = groupName
    End Sub

    ''' <summary>
    ''' The runtype, displayname, id and group nodes must exist, or InnerText on Nothing throws.
    ''' The result, required, status and resultid nodes are optional.
    ''' </summary>
    Public Sub New(ByVal workflow As Workflow, ByVal xmlNode As XmlNode)
        _workflow = workflow
        ' Enum.Parse ignores case here, so "wizard" is accepted. An unknown name throws
        ' ArgumentException.
        _runType = CType([Enum].Parse(_runType.GetType, xmlNode.SelectSingleNode(ACTION_RUNTYPE).InnerText, True), WorkflowActionRunType)
        _displayText = xmlNode.SelectSingleNode(ACTION_DISPLAYNAME).InnerText
        _wizardId = xmlNode.SelectSingleNode(ACTION_WIZARDID).InnerText
        _groupName = xmlNode.SelectSingleNode(ACTION_GROUPNAME).InnerText

        Dim resultNode As XmlNode = xmlNode.SelectSingleNode(ACTION_RESULTS)
        If (Not resultNode Is Nothing) Then
            _wizardResults = New WizardResult(resultNode)
        End If

        Dim requiredNode As XmlNode = xmlNode.SelectSingleNode(ACTION_REQUIRED)
        If (Not requiredNode Is Nothing) Then
            ' GetXML writes "True" or "False". Text that cannot convert to Boolean throws
            ' InvalidCastException.
            _required = CType(requiredNode.InnerText, Boolean)
        End If

        Dim statusNode As XmlNode = xmlNode.SelectSingleNode(ACTION_STATUS)
        If (Not statusNode Is Nothing) Then
            ' Unlike runtype, this parse is case-sensitive. The text must match a member name
            ' exactly as GetXML writes it with ToString.
            _status = CType([Enum].Parse(_status.GetType, statusNode.InnerXml), WorkflowActionStatus)
        End If

        ' Create lists of conditions

        ' If
        Dim ifNodeList As XmlNodeList = xmlNode.SelectNodes(ACTION_IFCONDITION)
        ' The list is created even when no "if" node exists, so after loading from XML it is
        ' empty rather than Nothing. Node order is kept.
        _onlyIfConditions = New List(Of String)
        For Each ifNode As XmlNode In ifNodeList
            _onlyIfConditions.Add(ifNode.InnerText)
        Next ifNode

        ' If not
        Dim ifNotNodeList As XmlNodeList = xmlNode.SelectNodes(ACTION_IFNOTCONDITION)
        _onlyIfNotConditions = New List(Of String)
        For Each ifNotNode As XmlNode In ifNotNodeList
            _onlyIfNotConditions.Add(ifNotNode.InnerText)
        Next ifNotNode

        ' Runtime if
        Dim runtimeIfNodeList As XmlNodeList = xmlNode.SelectNodes(ACTION_IFRUNTIMECONDITION)
        _onlyIfRuntimeConditions = New List(Of String)
        For Each runtimeIfNode As XmlNode In runtimeIfNodeList
            _onlyIfRuntimeConditions.Add(runtimeIfNode.InnerText)
        Next runtimeIfNode

        ' Runtime if not 
        Dim runtimeIfNotNodeList As XmlNodeList = xmlNode.SelectNodes(ACTION_IFNOTRUNTIMECONDITION)
        _onlyIfNotRuntimeConditions = New List(Of String)
        For Each runtimeIfNotNode As XmlNode In runtimeIfNotNodeList
            _onlyIfNotRuntimeConditions.Add(runtimeIfNotNode.InnerText)
        Next runtimeIfNotNode

        ' When this node is missing, _resultsId stays Nothing.
        Dim resultIdNode As XmlNode = xmlNode.SelectSingleNode(ACTION_RESULTSID)
        If Not resultIdNode Is Nothing Then
            _resultsId = resultIdNode.InnerText
        End If

    End Sub

#End Region

#Region " Properties  "
    ''' <summary>
    ''' Defines if the action is run by a wizard or a tool. Currently only WorkflowActionRunType.Wizard is supported.
    ''' </summary>
    ''' <returns>The runType.</returns>
    Public ReadOnly Property RunType() As WorkflowActionRunType
        Get
            Return _runType
        End Get
    End Property


    ''' <summary>
    ''' The text that is displayed when the action is shown on the user interface.
    ''' </summary>
    ''' <returns>Display text of action.</returns>
    Public ReadOnly Property DisplayText() As String
        Get
            Return _displayText
        End Get
    End Property

    ''' <summary>
    ''' The workflow
    ''' </summary>
    ''' <returns>The workflow belonging to the action.</returns>
    Public ReadOnly Property Workflow() As Workflow
        Get
            Return _workflow
        End Get
    End Property

    ''' <summary>
    ''' The wizard result
    ''' </summary>
    ''' <returns>The wizard result</returns>
    ''' <remarks>If Nothing no wizard result is set.</remarks>
    Public ReadOnly Property WizardResult() As WizardResult
        Get
            Return _wizardResults
        End Get
    End Property

    ''' <summary>
    ''' The identifier for the wizard to be run when the action is activated for run.
    ''' </summary>
    ''' <returns>The ID defining the wizard.</returns>
    Public ReadOnly Property WizardId() As String
        Get
            Return _wizardId
        End Get
    End Property

    ''' <summary>
    ''' Status of the ation. If a result is set the result will have precedence over this value
    ''' </summary>
    Public ReadOnly Property Status() As WorkflowActionStatus
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property IsNextRecommendedAction() As Boolean
        Get
            ' The workflow decides this, so _workflow must be set.
            Return _workflow.IsNextRecommendedAction(Me)
        End Get
    End Property

    ''' <summary>
    ''' Set if the action is required.
    ''' </summary>
    Public ReadOnly Property Required() As Boolean
        Get
            Return _required
        End Get
    End Property

    ''' <summary>
    ''' The default parameter object to create a default wizard result when a action is to be filled in manually.
    ''' </summary>
    ''' <remarks>Nothing, if no parameter has been set.</remarks>
    Friend ReadOnly Property EmptyResults() As IDefaultParameter
        Get
            ' Looked up on every call, not cached.
            Return Common.GetDefaultParameterFromId(_resultsId)
        End Get
    End Property

    ''' <summary>
    ''' The selected project item for this workflow action. This the result of running of the action.
    ''' </summary>
    ''' <remarks>Nothing, if no results is connected to the action.</remarks>
    Public ReadOnly Property ResultsFile() As ProjectItemNoLob
        Get
            Return _selectedProjectItem
        End Get
    End Property

    ''' <summary>
    ''' Flag indicating if a projectItem is selected for the action.
    ''' </summary>
    Public ReadOnly Property Completed() As Boolean
        Get
            ' SetWizardResult clears the link, so an action given only a wizard result reports
            ' False here.
            Return Not ResultsFile Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Connects actions into group. The name of the group defines the place of the action in the user interface.
    ''' </summary>
    Public ReadOnly Property GroupName() As String
        Get
            Return _groupName
        End Get
    End Property

    ''' <summary>
    ''' List of Expressions that will be evaluated on loading of a workflow. 
    ''' If a condition evaluates to false, the action will not be available in the workflow, else it will be available.
    ''' </summary>
    Friend ReadOnly Property IfConditions() As List(Of String)
        Get
            Return _onlyIfConditions

        End Get
    End Property

    ''' <summary>
    ''' List of Expressions that will be evaluated on loading of a workflow. 
    ''' If a condition evaluates to true, the action will not be available in the workflow, else it will be available.
    ''' </summary>
    Friend ReadOnly Property ifNotconditions() As List(Of String)
        Get
            Return _onlyIfNotConditions

        End Get
    End Property

    ''' <summary>
    ''' List of Expressions that will be evaluated before a wizard is run from a workflow action. 
    ''' If a condition evaluates to false, the wizard will not be run.
    ''' </summary>
    Friend ReadOnly Property IfRuntimeConditions() As List(Of String)
        Get
            Return _onlyIfRuntimeConditions
        End Get
    End Property

    ''' <summary>
    ''' List of Expressions that will be evaluated before a wizard is run from a workflow action. 
    ''' If a condition evaluates to true, the wizard will not be run.
    ''' </summary>
    Friend ReadOnly Property ifNotRuntimeConditions() As List(Of String)
        Get
            Return _onlyIfNotRuntimeConditions
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Set the result of the action.
    ''' If a project item was connected to the action, the connection is removed and the guide assay result column is set se false.
    ''' </summary>
    ''' <param name="wizardResult">The resulting default parameter set of the action.</param>
    Friend Sub SetWizardResult(ByVal wizardResult As WizardResult)
        Dim projectItemMapService As New ProjectItemMapService
        ' The result is replaced even when it is Nothing, and the event below is raised in
        ' every case. The workflow is not saved here.
        _wizardResults = wizardResult

        ' check if a projectItem is set for the action
        If Not _selectedProjectItem Is Nothing Then

            ' if yes, set the current result for the connected project item to false
            Dim hasAction As Boolean = False

            ' The generated-current-result flag is cleared only when the old item is already
            ' mapped to this workflow, so no mapping row is created for it.
            For Each row As GaDataSet.GARow In projectItemMapService.GetAllGuidedAssaysProjectItemsBelongsTo(_selectedProjectItem.ProjectItemId).GA
                If _workflow.WorkflowId = row.GAID Then
                    hasAction = True
                    Exit For
                End If
            Next

            If hasAction Then
                projectItemMapService.UpdateGeneratedCurrentResultColumn(_selectedProjectItem.ProjectItemId, _
                                                                 _workflow.WorkflowId, _
                                                                 False)
            End If

            ' Dropping the link makes Completed False.
            _selectedProjectItem = Nothing
        End If

        ' raise update event
        RaiseEvent ResultsUpdated(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Connects an action to a project item.
    ''' </summary>
    ''' <param name="projectItem">The project item to be connected.</param>
    ''' <remarks>The workflow need to be saved after this call.</remarks>
    Friend Sub SetSelectedProjectItem(ByVal projectItem As ProjectItem)
        ' Keep the previous link before it is overwritten, so its flag can be cleared below.
        Dim oldProjectItem As ProjectItemNoLob = _selectedProjectItem
        Dim projectitemMapService As New ProjectItemMapService

        ' Only the id is kept. The wizard result is taken from the item itself.
        _selectedProjectItem = New ProjectItemNoLob(projectItem.ProjectItemId)
        _wizardResults = projectItem.WizardResult

        ' check if a projectItem was already set to the action
        ' if yes, make sure its generated current result column is set to false
        If (Not oldProjectItem Is Nothing) Then
            ' When the same item is selected again, its flag is first set to False here. The
            ' True update at the end runs last, so the final value is True.
            Dim hasOldAction As Boolean = False

            For Each tmpRow As GaDataSet.GARow In projectitemMapService.GetAllGuidedAssaysProjectItemsBelongsTo(oldProjectItem.ProjectItemId).GA
                If _workflow.WorkflowId = tmpRow.GAID Then
                    hasOldAction = True
                    Exit For
                End If
            Next

            If hasOldAction Then
                projectitemMapService.UpdateGeneratedCurrentResultColumn(oldProjectItem.ProjectItemId, _
                                                               _workflow.WorkflowId, _
                                                               False)
            End If

        End If

        ' set a record to the project item for this action
        Dim hasAction As Boolean = False

        For Each tmpRow As GaDataSet.GARow In projectitemMapService.GetAllGuidedAssaysProjectItemsBelongsTo(projectItem.ProjectItemId).GA
            If _workflow.WorkflowId = tmpRow.GAID Then
                hasAction = True
                Exit For
            End If
        Next

        ' A new mapping is added with the flag False. The update below must follow it to turn
        ' the flag True.
        If Not hasAction Then
            projectitemMapService.AddProjectItemToGuidedAssay(projectItem.ProjectItemId, _
                                         Me.Workflow.WorkflowId, False)

        End If
        ' make sure current result column is set to true for the project item to connect
        projectitemMapService.UpdateGeneratedCurrentResultColumn(projectItem.ProjectItemId, _
                              _workflow.WorkflowId, True)

        ' The workflow is saved before ResultsUpdated is raised.
        _workflow.Save()

        ' raise update event
        RaiseEvent ResultsUpdated(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Connects action to ProjectItemNoLob
    ''' </summary>
    ''' <param name="projectItemId">The project item to coonect to workflow action.</param>
    ''' <remarks>Should only be called from Workflow.Validate to update ProjectItemNoLob after opening Workflow.</remarks>
    Friend Sub ConnectToProjectItem(ByVal projectItemId As Long)
        ' no generated current result update as this method should only be called when loading a workflow
        _selectedProjectItem = New ProjectItemNoLob(projectItemId)
    End Sub

    ''' <summary>
    ''' Get the xml representation of the action in the format:
    ''' <action>
    ''' <group>...</group>
    ''' <displayname>...</displayname>
    ''' <id>...</id>
    ''' <runtype>Wizard or Tool</runtype>
    ''' <status>Not started, Started or Completed</status>
    ''' <required>True or False</required>
    ''' <if>Condition</if>
    ''' <runtimeif>Condition</runtimeif>
    ''' </action>
    ''' </summary>
    ''' <returns>Returns the action object as an xml section.</returns>
    Friend Function GetXML() As XmlSection
        ' The reader finds each child by name, so the order of child nodes does not matter
        ' when loading.
        Dim xmlSection As New XmlSection("<action></action>")
        xmlSection.AddChildNode(ACTION_GROUPNAME, _groupName, XmlSectionValueNodeType.Text)
        xmlSection.AddChildNode(ACTION_DISPLAYNAME, _displayText, XmlSectionValueNodeType.Text)
        xmlSection.AddChildNode(ACTION_WIZARDID, _wizardId, XmlSectionValueNodeType.Text)
        ' Status and runtype are written as enum member names, which the XML constructor
        ' parses back.
        xmlSection.AddChildNode(ACTION_RUNTYPE, _runType.ToString, XmlSectionValueNodeType.Text)
        xmlSection.AddChildNode(ACTION_STATUS, _status.ToString, XmlSectionValueNodeType.Text)
        xmlSection.AddChildNode(ACTION_REQUIRED, _required.ToString, XmlSectionValueNodeType.Text)
        xmlSection.AddChildNode(ACTION_RESULTSID, _resultsId, XmlSectionValueNodeType.Text)

        If Not _onlyIfRuntimeConditions Is Nothing Then
            For Each cond As String In _onlyIfRuntimeConditions
                xmlSection.AddChildNode(ACTION_IFRUNTIMECONDITION, cond, XmlSectionValueNodeType.Text)
            Next
        End If

        If Not _onlyIfNotRuntimeConditions Is Nothing Then
            For Each condNot As String In _onlyIfNotRuntimeConditions
                xmlSection.AddChildNode(ACTION_IFNOTRUNTIMECONDITION, condNot, XmlSectionValueNodeType.Text)
            Next
        End If

        ' Without a result no "result" node is written, and the XML constructor then leaves
        ' the result Nothing.
        If Not _wizardResults Is Nothing Then
            Dim xmlResults As New XmlSection(_wizardResults.ToXml)
            xmlSection.AddChildSection(xmlResults)
        End If

        Return xmlSection
    End Function

    ''' <summary>
    ''' MemberwiseClone is shallow. The copy shares the condition lists, the WizardResult and
    ''' the ProjectItemNoLob with the original. It also copies the ResultsUpdated delegate
    ''' field, so handlers attached to the original also receive the copy's events.
    ''' </summary>
    Private Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

    Public Function Clone(ByVal belongsToWorkflow As Workflow) As WorkflowAction
        ' Only the owning workflow is replaced. Every other field still refers to the same
        ' objects as the source.
        Dim copy As WorkflowAction = DirectCast(Clone(), WorkflowAction)
        copy._workflow = belongsToWorkflow
        Return copy
    End Function
End Class

Public Interface IDefaultParameter
    ''' <summary>
    ''' Merges the parameter with others. 
    ''' </summary>
    ''' <param name="otherParameter">The other parameter.</param>
    ''' <returns>The combined resulting wizardresult.</returns>
    ''' <remarks> Other value overwrite this value. </remarks>
    Function Merge(ByVal otherParameter As IDefaultParameter) As WizardResult

    ''' <summary>
    ''' The wizard result.
    ''' </summary>
    ReadOnly Property WizardResult() As WizardResult

    ''' <summary>
    ''' The Wizard ID
    ''' </summary>
    ReadOnly Property WizardId() As String


    ''' <summary>
    ''' The formatted result of the parameter.
    ''' </summary>
    ReadOnly Property FormattedResults() As String

    ''' <summary>
    ''' Flag indicating if the parameter is edited by the user.
    ''' </summary>
    ReadOnly Property HaveEditedValues() As Boolean

    ''' <summary>
    ''' The user comment for the parameter.
    ''' </summary>
    ''' <returns>The user comment.</returns>
    ReadOnly Property Comment() As String

    ''' <summary>
    ''' Flag indicating if the parameter is empty.
    ''' </summary>
    Function IsEmpty() As Boolean

End Interface
