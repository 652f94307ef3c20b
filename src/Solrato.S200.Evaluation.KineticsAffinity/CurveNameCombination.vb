' Keeps a set of curve names in one canonical order and joins them into a single string that
' serves as the combination's identity. The names are sorted shortest first, then by the default
' string comparison. Equality, hashing and ToString all use that joined string, so the same names
' given in any order make equal combinations. Save writes each name as a child node, and the
' XmlSection constructor reads the names back from the child nodes' text.
Imports System.Collections.ObjectModel
Imports Solrato.XmlManagement

Public Class CurveNameCombination

    Private Const _CURVE_NAME_NODE As String = "curveName"
    Private Const _INDEX_ATTRIBUTE As String = "index"

    Private ReadOnly _value As ReadOnlyCollection(Of String)
    Private ReadOnly _combinedValue As String

    Public ReadOnly Property Value() As ReadOnlyCollection(Of String)
        Get
            Return _value
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return _value.Count
        End Get
    End Property

    Public ReadOnly Property CombinedValue() As String
        Get
            Return _combinedValue
        End Get
    End Property

    Public Sub New(ByVal curveNames As IEnumerable(Of String))
        If curveNames Is Nothing Then
            Throw New ArgumentNullException("curveNames")
        End If

        ' compare string length before string content
        ' so that "a" is sorted before "aa"
        _value = Array.AsReadOnly(curveNames.OrderBy(Function(c) c.Length).ThenBy(Function(c) c).ToArray())
        ' Example: input {"bb", "a", "c"} sorts to "a", "c", "bb" and joins to "a & c & bb".
        _combinedValue = String.Join(" & ", _value.ToArray())
    End Sub

    ''' <summary>
    ''' Reads the names Save wrote; the constructor above sorts them again.
    ''' </summary>
    Public Sub New(ByVal section As XmlSection)
        Me.New(section.GetChildNodes().Cast(Of System.Xml.XmlNode)().Select(Function(node) node.InnerText))
    End Sub

    Public Sub Save(ByVal section As XmlSection)
        Dim index As Integer = 0
        For Each curveName As String In _value
            ' The index attribute records the sorted position, but reading ignores it and sorts
            ' the names again.
            Util.CreateSection(section.AddChildNode(_CURVE_NAME_NODE, curveName, XmlSectionValueNodeType.Text)).AddAttribute(_INDEX_ATTRIBUTE, index)
            index += 1
        Next curveName
    End Sub

    Public Function Contains(ByVal curveName As String) As Boolean
        Return _value.Contains(curveName)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes the same joined string that Equals compares, so equal combinations always get
        ' equal hash codes.
        Return _combinedValue.GetHashCode()
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As CurveNameCombination = TryCast(obj, CurveNameCombination)
        Return other IsNot Nothing _
            AndAlso _combinedValue.Equals(other._combinedValue, StringComparison.Ordinal)
    End Function

    Public Overrides Function ToString() As String
        Return _combinedValue
    End Function

End Class
