' Reads one chip entry of a setup recommendation from an XML section. The text and name nodes are
' required. The kit, recommended, capture and needscapturemolecule nodes are optional, and each
' keeps its field default when absent. The kit id is resolved to a Kit through
' ProjectManager.Instance on every read of Kit, and NeedsCaptureMolecule combines two of the
' flags.
Imports System.Xml
Imports Solrato.XmlManagement

''' <summary>
''' Class representing chip entries in the xml file defining a setup recommendation.
''' </summary>
Public Class RecommendedChip
    Private _displayText As String
    Private _chipName As String
    Private _kitId As String
    Private _isCaptureAssay As Boolean = False
    Private _needsCaptureMolecule As Boolean = True
    Private _recommended As Boolean = False


    Public Sub New(ByVal chipSection As XmlSection)

        ' The text and name nodes are read without a presence check, so a section that lacks
        ' either one fails here.
        Me._displayText = chipSection.GetNode("text").InnerText
        Me._chipName = chipSection.GetNode("name").InnerText

        If chipSection.GetNode("kit") IsNot Nothing Then
            Me._kitId = chipSection.GetNode("kit").InnerText
        End If

        If chipSection.GetNode("recommended") IsNot Nothing Then
            ' CBool converts the node text, so "True", "false" or a numeric string work, and any
            ' other text throws.
            Me._recommended = CBool(chipSection.GetNode("recommended").InnerText)
        End If

        If chipSection.GetNode("capture") IsNot Nothing Then
            Me._isCaptureAssay = CBool(chipSection.GetNode("capture").InnerText)
        End If
        If chipSection.GetNode("needscapturemolecule") IsNot Nothing Then
            Me._needsCaptureMolecule = CBool(chipSection.GetNode("needscapturemolecule").InnerText)
        End If

    End Sub


    Public ReadOnly Property DisplayText() As String
        Get
            Return Me._displayText
        End Get
    End Property
    Public ReadOnly Property ChipName() As String
        Get
            Return Me._chipName
        End Get
    End Property

    Public ReadOnly Property KitId() As String
        Get
            Return Me._kitId
        End Get
    End Property

    Friend ReadOnly Property Kit() As Kit
        Get
            ' An empty or missing kit id returns Nothing without consulting the kit collection.
            If String.IsNullOrEmpty(Me._kitId) Then Return Nothing
            Return ProjectManager.Instance.Kits(Me._kitId)
        End Get
    End Property

    Public ReadOnly Property IsCaptureAssay() As Boolean
        Get
            Return Me._isCaptureAssay
        End Get
    End Property

    Public ReadOnly Property NeedsCaptureMolecule() As Boolean
        Get
            ' A chip that is not a capture assay never needs a capture molecule, even though that
            ' flag defaults to True.
            Return Me.IsCaptureAssay AndAlso Me._needsCaptureMolecule
        End Get
    End Property

    Public ReadOnly Property Recommended() As Boolean
        Get
            Return Me._recommended
        End Get
    End Property

End Class
