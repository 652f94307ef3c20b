Imports System
Imports System.Collections

Imports Solrato.Exceptions
Imports Solrato.XmlManagement
Imports System.Xml
Imports System.Text
Imports System.Globalization
Imports System.Security


''' <summary>
''' Class for wizard result data (returned by wizard class after wizard execution)
''' </summary>
''' <remarks>
''' XML format:
''' <!ELEMENT result (result)* > 
''' <!ATTLIST result    name     CDATA #REQUIRED
'''                     value    CDATA #REQUIRED
'''                     type     (integer | double | boolean | string) "string">
''' </remarks>
<CLSCompliant(True)> Public Class WizardResult

    Private _name As String
    Private _value As String
    Private _type As ResultType
    Private _valueAsCDATA As Boolean = False

    Private _subResults As Hashtable

#Region "Xml constants"
    Private Const _RESULT_NODE As String = "result"
    Private Const _NAME_ATTRIBUTE As String = "name"
    Private Const _VALUE_ATTRIBUTE As String = "value"
    Private Const _VALUE_NODE As String = "value"
    Private Const _TYPE_ATTRIBUTE As String = "type"
    Private Const _TRUE As String = "true"
    Private Const _FALSE As String = "false"
    Private Const _SET_RUNTIMEPARAMETER As String = "setruntimeparameter"
    Private Const _CLEAR_RUNTIMEPARAMETER As String = "clearruntimeparameter"
