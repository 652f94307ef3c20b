' Holds an ordered list of named report parameters, each pairing a formula definition with a
' display format, and moves them to and from XML sections and a pipe-separated string. The list
' class reads a ReportParameters section by building one item per child node. It writes the items
' back as ReportParameter children created in the caller's document. Each item's name, definition
' and format are fixed once it is constructed. Only the string form keeps the format, since the
' XML form stores the name and definition alone. The module turns a numeric result into text
' according to an item's format.
Imports System.Xml
Imports System.Globalization
Imports System.Collections.Specialized
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.SharedModules
Imports Solrato.Data.DataManagementBase
Imports Solrato.XmlManagement
Imports Solrato.Math.ExpressionEvaluator
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.Shared.Enums

''' <summary>
''' Keeps items in insertion order, which is also the order Save writes them and the order
''' enumeration returns them.
''' </summary>
Public Class ReportParameterListItem
    Implements IEnumerable(Of ReportParameterItem)

    Friend Const NODE_REPORT_PARAMETERS As String = "ReportParameters"
    Private Const _NODE_REPORT_PARAMETER As String = "ReportParameter"
    Private _items As List(Of ReportParameterItem)

    ' --------------------------------
    ' constructor

    Friend Sub New()
        _items = New List(Of ReportParameterItem)()
    End Sub

    Friend Sub New(ByVal reportParametersSection As XmlSection)
        MyClass.New()
        Open(reportParametersSection)
    End Sub

    Friend Sub New(ByVal collection As IEnumerable(Of ReportParameterItem))
        ' Copies only the references into a new list, so the items are shared with the source; use
        ' Clone to get independent items.
        _items = New List(Of ReportParameterItem)(collection)
    End Sub


    ' --------------------------------
    ' public methods

    Friend Sub Open(ByVal section As XmlSection)
        Dim rootSection As XmlSection = section.GetSection(NODE_REPORT_PARAMETERS)
        Dim rpSection As XmlSection
        ' Items are appended to whatever the list already holds, so opening twice into the same
        ' instance duplicates them.
        For Each child As XmlNode In rootSection.GetChildNodes()
            rpSection = Util.CreateSection(child)
            _items.Add(New ReportParameterItem(rpSection))
        Next child
    End Sub

    Friend Sub Save(ByRef section As XmlSection)
        Dim doc As XmlDocument = section.Document
        ' Nodes are created in the target section's own document so that they can be attached to
        ' it.
        Dim rootSection As XmlSection = Util.CreateSection(NODE_REPORT_PARAMETERS, doc)
        Dim rpSection As XmlSection

        For Each item As ReportParameterItem In _items
            rpSection = Util.CreateSection(_NODE_REPORT_PARAMETER, doc)
            item.Save(rpSection)
            rootSection.AddChildSection(rpSection)
        Next item
        ' The ReportParameters node is attached after all of its children are added; an empty list
        ' still writes an empty node.
        section.AddChildSection(rootSection)
    End Sub

    Public Sub Add(ByVal reportParameter As ReportParameterItem)
        _items.Add(reportParameter)
    End Sub

    Friend Function Clone() As ReportParameterListItem
        Dim returnVal As New ReportParameterListItem()
        For Each item As ReportParameterItem In _items
            ' Each item is cloned as well as the list, so the copy shares no objects with this
            ' instance.
            returnVal._items.Add(item.Clone)
        Next
        Return returnVal
    End Function

    Friend Function Item(ByVal index As Integer) As ReportParameterItem
        ' Throws ArgumentOutOfRangeException when index is below zero or not less than Count.
        Return _items(index)
    End Function

    Public Function IndexOf(ByVal reportParameter As ReportParameterItem) As Integer
        ' ReportParameterItem does not override Equals, so this matches by reference; a new item
        ' with the same name and definition gives -1.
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
        ' Inserting at Count appends the items; the argument list is copied to an array first.
        _items.InsertRange(index, items.ToArray())
    End Sub

    Friend Function Count() As Integer
        Return _items.Count
    End Function


    ' --------------------------------
    ' implements IEnumerable

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' If the list is changed during enumeration, the next MoveNext throws
        ' InvalidOperationException.
        Return _items.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of ReportParameterItem) Implements System.Collections.Generic.IEnumerable(Of ReportParameterItem).GetEnumerator
        Return _items.GetEnumerator()
    End Function

End Class

