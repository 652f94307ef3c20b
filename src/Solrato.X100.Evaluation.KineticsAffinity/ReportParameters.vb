' Holds an ordered list of report parameters, each with a name, a definition expression and a
' display format. The list saves to and opens from an XmlSection with one child per item. Each
' item also has a pipe-delimited string form which, unlike its XML form, keeps the format.
' ParameterNames asks the expression evaluator which variables a definition refers to, and
' FormatParameterValue turns a value into text for a given format.
Imports System.Collections.Generic
Imports System.Xml
Imports Solrato.XmlManagement
Imports Solrato.Math
Imports Solrato.X100.SharedModules

Public Class ReportParameterListItem
    Implements IEnumerable

#Region " member variables "
    ''' <summary>
    ''' Kept in insertion order. Add and Insert do not check for duplicates, and Remove drops the
    ''' first matching entry.
    ''' </summary>
    Private _items As List(Of ReportParameterItem)

    Private Const _NODE_REPORT_PARAMETERS As String = "ReportParameters"
    Private Const _NODE_REPORT_PARAMETER As String = "ReportParameter"
#End Region

#Region " constructors "
    Friend Sub New()
        _items = New List(Of ReportParameterItem)()
    End Sub

    Friend Sub New(ByVal reportParametersSection As XmlSection)
        Me.New()
        Open(reportParametersSection)
    End Sub

#End Region

#Region " methods "

    ''' <summary>
    ''' Appends to the existing items rather than replacing them. Every child node of
    ''' ReportParameters becomes an item, which gets the Fitted format because the XML holds none.
    ''' </summary>
    Friend Sub Open(ByVal section As XmlSection)

        Dim reportParameterListSection As XmlSection = section.GetSection(_NODE_REPORT_PARAMETERS)
        Dim itemSection As XmlSection
        For Each node As XmlNode In reportParameterListSection.GetChildNodes()
            itemSection = New XmlSection(node)
            _items.Add(New ReportParameterItem(itemSection))
        Next
    End Sub

    ''' <summary>
    ''' Writes the items in list order, each under its own ReportParameter node.
    ''' </summary>
    Friend Sub Save(ByRef section As XmlSection)
        Dim reportParameterListSection As New XmlSection("<" & _NODE_REPORT_PARAMETERS & ">" & "</" & _NODE_REPORT_PARAMETERS & ">")
        Dim itemSection As XmlSection
        For Each item As ReportParameterItem In _items
            itemSection = New XmlSection("<" & _NODE_REPORT_PARAMETER & ">" & "</" & _NODE_REPORT_PARAMETER & ">")
            item.Save(itemSection)
            reportParameterListSection.AddChildSection(itemSection)
        Next
        section.AddChildSection(reportParameterListSection)
    End Sub

    Public Sub Add(ByVal reportParameter As ReportParameterItem)
        _items.Add(reportParameter)
    End Sub

    ''' <summary>
    ''' Deep copy: each item is cloned, so editing the copy leaves this list unchanged.
    ''' </summary>
    Friend Function Clone() As ReportParameterListItem
        Dim rplItem As New ReportParameterListItem()
        For Each rpItem As ReportParameterItem In _items
            rplItem._items.Add(rpItem.Clone())
        Next
        Return rplItem
    End Function

    Friend Function Item(ByVal index As Integer) As ReportParameterItem
        Return _items(index)
    End Function

    Public Function IndexOf(ByVal reportParameter As ReportParameterItem) As Integer
        Return _items.IndexOf(reportParameter)
    End Function

    Public Sub Remove(ByVal reportParameter As ReportParameterItem)
        _items.Remove(reportParameter)
    End Sub

    Friend Sub RemoveAt(ByVal index As Integer)
        _items.RemoveAt(index)
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal reportParameter As ReportParameterItem)
        _items.Insert(index, reportParameter)
    End Sub

    Public Sub InsertRange(ByVal index As Integer, ByVal items As List(Of ReportParameterItem))
        ' Inserts the items as one block at index, keeping their order.
        _items.InsertRange(index, items.ToArray())
    End Sub

    Friend Function Count() As Integer
        Return _items.Count
    End Function
#End Region

#Region " IEnumerable "
    ''' <summary>
    ''' Returns the List enumerator, so changing the list during a For Each throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function
#End Region

End Class