#End Region   

    ''' <summary>
    ''' name of a result
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' result value as string
    ''' </summary>
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    ''' <summary>
    ''' result value as boolean
    ''' </summary>
    Public Property BooleanValue() As Boolean
        Get
            If Not _value Is Nothing Then
                ' Only "true", in any case, counts as True. Nothing and any other text give False.
                If _value.ToLower().Equals(_TRUE) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _value = _TRUE
            Else
                _value = _FALSE
            End If
        End Set
    End Property

    ''' <summary>
    ''' result value as integer
    ''' </summary>
    Public Property IntegerValue() As Integer
        Get
            If Not Me.Value Is Nothing Then
                ' Nothing gives 0. Text that CInt cannot convert throws InvalidCastException.
                Return CInt(Me.Value)
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Written with the invariant culture so that the stored text does not depend on the
            ' machine's regional settings.
            _value = Value.ToString(NumberFormatInfo.InvariantInfo)
        End Set
    End Property

    ''' <summary>
    ''' result value as double
    ''' </summary>
    Public Property DoubleValue() As Double
        Get
            If Not _value Is Nothing Then
                ' NumberStyles.Float accepts a sign, a decimal point and an exponent, for example
                ' "1.5E3" gives 1500. Thousands separators are rejected.
                Return Double.Parse(_value, NumberStyles.Float, NumberFormatInfo.InvariantInfo)
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Double)
            ' Invariant format always uses "." as the decimal separator, matching the parse in the
            ' getter.
            _value = Value.ToString(NumberFormatInfo.InvariantInfo)
        End Set
    End Property

    ''' <summary>
    ''' result type
    ''' </summary>
    Public ReadOnly Property Type() As ResultType
        Get
            Return _type
        End Get
    End Property

    ''' <summary>
    ''' list of sub results
    ''' </summary>
    Public ReadOnly Property SubResults() As ICollection
        Get
            ' This gives the Hashtable's live value collection, so its order is not defined.
            Return _subResults.Values
        End Get
    End Property

    ''' <summary>
    ''' main constructor for wizard results 
    ''' </summary>
    ''' <param name="name">name of a result</param>
    ''' <param name="value">result value as string</param>
    ''' <param name="type">result tpye</param>
    Public Sub New(ByVal name As String, ByVal value As String, ByVal type As ResultType)
        _name = name
        _value = value
        _type = type
        _subResults = New Hashtable
    End Sub

    ''' <summary>
    ''' Constructor, result value is stored as CDATA data in xml
    ''' </summary>
    ''' <param name="name">name of a result</param>
    ''' <param name="value">result value</param>
    ''' <param name="valueAsCDATA">flag, if true, result value is stored as CDATA in xml, 
    ''' so value can contain any data. </param>
    Public Sub New(ByVal name As String, ByVal value As String, ByVal valueAsCDATA As Boolean)
        MyClass.New(name, value, ResultType.StringResult)
        ' Set after the chained constructor, which leaves the flag False. The type stays
        ' StringResult.
        _valueAsCDATA = valueAsCDATA
    End Sub

    ''' <summary>
    ''' Constructor for string type result
    ''' </summary>
    ''' <param name="name">name of result</param>
    ''' <param name="value">result value</param>
    Public Sub New(ByVal name As String, ByVal value As String)
        MyClass.New(name, value, ResultType.StringResult)
    End Sub

    ''' <summary>
    ''' Constructor for boolean type result
    ''' </summary>
    ''' <param name="name">name of result</param>
    ''' <param name="value">result value</param>
    Public Sub New(ByVal name As String, ByVal value As Boolean)
        ' Stores the same "true" or "false" text that the BooleanValue getter recognises.
        MyClass.New(name, CStr(IIf(value, _TRUE, _FALSE)), ResultType.BooleanResult)
    End Sub

    ''' <summary>
    ''' Constructor for integer type result
    ''' </summary>
    ''' <param name="name">name of result</param>
    ''' <param name="value">result value</param>
    Public Sub New(ByVal name As String, ByVal value As Integer)
        MyClass.New(name, value.ToString(NumberFormatInfo.InvariantInfo), ResultType.IntegerResult)
    End Sub


    ''' <summary>
    ''' Constructor for double type result
    ''' </summary>
    ''' <param name="name">name of result</param>
    ''' <param name="value">result value</param>
    Public Sub New(ByVal name As String, ByVal value As Double)
        MyClass.New(name, value.ToString(NumberFormatInfo.InvariantInfo), ResultType.DoubleResult)
    End Sub

    ''' <summary>
    ''' Constructor for creating WizardResult from xml source
    ''' </summary>
    ''' <param name="xmlSource">xml source</param>
    Public Sub New(ByVal xmlSource As String)
        Me.New(New XmlSection(xmlSource).Root())
    End Sub

    ''' <summary>
    ''' Constructor for creating WizardResult from  xml result node
    ''' </summary>
    ''' <param name="resultNode">xml source</param>
    Public Sub New(ByVal resultNode As XmlNode)
        Dim valueNode As XmlNode
        Dim nameAttribute As XmlNode


        ' The node name match is case sensitive, so only "result" is accepted.
        If Not resultNode.Name.Equals(_RESULT_NODE) Then
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.XmlNodeExpected, _RESULT_NODE)
        End If

        nameAttribute = resultNode.Attributes.GetNamedItem(_NAME_ATTRIBUTE)
        If (Not nameAttribute Is Nothing) Then
            _name = nameAttribute.Value
        Else
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.XmlNodeExpected, _NAME_ATTRIBUTE)
        End If

        ' A <value> child element wins over a value attribute. Reading one also sets the CDATA
        ' flag, so ToXml writes the value back as an element.
        valueNode = resultNode.SelectSingleNode(_VALUE_NODE)
        If Not valueNode Is Nothing Then
            _value = valueNode.InnerText
            _valueAsCDATA = True
        Else
            valueNode = resultNode.Attributes.GetNamedItem(_VALUE_ATTRIBUTE)
            If Not valueNode Is Nothing Then
                _value = valueNode.Value
            End If
        End If


        ' Here valueNode is Nothing only if neither the element nor the attribute exists. An empty
        ' value is accepted.
        If valueNode Is Nothing Then
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.XmlNodeExpected, _VALUE_NODE)
        End If


        valueNode = resultNode.Attributes.GetNamedItem(_TYPE_ATTRIBUTE)
        ' The type text is compared without regard to case. Text that matches none of the four
        ' names leaves _type at its default value.
        If (Not valueNode Is Nothing) Then
            ' set type of result from xml resource
            If (valueNode.Value.ToLower().Equals("integer")) Then
                _type = ResultType.IntegerResult
            ElseIf (valueNode.Value.ToLower().Equals("double")) Then
                _type = ResultType.DoubleResult
            ElseIf (valueNode.Value.ToLower().Equals("boolean")) Then
                _type = ResultType.BooleanResult
            ElseIf (valueNode.Value.ToLower().Equals("string")) Then
                _type = ResultType.StringResult
            End If
        Else
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.XmlNodeExpected, _TYPE_ATTRIBUTE)
        End If

        _subResults = New Hashtable()
        Dim subResult As WizardResult
        ' Only direct <result> children are read here. Deeper levels are read by the recursive
        ' constructor, and a repeated name at the same level throws from Hashtable.Add.
        For Each node As XmlNode In resultNode.SelectNodes(_RESULT_NODE)
            subResult = New WizardResult(node)
            _subResults.Add(subResult.Name, subResult)
        Next

    End Sub

    ''' <summary>
    ''' Standard ToString() method overriding
    ''' </summary>
    ''' <returns>string with WizardResult content</returns>
    Public Overrides Function ToString() As String
        Return ToXml()
    End Function

    ''' <summary>
    ''' Returns result content in xml form
    ''' </summary>
    ''' <returns>xml string</returns>
    Public Function ToXml() As String
        Dim sb As StringBuilder
        sb = New StringBuilder
        sb.Append("<")
        sb.Append(_RESULT_NODE)
        sb.Append(" ")
        sb.Append(_NAME_ATTRIBUTE)
        sb.Append("='" & SecurityElement.Escape(_name) & "' ")
        sb.Append(_TYPE_ATTRIBUTE)
        sb.Append("='" & GetTypeText(_type) & "' ")
        ' With the CDATA flag the value is written as a <value> element instead of an attribute,
        ' so a ' in the value cannot end the attribute.
        If _valueAsCDATA Then
            sb.Append(">")
            sb.Append("<").Append(_VALUE_NODE).Append(">")
            sb.Append("<![CDATA[")
            If Not _value Is Nothing Then
                sb.Append(_value.Replace("]]>", "]]]]><![CDATA[>"))
            End If
            sb.Append("]]></").Append(_VALUE_NODE).Append(">")
        Else
            sb.Append(_VALUE_ATTRIBUTE)
            sb.Append("='" & SecurityElement.Escape(_value) & "' >")
        End If
        ' Sub results are written in Hashtable order, which need not match the order they were
        ' added.
        For Each result As WizardResult In _subResults.Values
            sb.Append(result.ToXml())
        Next
        sb.Append("</")
        sb.Append(_RESULT_NODE)
        sb.Append(" >")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns result content in html form
    ''' </summary>
    ''' <returns>html table string</returns>
    Public Function ToHtml() As String
        Dim sb As StringBuilder
        sb = New StringBuilder
        sb.Append("<table border='0'>")
        sb.Append("<tr><th>name</th><th>value</th></tr>")
        sb.Append("<tr><td>" & _name & "</td><td>" & _value & "</td></tr>")
        For Each result As WizardResult In _subResults.Values
            ' Each sub result becomes a nested table in the value column, so the depth of the
            ' tables follows the depth of the tree.
            sb.Append("<tr><td> </td><td align='left'>" & result.ToHtml() & "</td></tr>")
        Next
        sb.Append("</table>")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Add string subresult to result item
    ''' </summary>
    ''' <param name="name">name of a result</param>
    ''' <param name="value">result value</param>
    ''' <param name="type">result type</param>
    Public Sub AddSubResult(ByVal name As String, ByVal value As String, ByVal type As ResultType)
        ' Names are Hashtable keys: a duplicate name throws ArgumentException and a Nothing name
        ' throws ArgumentNullException.
        _subResults.Add(name, New WizardResult(name, value, type))
    End Sub
    ''' <summary>
    ''' Add WizardResult to result item
    ''' </summary>
    ''' <param name="subResult">subresult</param>
    Public Sub AddSubResult(ByVal subResult As WizardResult)
        ' The key is subResult.Name, so the same duplicate and Nothing rules apply as in the other
        ' overload.
        _subResults.Add(subResult.Name, subResult)
    End Sub

    ''' <summary>
    ''' Setup result value directly through result name, no need to read/modify
    ''' result content - just create name and value and add it to the result.
    ''' Method is useful for wizards with tree or linear structure.
    ''' </summary>
    ''' <param name="name">name of subresult</param>
    ''' <param name="value">value of subresult</param>
    Public Sub SetResult(ByVal name As String, ByVal value As String)
        ' An unknown name does nothing. No sub result is created.
        Dim result As WizardResult
        result = GetResult(name)
        If Not result Is Nothing Then
            result.Value = value
        End If
    End Sub

    ''' <summary>
    ''' Function returns subresult by its name or null if no subresult with such name.
    ''' </summary>
    ''' <param name="name">name of subresult</param>
    ''' <returns>subresult, null if no subresult found for specified name</returns>
    ''' <remarks>
    ''' For result trees method with complex name is available. Example: firstnode.secondnode.thirdnode
    ''' is name for result thirdnode from secondnode from firstnode
    ''' </remarks>
    Public Function GetResult(ByVal name As String) As WizardResult
        Dim result As WizardResult
        ' find result, which corresponds to complex name
        ' complex name is used to access any result in the result tree
        ' for example: node1.node2.node3.nodenName
        Dim dotPos As Integer
        Dim complexName As String
        ' A name equal to this node's own name returns this node. So the path may start at this
        ' node or at one of its children.
        If name.Equals(_name) Then
            Return Me
        End If

        ' Example: "a.b.c" looks up child "a" and then asks it for "b.c". A trailing dot, as in
        ' "a.", returns child "a" itself.
        dotPos = name.IndexOf(".")
        If (dotPos > -1) Then
            complexName = name.Substring(0, dotPos)
            name = name.Substring(dotPos + 1)
            ' The first part names this node, so the rest of the path is looked up again starting
            ' from here.
            If (complexName.Equals(_name)) Then
                ' found if top node
                Return GetResult(name)
            ElseIf _subResults.ContainsKey(complexName) Then
                result = CType(_subResults(complexName), WizardResult)
                If (name.Length = 0) Then
                    Return result
                Else
                    Return result.GetResult(name)
                End If
            Else
                Return Nothing
            End If
        Else
            ' A name without a dot is looked up only among direct children, not deeper in the
            ' tree.
            If _subResults.ContainsKey(name) Then
                Return CType(_subResults(name), WizardResult)
            Else
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' add set or clear runtime parameter command to result of wizard.
    ''' </summary>
    ''' <param name="setParam">if true set runtime parameter, else clear runtime parameter</param>
    ''' <param name="name">parameter name</param>
    Public Sub AddRuntimeParameterCommand(ByVal setParam As Boolean, ByVal name As String)
        Dim mainCommandName As String = _CLEAR_RUNTIMEPARAMETER
        If setParam Then
            mainCommandName = _SET_RUNTIMEPARAMETER
        End If
        If Not _subResults.ContainsKey(mainCommandName) Then
            Me.AddSubResult(New WizardResult(mainCommandName, name))
        Else
            Dim mainCommand As WizardResult = CType(_subResults(mainCommandName), WizardResult)
            ' The first command is kept as the Value of the command node. From the second one on,
            ' that value and each new name become sub results, and Value is set to Nothing.
            ' Example: setting "A" and then "B" gives setruntimeparameter with Value Nothing and
            ' sub results "A" and "B".
            Dim nameCommand As New WizardResult(mainCommand.Value, mainCommandName)
            Dim valueCommand As New WizardResult(name, mainCommandName)
            mainCommand.Value = Nothing
            ' Once the node is in list form, its Value is Nothing (empty once read back), so no
            ' sub result is made from it again.
            If Not String.IsNullOrEmpty(nameCommand.Name) Then
                mainCommand.AddSubResult(nameCommand)
            End If
            ' Adding the same parameter name twice throws, because sub result names are Hashtable
            ' keys.
            mainCommand.AddSubResult(valueCommand)
        End If
    End Sub

    ''' <summary>
    ''' returns runtime parameter commands contained in result of wizard run.
    ''' </summary>
    ''' <param name="setParam">if true returns set runtime parameter commands, else returns clear runtime parameter commands</param>
    ''' <returns>set or clear runtime parameter command contained in result</returns>
    Public Function GetRuntimeParameterCommands(ByVal setParam As Boolean) As System.Collections.Generic.List(Of String)
        Dim commandList As New System.Collections.Generic.List(Of String)
        Dim mainCommandName As String = _CLEAR_RUNTIMEPARAMETER
        If setParam Then
            mainCommandName = _SET_RUNTIMEPARAMETER
        End If
        If Me._subResults.ContainsKey(mainCommandName) Then
            Dim mainCommand As WizardResult = CType(Me._subResults(mainCommandName), WizardResult)
            ' A non-empty Value means only one command was ever added (a list written by ToXml
            ' reads back with an empty Value). Otherwise the sub result names are the commands,
            ' in Hashtable order rather than the order they were added.
            If Not String.IsNullOrEmpty(mainCommand.Value) Then
                commandList.Add(mainCommand.Value)
            Else
                For Each subCommand As WizardResult In mainCommand.SubResults
                    commandList.Add(subCommand.Name)
                Next
            End If
        End If
        Return commandList
    End Function

    ''' <summary>
    ''' method returns true if result is present for specified name, else returns false.
    ''' </summary>
    ''' <param name="name">name of a result</param>
    ''' <returns>true if result is present, else false</returns>
    Public Function ContainsResult(ByVal name As String) As Boolean
        If Not Me.GetResult(name) Is Nothing Then
            Return True
        End If
        Return False
    End Function

    Private Function GetTypeText(ByVal type As ResultType) As String
        Select Case type
            Case ResultType.IntegerResult
                Return "integer"
            Case ResultType.DoubleResult
                Return "double"
            Case ResultType.BooleanResult
                Return "boolean"
            Case ResultType.StringResult
                Return "string"
            Case Else
                Return CStr(type)
        End Select
    End Function

    ''' <summary>
    ''' Function removes first block of result name. Example: for name "first.second.third" returns 
    ''' "first" and value for variable name is "second.third" (name value is updated in the function).
    ''' </summary>
    ''' <param name="name">name with "." delimiters</param>
    ''' <returns>first block of name, example: for name "first.second.third" returns "first" and 
    ''' value for variable name is "second.third" </returns>
    Private Function GetSubResultName(ByRef name As String) As String
        Dim result As String
        Dim dotPos As Integer
        ' The name must contain a dot. Without one, dotPos is -1 and Substring(0, -1) throws
        ' ArgumentOutOfRangeException.
        dotPos = name.IndexOf(".")
        result = name.Substring(0, dotPos)
        name = name.Substring(dotPos + 1)
        Return result
    End Function

End Class