''' <summary>
''' Fields are set only in constructors, so an instance never changes after it is created.
''' </summary>
Public Class ReportParameterItem

    Private _name As String
    Private _definition As String
    Private _format As EnumsAndHelp.PrmFormat
    Private Const NODE_REPORT_PARAMETER_NAME As String = "Name"
    Private Const NODE_REPORT_PARAMETER_VALUE As String = "Value"
    ''' <summary>
    ''' Fitted is the format used when none is given, and the one left out of the pipe string.
    ''' </summary>
    Private Const _DEFAULT_FORMAT As EnumsAndHelp.PrmFormat = EnumsAndHelp.PrmFormat.Fitted

    ' --------------------------------
    ' constructor

    Public Sub New(ByVal name As String, ByVal definition As String)
        _name = name
        _definition = definition
        _format = _DEFAULT_FORMAT
    End Sub

    Public Sub New(ByVal name As String, ByVal definition As String, ByVal format As EnumsAndHelp.PrmFormat)
        _name = name
        _definition = definition
        _format = format
    End Sub

    Friend Sub New(ByVal stream As String)
        ' For example, "Rmax|a*b|Exponential" gives name Rmax, definition a*b and the Exponential
        ' format, while "KD|kd" gives the default format; a string with no pipe throws
        ' IndexOutOfRangeException on the next line.
        Dim split As String() = stream.Split("|"c)
        _name = split(0)
        _definition = split(1)
        ' Only exactly three parts carry a format; two parts, or four and more, keep the default.
        If split.Length = 3 Then
            ' Enum.Parse throws ArgumentException for a text that names no member, and it also
            ' accepts a numeric string.
            _format = CType([Enum].Parse(GetType(EnumsAndHelp.PrmFormat), split(2)), EnumsAndHelp.PrmFormat)
        Else
            _format = _DEFAULT_FORMAT
        End If
    End Sub

    Friend Sub New(ByVal reportParameterSection As XmlSection)
        _name = reportParameterSection.GetString(NODE_REPORT_PARAMETER_NAME)
        _definition = reportParameterSection.GetString(NODE_REPORT_PARAMETER_VALUE)
        ' The XML holds no format, so items read from it always get Fitted.
        _format = _DEFAULT_FORMAT
    End Sub


    ' --------------------------------
    ' opersions

    Friend Function Save() As String
        ' This is the inverse of the string constructor: a Fitted item saves as "KD|kd", and any
        ' other format adds a third part such as "|Exponential".
        Dim returnVal As String = _name + "|" + _definition
        If _format <> _DEFAULT_FORMAT Then
            returnVal += "|" + _format.ToString()
        End If
        Return returnVal
    End Function

    Friend Sub Save(ByVal reportParameterSection As XmlSection)
        ' Only the name and definition are written, which matches what the XML constructor reads
        ' back.
        reportParameterSection.AddChildNode(NODE_REPORT_PARAMETER_NAME, _name, XmlSectionValueNodeType.SimpleEnum)
        reportParameterSection.AddChildNode(NODE_REPORT_PARAMETER_VALUE, _definition, XmlSectionValueNodeType.SimpleEnum)
    End Sub


    ' --------------------------------
    ' properties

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

    Friend ReadOnly Property Format() As EnumsAndHelp.PrmFormat
        Get
            Return _format
        End Get
    End Property

    Friend ReadOnly Property FormatValue(ByVal prmValue As Double) As String
        Get
            Return FormatParameterValue.FormatValue(prmValue, _format)
        End Get
    End Property

    Friend Function Clone() As ReportParameterItem
        Dim returnVal As New ReportParameterItem(_name, _definition, _format)
        Return returnVal
    End Function

    ''' <summary>
    ''' Builds a new list on every read by parsing the definition, keeping the variable names the
    ''' evaluator reports in its order and discarding its unknown-function names.
    ''' </summary>
    Friend ReadOnly Property ParameterNames() As List(Of String)
        Get
            Dim e As ExpressionEvaluator = New ExpressionEvaluator()
            Dim variables As New StringCollection
            Dim names As New List(Of String)

            Dim unknownFx As StringCollection = Nothing
            e.FindUnknownFunctionsAndVariables(_definition, unknownFx, variables)

            Dim en As StringEnumerator = variables.GetEnumerator
            Do While en.MoveNext
                names.Add(en.Current)
            Loop

            Return names
        End Get
    End Property

End Class

' -----------------------------------------------------------------------------
' <summary>
' Functions to format and convert parameter values into strings
' </summary>
' -----------------------------------------------------------------------------
Friend Module FormatParameterValue
    ''' <summary>
    ''' Fitted and Unknown both ask for 4 significant digits and StdErr for 2; Response and Time
    ''' both ask for 1 decimal and ThreeDecimal for 3.
    ''' </summary>
    Friend Function FormatValue(ByVal value As Double, ByVal format As EnumsAndHelp.PrmFormat) As String
        Select Case format
            Case EnumsAndHelp.PrmFormat.Fitted
                Return Solrato.X100.SharedModules.NumberFormatter.FormatToSignificantDigits(value, 4, Nothing)
            Case EnumsAndHelp.PrmFormat.Exponential
                ' Uses a mantissa with two decimals and a signed two-digit exponent in the current
                ' culture, so 12345 gives "1.23e+04".
                Return String.Format(NumberFormatInfo.CurrentInfo, "{0:0.00e+00}", value)
            Case EnumsAndHelp.PrmFormat.Response
                Return Solrato.X100.SharedModules.NumberFormatter.FormatDecimals(value, 1, Nothing)
            Case EnumsAndHelp.PrmFormat.StdErr
                Return Solrato.X100.SharedModules.NumberFormatter.FormatToSignificantDigits(value, 2, Nothing)
            Case EnumsAndHelp.PrmFormat.ThreeDecimal
                Return Solrato.X100.SharedModules.NumberFormatter.FormatDecimals(value, 3, Nothing)
            Case EnumsAndHelp.PrmFormat.Time
                Return Solrato.X100.SharedModules.NumberFormatter.FormatDecimals(value, 1, Nothing)
            Case EnumsAndHelp.PrmFormat.User
                ' G4 switches to scientific notation once the exponent reaches the precision, so
                ' 12345.678 gives "1.235E+04" while 12.345 gives "12.35".
                Return value.ToString("G4")
            Case EnumsAndHelp.PrmFormat.Unknown
                Return Solrato.X100.SharedModules.NumberFormatter.FormatToSignificantDigits(value, 4, Nothing)
        End Select
        ' Reached only for a format that no case above handles, in which case Nothing is returned
        ' instead of text.
        Return Nothing
    End Function
End Module
