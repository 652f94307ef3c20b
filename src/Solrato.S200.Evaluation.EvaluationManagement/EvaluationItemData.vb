' Holds an XML results tree under a Results root and a query-kind flag that is either none or
' thermodynamic. Clear resets both and runs from the constructor. ToString returns only the
' results XML, not the query section.
Imports Solrato.XmlManagement

Public Class EvaluationItemData

	Public Sub New()
		Clear()
	End Sub

	Public Sub Clear()
		_query = New XmlSection("<Query></Query>")
		_queryType = QueryType.None
		_results = New XmlSection("<Results></Results>")
	End Sub

	''' <summary>
	''' Only the flag changes; the Query section stays as Clear left it.
	''' </summary>
	Public Sub CreateThermodynamicQuery()
		_queryType = QueryType.Thermodynamic
	End Sub

	Public Function CreateNewEvaluationItemSection() As XmlSection
		Dim newSection As New XmlSection("<EvaluationItem></EvaluationItem>")
		' Each call appends one more EvaluationItem child under Results.
		Return _results.AddChildSection(newSection)
	End Function

	Public Overrides Function ToString() As String
		Return _results.ToString
	End Function

	Public ReadOnly Property ThermodynamicQuery() As Boolean
		Get
			Return (_queryType = QueryType.Thermodynamic)
		End Get
	End Property

	Public ReadOnly Property Results() As XmlSection
		Get
			Return _results
		End Get
	End Property

	Private Enum QueryType
		None
		Thermodynamic
	End Enum

	Private _query As XmlSection
	Private _queryType As QueryType
	Private _results As XmlSection

	Private Const _SECTION_QUERY As String = "Query"
	Private Const _SECTION_RESULTS As String = "Results"
	Private Const _SECTION_EVALUATION_ITEM As String = "EvaluationItem"

End Class
