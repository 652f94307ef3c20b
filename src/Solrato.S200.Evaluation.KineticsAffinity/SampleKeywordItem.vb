' A stored keyword made of a key, a value and a KeywordType, written to and read from an XML
' section. Save writes all three as CDATA nodes, and the section constructor reads them back,
' parsing the type from its enum name. Clone makes a new item with the same three values.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement

' <summary>Key-Value-Pair with visual name</summary>
Friend Class SampleKeywordItem
    Implements ICloneable

    ''' <summary>
    ''' These node names are shared by the section constructor and Save, so changing one breaks
    ''' reading sections saved earlier.
    ''' </summary>
    Private _KEY_NODE As String = "key"
    Private _VALUE_NODE As String = "value"
    Private _TYPE_NODE As String = "type"

    ' <summary>Reference key of the <seealso cref="KeywordItem">KeywordItem</seealso></summary>
    ' <remarks>This must be an enlish text, the standard keywords (List)</remarks>
    Private _key As String
    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    ' <summary>Value of the <seealso cref="KeywordItem">KeywordItem</seealso></summary>
    Private _value As String
    Public ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

    Private _type As KeywordType
    Public ReadOnly Property Type() As KeywordType
        Get
            Return _type
        End Get
    End Property

    Public Sub New(ByVal key As String, ByVal value As String, ByVal type As KeywordType)
        _key = key
        _value = value
        _type = type
    End Sub

    Public Sub New(ByVal section As XmlSection)
        _key = section.GetString(_KEY_NODE)
        _value = section.GetString(_VALUE_NODE)
        ' Parses the enum name that Save writes with ToString. An unknown or differently cased
        ' name throws ArgumentException.
        _type = DirectCast([Enum].Parse(GetType(KeywordType), section.GetString(_TYPE_NODE)), KeywordType)
    End Sub

    Public Sub Save(ByVal section As XmlSection)
        section.AddChildNode(_KEY_NODE, _key, XmlSectionValueNodeType.CDataNode)
        section.AddChildNode(_VALUE_NODE, _value, XmlSectionValueNodeType.CDataNode)
        section.AddChildNode(_TYPE_NODE, _type.ToString, XmlSectionValueNodeType.CDataNode)
    End Sub

    ''' <summary>
    ''' Satisfies ICloneable by returning the typed Clone result as Object.
    ''' </summary>
    Public Function CloneMe() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    Public Function Clone() As SampleKeywordItem
        Return New SampleKeywordItem(_key, _value, _type)
    End Function

End Class
