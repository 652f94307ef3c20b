Imports System.Xml
Imports Solrato.XmlManagement

''' <summary>
''' The kits defined in the options directory, one "*.kit" file each (beside the "*.workflow"
''' files ProjectManager reads), looked up by their id.
''' </summary>
Public Class KitCollection

    Private _kits As New Dictionary(Of String, Kit)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal optionsDirectory As String)
        For Each kitFile As String In System.IO.Directory.GetFiles(optionsDirectory, "*.kit")
            Dim doc As New XmlDocument
            doc.Load(kitFile)
            Dim kit As New Kit(New XmlSection(doc.SelectSingleNode("kit")))
            _kits(kit.Id) = kit
        Next
    End Sub

    Public Function Contains(ByVal kitId As String) As Boolean
        Return kitId IsNot Nothing AndAlso _kits.ContainsKey(kitId)
    End Function

    ''' <summary>
    ''' Nothing for an id no kit has.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal kitId As String) As Kit
        Get
            If Not Contains(kitId) Then Return Nothing
            Return _kits(kitId)
        End Get
    End Property

End Class

''' <summary>
''' A kit as its file describes it:
''' &lt;kit id="..."&gt;&lt;name&gt;...&lt;/name&gt;&lt;capturesolution&gt;...&lt;/capturesolution&gt;
''' &lt;keyword key="..."&gt;value&lt;/keyword&gt;... &lt;parameter&gt;&lt;result .../&gt;&lt;/parameter&gt;...&lt;/kit&gt;.
''' The keywords (KitKeywords) adapt a new workflow's actions; the parameters are the kit's
''' default wizard results, read as Workflow reads a workflow file's parameters.
''' </summary>
Public Class Kit

    Private _id As String
    Private _name As String = ""
    Private _captureSolution As String = ""
    Private _keywords As New List(Of KeyValuePair(Of String, String))
    Private _defaultWizardResult As New List(Of WizardResult)

    Public Sub New(ByVal kitSection As XmlSection)
        _id = kitSection.Root.GetAttribute("id")
        If kitSection.GetNode("name") IsNot Nothing Then
            _name = kitSection.GetNode("name").InnerText
        End If
        If kitSection.GetNode("capturesolution") IsNot Nothing Then
            _captureSolution = kitSection.GetNode("capturesolution").InnerText
        End If
        For Each keyword As XmlElement In kitSection.GetNodes("keyword")
            _keywords.Add(New KeyValuePair(Of String, String)(keyword.GetAttribute("key"), keyword.InnerText))
        Next
        For Each parameterNode As XmlNode In kitSection.GetNodes("parameter")
            _defaultWizardResult.Add(New WizardResult(parameterNode.SelectSingleNode("result")))
        Next
    End Sub

    Public ReadOnly Property Id() As String
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' Empty when the kit leaves the capture solution to the user.
    ''' </summary>
    Public ReadOnly Property CaptureSolution() As String
        Get
            Return _captureSolution
        End Get
    End Property

    Public ReadOnly Property Keywords() As List(Of KeyValuePair(Of String, String))
        Get
            Return _keywords
        End Get
    End Property

    Public ReadOnly Property DefaultWizardResult() As List(Of WizardResult)
        Get
            Return _defaultWizardResult
        End Get
    End Property

End Class