Public Class ReportParameterItem
#Region " member variables "
    Private _name As String
    Private _definition As String
    ''' <summary>
    ''' Controls how the default property renders a value. Defaults to Fitted.
    ''' </summary>
    Private _format As PrmFormat

    Private Const NODE_REPORT_PARAMETER_NAME As String = "Name"
    Private Const NODE_REPORT_PARAMETER_VALUE As String = "Value"
    Private Const _DEFAULT_FORMAT As PrmFormat = PrmFormat.Fitted
#End Region

#Region " constructors "
    Public Sub New(ByVal name As String, ByVal definition As String)
        _name = name
        _definition = definition
        _format = _DEFAULT_FORMAT
    End Sub

    Public Sub New(ByVal name As String, ByVal definition As String, ByVal format As PrmFormat)
        _name = name
        _definition = definition
        _format = format
    End Sub

    ''' <summary>
    ''' Parses "name|definition" or "name|definition|format". For example, "X|a/b|Time" gives the
    ''' Time format, and a two-field string gives Fitted. The name and definition must not contain
    ''' '|', and a string without '|' has no result(1).
    ''' </summary>
    Friend Sub New(ByVal stream As String)
        'parse stream and recreate
        Dim result As String() = stream.Split("|"c)
        _name = result(0)
        _definition = result(1)
        If result.Length = 3 Then
            ' The format field is parsed by enum name, not by number.
            _format = CType(CInt([Enum].Parse(GetType(PrmFormat), result(2))), PrmFormat)
        Else
            _format = _DEFAULT_FORMAT
        End If
    End Sub

    ''' <summary>
    ''' The XML form carries no format, so an item opened from XML always uses Fitted.
    ''' </summary>
    Friend Sub New(ByVal reportParameterSection As XmlSection)
        _name = reportParameterSection.GetString(NODE_REPORT_PARAMETER_NAME)
        _definition = reportParameterSection.GetString(NODE_REPORT_PARAMETER_VALUE)
        _format = _DEFAULT_FORMAT
    End Sub

#End Region

#Region " methods "
    ''' <summary>
    ''' The format is written only when it is not Fitted. This matches the parsing constructor,
    ''' which restores Fitted for a two-field string.
    ''' </summary>
    Friend Function Save() As String
        Dim stream As String = _name & "|" & _definition
        If _format <> PrmFormat.Fitted Then
            stream += "|" & _format.ToString()
        End If
        Return stream
    End Function

    ''' <summary>
    ''' Only the name and definition are written, matching the XML constructor.
    ''' </summary>
    Friend Sub Save(ByVal reportParameterSection As XmlSection)
        reportParameterSection.AddChildNode(NODE_REPORT_PARAMETER_NAME, _name, XmlSectionValueNodeType.Tag)
        reportParameterSection.AddChildNode(NODE_REPORT_PARAMETER_VALUE, _definition, XmlSectionValueNodeType.Tag)
    End Sub
#End Region

#Region " properties "
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Friend ReadOnly Property Definition() As String
        Get
            Return _definition
        End Get
    End Property

    ''' <summary>
    ''' Default property: item(value) formats value with this item's format.
    ''' </summary>
    Default Friend ReadOnly Property FormatValue(ByVal prmValue As Double) As String
        Get
            Return FormatParameterValue.FormatValue(prmValue, _format)
        End Get
    End Property

#End Region

#Region " methods "
    Friend Function Clone() As ReportParameterItem
        Return New ReportParameterItem(_name, _definition, _format)
    End Function


    Friend ReadOnly Property ParameterNames() As List(Of String)
        Get
            ' A new evaluator is created on every read. The result lists the names in the
            ' definition that the evaluator reports as unknown variables, so no parameter values
            ' are needed.
            Dim ee As New Math.ExpressionEvaluator.ExpressionEvaluator
            Dim unknownVariables As Specialized.StringCollection = New Specialized.StringCollection
            Dim unknownVariablesList As New List(Of String)

            Dim expression As String = _definition
            Dim additionalVariables As Specialized.StringCollection = Nothing

            'now find unknown functions and variables in that expression
            ee.FindUnknownFunctionsAndVariables(expression, additionalVariables, unknownVariables)
            For Each unknownVariable As String In unknownVariables
                unknownVariablesList.Add(unknownVariable)
            Next

            Return unknownVariablesList
        End Get
    End Property
#End Region

End Class

Module FormatParameterValue
    ''' <summary>
    ''' Fitted and Unknown use 4 significant digits, StdErr 2 significant digits, and Response and
    ''' Time 1 decimal. User uses .NET "G4", so 1234.56 becomes "1235".
    ''' </summary>
    Friend Function FormatValue(ByVal value As Double, ByVal format As PrmFormat) As String
        Select Case format
            Case PrmFormat.Fitted
                Return NumberFormatter.FormatToSignificantDigits(value, 4)
            Case PrmFormat.Response
                Return NumberFormatter.FormatDecimals(value, 1)
            Case PrmFormat.StdErr
                Return NumberFormatter.FormatToSignificantDigits(value, 2)
            Case PrmFormat.Time
                Return NumberFormatter.FormatDecimals(value, 1)
            Case PrmFormat.User
                Return value.ToString("G4")
            Case PrmFormat.Unknown
                Return NumberFormatter.FormatToSignificantDigits(value, 4)
        End Select
        ' A format not listed above yields Nothing.
        Return Nothing
    End Function
End Module
