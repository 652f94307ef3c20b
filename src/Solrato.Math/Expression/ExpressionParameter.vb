' Holds one named expression parameter: either a constant with a known value, or a parameter to be
' fitted with a positivity flag and a start value given as expression text. Code in this assembly
' updates the value and standard error through the Friend setters, while the public properties
' stay read-only. ToXML writes every field as an attribute of a Parameter element with
' invariant-culture numbers, and the XmlSection constructor reads the same attributes back.
Imports Solrato.XmlManagement
Imports System.Xml
Imports System.Text
Imports System.Globalization

Namespace Expression
  Public Class ExpressionParameter

#Region "Member variables"
    Private _name As String
    Private _value As Double
    Private _fit As ParameterFitType
    Private _positive As Boolean

    Private _startValueExpression As String
    Private _startValue As Double

    Private _standardError As Double

#End Region 'Member variables

#Region "Constructors"

    ''' <summary>
    ''' Shared defaults: value and standard error start as NaN, the same marker the XML constructor
    ''' uses for numbers it cannot parse, and the parameter is a constant that may take any sign.
    ''' </summary>
    Private Sub New()
      _name = ""
      _value = Double.NaN
      _fit = ParameterFitType.Constant
      _positive = False
      _startValueExpression = ""
      _standardError = Double.NaN
    End Sub

    Public Sub New(ByVal name As String, ByVal value As Double)
      Me.New()
      _name = name
      _value = value
    End Sub

    ''' <summary>
    ''' The value stays NaN here until SetValue stores one.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal fit As ParameterFitType, ByVal positive As Boolean, ByVal startValueExpression As String)
      Me.New()
      _name = name
      _fit = fit
      _positive = positive
      _startValueExpression = startValueExpression
    End Sub

    ''' <summary>
    ''' This constructor does not chain to the private one, so it reads every field from the
    ''' section.
    ''' </summary>
    Public Sub New(ByVal xmlSection As XmlSection)
      _name = xmlSection.GetString(XML_NODE_PARAMETER_NAME)

      ' Parsing uses the invariant culture to match ToXML, and text that fails to parse becomes
      ' NaN instead of raising an error. NaN itself survives the round trip because it is written
      ' as the invariant text NaN.
      If Not Double.TryParse(xmlSection.GetString(XML_NODE_PARAMETER_VALUE), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _value) Then
        _value = Double.NaN
      End If

      ' The comparison is exact and case-sensitive against the enum name, so any other text loads
      ' as Constant.
      If (xmlSection.GetString(XML_NODE_PARAMETER_FIT).Equals(ParameterFitType.Fit.ToString)) Then
        _fit = ParameterFitType.Fit
      Else
        _fit = ParameterFitType.Constant
      End If

      ' Unlike the numeric fields, this one has no fallback: Boolean.Parse accepts True or False
      ' in any case and throws FormatException on anything else.
      _positive = Boolean.Parse(xmlSection.GetString(XML_NODE_PARAMETER_POSITIVE))
      _startValueExpression = xmlSection.GetString(XML_NODE_PARAMETER_START_VALUE_EXPRESSION)

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_PARAMETER_START_VALUE), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _startValue) Then
        _startValue = Double.NaN
      End If

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_PARAMETER_STANDARD_ERROR), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _standardError) Then
        _standardError = Double.NaN
      End If
    End Sub

#End Region 'Constructors

#Region "Properties"

    Public ReadOnly Property Name() As String
      Get
        Return _name
      End Get
    End Property

    Public ReadOnly Property Value() As Double
      Get
        Return _value
      End Get
    End Property

    Public ReadOnly Property StandardError() As Double
      Get
        Return _standardError
      End Get
    End Property

    Public ReadOnly Property StartValueExpression() As String
      Get
        Return _startValueExpression
      End Get
    End Property

    Public ReadOnly Property Fit() As ParameterFitType
      Get
        Return _fit
      End Get
    End Property

    Public ReadOnly Property Positive() As Boolean
      Get
        Return _positive
      End Get
    End Property

#End Region 'Properties

#Region "Methods"

    Friend Sub SetValue(ByVal value As Double)
      _value = value
    End Sub

    Friend Sub SetStandardError(ByVal value As Double)
      _standardError = value
    End Sub

    ''' <summary>
    ''' Every field is a string or a value type, so changing the copy through SetValue or
    ''' SetStandardError leaves the original untouched.
    ''' </summary>
    Friend Function Clone() As ExpressionParameter
      Dim expParam As New ExpressionParameter(_name, _value)
      expParam._name = _name
      expParam._value = _value
      expParam._fit = _fit
      expParam._positive = _positive
      expParam._startValueExpression = _startValueExpression
      expParam._startValue = _startValue
      expParam._standardError = _standardError

      Return expParam
    End Function

#End Region 'Methods

#Region "XML"

    Const XML_NODE_PARAMETER As String = "Parameter"
    Const XML_NODE_PARAMETER_NAME As String = "Name"
    Const XML_NODE_PARAMETER_VALUE As String = "Value"
    Const XML_NODE_PARAMETER_FIT As String = "Fit"
    Const XML_NODE_PARAMETER_POSITIVE As String = "Positive"
    Const XML_NODE_PARAMETER_START_VALUE_EXPRESSION As String = "StartValueExpression"
    Const XML_NODE_PARAMETER_START_VALUE As String = "StartValue"
    Const XML_NODE_PARAMETER_STANDARD_ERROR As String = "StandardError"

    ''' <summary>
    ''' The enum and the Boolean are written by name, for example Fit and True, which is the form
    ''' the XML constructor compares against.
    ''' </summary>
    Friend Function ToXML() As XmlSection
      Dim sect As New XmlSection("<" & XML_NODE_PARAMETER & "></" & XML_NODE_PARAMETER & ">")
      sect.AddChildNode(XML_NODE_PARAMETER_NAME, _name, XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_PARAMETER_VALUE, _value.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_PARAMETER_FIT, _fit.ToString, XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_PARAMETER_POSITIVE, _positive.ToString, XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_PARAMETER_START_VALUE_EXPRESSION, _startValueExpression, XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_PARAMETER_START_VALUE, _startValue.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_PARAMETER_STANDARD_ERROR, _standardError.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)

      Return sect
    End Function

#End Region

  End Class
End Namespace
