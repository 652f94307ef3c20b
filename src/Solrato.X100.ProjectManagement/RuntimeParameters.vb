Imports System.Xml
Imports Solrato.XmlManagement

''' <summary>
''' Named flags a workflow gathers while it runs: wizard results set or clear them
''' (WizardResult.GetRuntimeParameterCommands), and actions are shown or hidden by them
''' (WorkflowAction.IfRuntimeConditions). Stored in the workflow's properties XML as
''' &lt;runtimeparameters&gt;&lt;parameter&gt;name&lt;/parameter&gt;...&lt;/runtimeparameters&gt;.
''' Names are compared ignoring case.
''' </summary>
Public Class RuntimeParameters

    Private Const SECTION_NAME As String = "runtimeparameters"
    Private Const PARAMETER_NAME As String = "parameter"

    Private _parameters As New List(Of String)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the runtimeparameters element of a workflow's properties section; without one no
    ''' parameter is set.
    ''' </summary>
    Public Sub New(ByVal propertiesSection As XmlSection)
        Dim section As XmlNode = propertiesSection.GetNode(SECTION_NAME)
        If section Is Nothing Then Return
        For Each parameterNode As XmlNode In section.SelectNodes(PARAMETER_NAME)
            SetParameter(parameterNode.InnerText)
        Next
    End Sub

    Public Function IsParameterSet(ByVal name As String) As Boolean
        Return IndexOf(name) >= 0
    End Function

    ''' <summary>
    ''' Returns True when the parameter was not set before.
    ''' </summary>
    Public Function SetParameter(ByVal name As String) As Boolean
        If IsParameterSet(name) Then Return False
        _parameters.Add(name)
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the parameter was set before.
    ''' </summary>
    Public Function ClearParameter(ByVal name As String) As Boolean
        Dim index As Integer = IndexOf(name)
        If index < 0 Then Return False
        _parameters.RemoveAt(index)
        Return True
    End Function

    Public Function ToXmlSection() As XmlSection
        Dim section As New XmlSection("<" & SECTION_NAME & "></" & SECTION_NAME & ">")
        For Each name As String In _parameters
            section.AddChildNode(PARAMETER_NAME, name, XmlSectionValueNodeType.Text)
        Next
        Return section
    End Function

    Private Function IndexOf(ByVal name As String) As Integer
        Return _parameters.FindIndex(Function(p) String.Equals(p, name, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
