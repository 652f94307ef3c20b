' Holds a query section, a query kind and a results section for evaluation items to fill. Clear
' resets the two sections to empty Query and Results sections and sets the kind to None. Each
' CreateNewEvaluationItemSection call adds one EvaluationItem child to Results, and ToString
' renders only the results.
Imports Solrato.XmlManagement

''' <summary>
''' Temporary class for converting old evaluation items when file received from an Evaluation
''' item       
''' </summary>
Public Class EvaluationItemData

#Region "Members variables"

    Private _query As XmlSection
    Private _queryType As QueryType = QueryType.None
    Private _results As XmlSection

    Private Enum QueryType
        None
        Thermodynamic
    End Enum

#End Region 'Members variables

#Region "constructors"

    Public Sub New()
        Clear()
    End Sub

#End Region 'constructors

#Region "public methods"

    Public Sub Clear()
        _query = New XmlSection("<" & _SECTION_QUERY & "></" & _SECTION_QUERY & ">")
        _queryType = QueryType.None
        _results = New XmlSection("<" & _SECTION_RESULTS & "></" & _SECTION_RESULTS & ">")
    End Sub

    ''' <summary>
    ''' Only switches the kind, so that ThermodynamicQuery reports True; the query section itself is
    ''' left unchanged.
    ''' </summary>
    Public Sub CreateThermodynamicQuery()
        _queryType = QueryType.Thermodynamic
    End Sub

#End Region 'public methods

#Region "properties"

    Public ReadOnly Property ThermodynamicQuery() As Boolean
        Get
            Return _queryType = QueryType.Thermodynamic
        End Get
    End Property

    Public ReadOnly Property Results() As XmlSection
        Get
            Return _results
        End Get
    End Property

    Public Function CreateNewEvaluationItemSection() As XmlSection
        Dim evalItemSection As New XmlSection("<" & _SECTION_EVALUATION_ITEM & "></" & _SECTION_EVALUATION_ITEM & ">")
        ' Each call appends a new empty EvaluationItem child to Results, so calling it twice gives
        ' two sibling sections.
        Return _results.AddChildSection(evalItemSection)
    End Function

#End Region 'properties

#Region "private const"

    Private Const _SECTION_QUERY As String = "Query"
    Private Const _SECTION_RESULTS As String = "Results"
    Private Const _SECTION_EVALUATION_ITEM As String = "EvaluationItem"

#End Region ' private const

#Region "Overrides"

    Public Overrides Function ToString() As String
        Return _results.ToString
    End Function

#End Region 'Overrides

End Class
