' Defines the predefined calibration-free concentration models, which read their definition from
' an XML resource embedded in the model type's assembly and rebuild their parameter lists on each
' Prepare. TemplateParameterListItem holds the ordered parameter templates read from and written
' to a "Parameters" section, one TemplateParameterItem per child node. Each TemplateParameterItem
' describes one parameter: fit mode, sign restriction, start value expression, plot mapping,
' display format, unit, injection handling and visibility. Its optional alternative fit modes,
' each with its own start value, live in a ParameterFitOptionsItem as two parallel lists.
' FittedParameterItem holds a fit's value and standard error and formats them through the
' FormatParameterValue extension.
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules
Imports Solrato.XmlManagement
Imports Solrato.Framework

Partial Public MustInherit Class ModelCalibrationFreeConcPreDefined
    Inherits ModelCalibrationFreeConc

#Region "Initialization/Readin Model defintions"

    Protected Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' The resource name is resolved relative to the namespace of the given type, inside that
    ''' type's assembly. The whole text is read into one string, wrapped in an XmlSection and handed
    ''' to ReadModelFromXML. If no resource has that name, GetManifestResourceStream returns Nothing
    ''' and the StreamReader constructor throws.
    ''' </summary>
    Protected Sub ReadFromXML(ByVal model As Type, ByVal embeddedResourceXMLName As String)
        'get xml to read definition from
        Dim embeddedResourceStream As Stream = model.Assembly.GetManifestResourceStream(model, embeddedResourceXMLName)
        Dim sr As New StreamReader(embeddedResourceStream)
        Dim xmlString As String = sr.ReadToEnd

        Dim xmlSection As New XmlSection(xmlString)
        ReadModelFromXML(xmlSection)

        embeddedResourceStream.Dispose()
        sr.Dispose()
    End Sub

    Friend Function ClearParameters() As Boolean
        _parameters.Clear()
        _expParametersTemplate.Clear()
    End Function

    ''' <summary>
    ''' Clearing comes before InitParameters, so repeated calls rebuild the parameter lists from
    ''' scratch instead of appending duplicates. The result is True unless some parameter lacks a
    ''' start value; message is set only on failure.
    ''' </summary>
    Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, _
                                      ByVal parametersDialogOwner As Form, _
                                      ByRef message As String) As Boolean
        ClearParameters()
        InitParameters()

        If AtLeastOneParameterIsMissingStartValue() = False Then
            Return True
        Else
            message = My.Resources.MESSAGE_MODEL_MISSING_START_VALUE
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every subclass counts as predefined; this class does not override it per model.
    ''' </summary>
    Friend Overrides Function IsPreDefined() As Boolean
        Return True
    End Function

#End Region

#Region "Parameters"

    ''' <summary>
    ''' Adds no checks of its own: the result and message are exactly what the base call produced.
    ''' </summary>
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
        If MyBase.AddCurveSet(curveSet, message) = False Then
            Return False
        End If

        Return True
    End Function

#End Region

End Class

''' <summary>
''' Ordered collection of parameter templates; enumeration yields the items in list order, typed as
''' Object, so For Each loops must declare the item type.
''' </summary>
Public Class TemplateParameterListItem
    Implements IEnumerable

#Region "Members"

    Private _items As List(Of TemplateParameterItem)

#End Region

#Region "Constructors"

    Friend Sub New()
        _items = New List(Of TemplateParameterItem)
    End Sub


    Friend Sub New(ByVal templateParametersSection As XmlSection)
        _items = New List(Of TemplateParameterItem)
        Open(templateParametersSection)
    End Sub

#End Region

#Region "Constants"

    Private Const _NODE_PARAMETERS As String = "Parameters"

    Private Const _NODE_PARAMETER As String = "Parameter"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Replaces the current list instead of merging into it, so items from an earlier Open or Add
    ''' are dropped. When the section has no Parameters child, the list is left empty; otherwise
    ''' each node returned by GetChildNodes becomes one item, in document order.
    ''' </summary>
    Friend Sub Open(ByVal section As XmlSection)
        Dim newItem As XmlSection

        _items = New List(Of TemplateParameterItem)
        Dim parametersSection As XmlSection = section.GetSection(_NODE_PARAMETERS)
        If parametersSection Is Nothing = False Then
            For Each prmNode As XmlNode In parametersSection.GetChildNodes()
                newItem = New XmlSection(prmNode)
                _items.Add(New TemplateParameterItem(newItem))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes a Parameters element holding one Parameter child per item, in list order, and appends
    ''' it to section. An empty list still writes an empty Parameters element, and Open reads that
    ''' back as an empty list.
    ''' </summary>
    Friend Sub Save(ByRef section As XmlSection)

        Dim parametersSection As New XmlSection("<Parameters></Parameters>")
        Dim newItem As XmlSection
        For Each prm As TemplateParameterItem In _items
            newItem = New XmlSection("<Parameter></Parameter>")
            prm.Save(newItem)
            parametersSection.AddChildSection(newItem)
        Next
        section.AddChildSection(parametersSection)

    End Sub

    Friend Sub Clear()
        _items.Clear()
    End Sub

    Public Sub Add(ByVal templateParameter As TemplateParameterItem)
        _items.Add(templateParameter)
    End Sub

    ''' <summary>
    ''' Deep copy: each item is cloned, including its fit options lists, so editing the copy leaves
    ''' the original untouched.
    ''' </summary>
    Friend Function Clone() As TemplateParameterListItem
        Dim newList As New TemplateParameterListItem
        For Each prm As TemplateParameterItem In _items
            newList._items.Add(prm.Clone)
        Next
        Return newList

    End Function

    Friend Function Count() As Integer
        Return _items.Count
    End Function

    ''' <summary>
    ''' List.Remove uses default equality, which is reference equality here because
    ''' TemplateParameterItem does not override Equals. Only the first occurrence is removed, and
    ''' nothing happens if the item is absent.
    ''' </summary>
    Public Sub Remove(ByVal templateParameter As TemplateParameterItem)
        _items.Remove(templateParameter)
    End Sub

    ''' <summary>
    ''' List.Insert throws ArgumentOutOfRangeException when index is below 0 or above Count; an
    ''' index equal to Count appends.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal templateParameter As TemplateParameterItem)
        _items.Insert(index, templateParameter)
    End Sub

#End Region

#Region "Interface IEnumerable"

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator
    End Function

#End Region

End Class

Public Class TemplateParameterItem

#Region "Members"

    Private _name As String

    Private _fit As ParameterFit

    ''' <summary>
    ''' True means the fitted value must stay positive; AllowNegativeValue returns the inverse.
    ''' </summary>
    Private _positive As Boolean = False

    ''' <summary>
    ''' Alternative fit modes, each paired with its own start value expression; looked up by
    ''' GetInitVal.
    ''' </summary>
    Private _fitOptions As ParameterFitOptionsItem

    ' The curve parameter this parameter represents in the plot
    Private _mapTo As EnumsAndHelp.PrmMapTo

    ' Parameter value from which the fit starts
    Private _startValueExpression As String

    ' How to handle the parameter internally
    Private _format As EnumsAndHelp.PrmFormat

    ' The unit of the parameter
    Private _unit As String

    ' User friendly name of the parameter, may contain user defined string to be specified for SPR
    Private _description As String

    ''' <summary>
    ''' SetDefaultValues makes this Always; only the XML constructor can choose Never.
    ''' </summary>
    Private _injection As EnumsAndHelp.PrmInjection

    Private _visible As Boolean
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Every constructor calls this first, so any field a constructor does not set still has a
    ''' defined value. For example, the first public constructor leaves _mapTo at Nada and
    ''' _description empty.
    ''' </summary>
    Private Sub SetDefaultValues()
        _name = String.Empty
        _fit = ParameterFit.Local
        _positive = False
        _fitOptions = New ParameterFitOptionsItem
        _mapTo = EnumsAndHelp.PrmMapTo.Nada

        _startValueExpression = String.Empty
        _format = EnumsAndHelp.PrmFormat.Unknown
        _unit = String.Empty
        _description = String.Empty
        _injection = EnumsAndHelp.PrmInjection.Always

        _visible = True
    End Sub

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Builds a template from explicit values; there is no argument for the plot mapping,
    ''' description or fit options, so these keep their defaults.
    ''' </summary>
    Public Sub New(ByVal prmName As String, _
                   ByVal prmFit As ParameterFit, _
                   ByVal positive As Boolean, _
                   ByVal prmStartValueExpression As String, _
                   ByVal prmFormat As EnumsAndHelp.PrmFormat, _
                   ByVal prmUnit As String, _
                   ByVal injection As EnumsAndHelp.PrmInjection, _
                   Optional ByVal visible As Boolean = True)

        ' by specifying name
        SetDefaultValues()
        _name = prmName
        _fit = prmFit

        _positive = positive

        _fitOptions = New ParameterFitOptionsItem
        _startValueExpression = prmStartValueExpression
        _format = prmFormat
        _unit = prmUnit
        _injection = injection

        _visible = visible
    End Sub

    ''' <summary>
    ''' Copies every setting from the template except the name. The fit options are cloned, so the
    ''' new item does not share its lists with the template.
    ''' </summary>
    Public Sub New(ByVal template As TemplateParameterItem, ByVal prmName As String)
        ' by cloning from option
        SetDefaultValues()
        _name = prmName

        _fit = template._fit
        _positive = template._positive
        _fitOptions = template._fitOptions.Clone
        _mapTo = template._mapTo
        _startValueExpression = template._startValueExpression
        _format = template._format
        _unit = template._unit
        _description = template._description
        _injection = template._injection

        _visible = template.Visible

    End Sub


    Friend Sub New(ByVal section As XmlSection)
        ' from xml model definition
        SetDefaultValues()

        Dim val As String

        ' read parameter name
        _name = section.GetString(_NODE_NAME)

        'Read fit from xml
        val = section.GetString(_NODE_FIT)
        ' Fit, AttachTo and Format must hold exact, case-sensitive enum member names. Enum.Parse
        ' throws on empty or unknown text, so unlike Injection and Visible these nodes have no
        ' fallback value.
        _fit = CType(System.Enum.Parse(GetType(ParameterFit), val), ParameterFit)

        ' positive parameter
        _positive = section.GetBoolean(_NODE_POSITIVE)

        'read start value
        _startValueExpression = section.GetString(_NODE_START_VALUE)

        'read what to attach model parameter to and according curve parameter
        val = section.GetString(_NODE_ATTACH_TO)
        _mapTo = CType(System.Enum.Parse(GetType(EnumsAndHelp.PrmMapTo), val), EnumsAndHelp.PrmMapTo)

        'read formatt type for parameter
        val = section.GetString(_NODE_FORMAT)
        _format = CType(System.Enum.Parse(GetType(EnumsAndHelp.PrmFormat), val), EnumsAndHelp.PrmFormat)

        'read unit
        _unit = section.GetString(_NODE_UNIT)

        'read description from xml (for prms defined in catrigeData or userdefined name/description)
        _description = section.GetString(_NODE_DESCRIPTION)

        val = section.GetString(_NODE_INJECTION)
        ' An empty value gives Never only for the six names below; every other name gets
        ' Always. Any other text must be a valid PrmInjection name.
        If String.IsNullOrEmpty(val) Then
            ' if no value in XML use "Always" as default (followed the individual and occurrence feature in the past)
            ' it is now changed to "Never"
            ' if no value in xml, use "Never" as default for catridge parameters given in XML
            If section.GetString(_NODE_NAME) = "KS" Or section.GetString(_NODE_NAME) = "MOLWT" _
                Or section.GetString(_NODE_NAME) = "MONO/DI" Or section.GetString(_NODE_NAME) = "KA" _
                Or section.GetString(_NODE_NAME) = "mtDiffCoeff" Or section.GetString(_NODE_NAME) = "mtDiffCoeff2" Then
                _injection = EnumsAndHelp.PrmInjection.Never
                ' use "Always" when non catridge parameter is defined in the XML
            Else
                _injection = EnumsAndHelp.PrmInjection.Always
            End If
        Else
            _injection = CType(System.Enum.Parse(GetType(EnumsAndHelp.PrmInjection), val), EnumsAndHelp.PrmInjection)
        End If

        'read fitOptions from xml
        For Each fitNode As xmlNode In section.GetChildNodes(_NODE_FIT_OPTIONS)
            Dim fitSection As New XmlSection(fitNode)
            val = fitSection.GetString(_NODE_FIT)
            Dim fit As ParameterFit = CType(System.Enum.Parse(GetType(ParameterFit), val), ParameterFit)

            Dim startVal As String = fitSection.GetString(_NODE_START_VALUE)
            _fitOptions.AddFitOption(fit, startVal)
        Next fitNode

        '' string.isNullOrEmpty is not supported in compact framework. So string.Length comparison has been used in place of that
        val = section.GetString(_NODE_VISIBLE)
        If val Is Nothing OrElse _
            val.Length() = 0 Then
            ' use default value True if not in XML
            ' (backward compatability)
            _visible = True
        Else
            _visible = section.GetBoolean(_NODE_VISIBLE)
        End If

    End Sub

#End Region

#Region "Public Properties"
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

#End Region

#Region "Friend Properties"
    Friend Property Fit() As ParameterFit
        Get
            Return _fit
        End Get
        Set(ByVal value As ParameterFit)
            _fit = value
        End Set
    End Property

    Friend ReadOnly Property FitAsString() As String
        Get
            Return ParameterFitTranslation.FitToString(_fit)
        End Get
    End Property

    Friend ReadOnly Property MapTo() As EnumsAndHelp.PrmMapTo
        Get
            Return _mapTo
        End Get
    End Property

    Public ReadOnly Property IsGlobal() As Boolean
        Get
            Return _fit = ParameterFit.Global
        End Get
    End Property

    Friend ReadOnly Property IsLocal() As Boolean
        Get
            Return _fit = ParameterFit.Local
        End Get
    End Property


    Friend ReadOnly Property IsConstant() As Boolean
        Get
            Return _fit = ParameterFit.Constant
        End Get
    End Property

    Friend ReadOnly Property IsPositive() As Boolean
        Get
            Return _positive
        End Get
    End Property

    Public ReadOnly Property FitOptions() As ParameterFitOptionsItem
        Get
            Return _fitOptions
        End Get
    End Property


    Friend Property StartValueExpression() As String
        Get
            Return _startValueExpression
        End Get
        Set(ByVal value As String)
            _startValueExpression = value
        End Set
    End Property

    Friend ReadOnly Property Unit() As String
        Get
            Return _unit
        End Get
    End Property

    Friend ReadOnly Property AllowNegativeValue() As Boolean
        Get
            Return Not _positive
        End Get
    End Property

    Friend Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    Friend ReadOnly Property Format() As EnumsAndHelp.PrmFormat
        Get
            Return _format
        End Get
    End Property

    Public ReadOnly Property Injection() As EnumsAndHelp.PrmInjection
        Get
            Return _injection
        End Get
    End Property

    Friend ReadOnly Property Visible() As Boolean
        Get
            Return _visible
        End Get
    End Property

#End Region

#Region "Constants"

    ' Definitons for xml nodes
    Private Const _NODE_NAME As String = "Name"
    Private Const _NODE_FIT As String = "Fit"
    Private Const _NODE_POSITIVE As String = "Positive"
    Private Const _NODE_START_VALUE As String = "StartValue"
    Private Const _NODE_ATTACH_TO As String = "AttachTo"
    Private Const _NODE_FORMAT As String = "Format"
    Private Const _NODE_UNIT As String = "Unit"
    Private Const _NODE_DESCRIPTION As String = "Description"
    Private Const _NODE_INJECTION As String = "Injection"
    Private Const _NODE_FIT_OPTIONS As String = "FitOptions"
    Private Const _NODE_FIT_OPTION As String = "FitOption"
    Private Const _NODE_VISIBLE As String = "Visible"

#End Region


#Region "Friend Methods"

    ''' <summary>
    ''' Writes the same node names the XML constructor reads, and enums as their member names, so a
    ''' saved item loads back with Enum.Parse. Injection is always written explicitly, so a reloaded
    ''' item never falls back to the name-based default.
    ''' </summary>
    Friend Sub Save(ByRef section As XmlSection)
        section.AddChildNode(_NODE_NAME, _name, XmlSectionValueNodeType.Text)
        section.AddChildNode(_NODE_FIT, _fit.ToString(), XmlSectionValueNodeType.Text)
        section.AddChildNode(_NODE_POSITIVE, _positive)
        section.AddChildNode(_NODE_START_VALUE, _startValueExpression, XmlSectionValueNodeType.Text)
        section.AddChildNode(_NODE_ATTACH_TO, _mapTo.ToString(), XmlSectionValueNodeType.Text)
        section.AddChildNode(_NODE_FORMAT, _format.ToString(), XmlSectionValueNodeType.Text)
        section.AddChildNode(_NODE_UNIT, _unit, XmlSectionValueNodeType.Text)
        section.AddChildNode(_NODE_DESCRIPTION, _description, XmlSectionValueNodeType.Text)
        section.AddChildNode(_NODE_INJECTION, _injection.ToString(), XmlSectionValueNodeType.Text)

        Dim fitOptionsRoot As New XmlSection("<FitOptions></FitOptions>")

        ' Count returns 0 when no option was ever added, which keeps GetFitOption from being
        ' called on a list that is still Nothing. An empty FitOptions element is still written.
        If (FitOptions.Count() > 0) Then
            Dim fitOption As XmlSection
            For i As Integer = 0 To FitOptions.Count - 1
                fitOption = New XmlSection("<FitOption></FitOption>")
                fitOption.AddChildNode(_NODE_FIT, FitOptions.GetFitOption(i).ToString(), XmlSectionValueNodeType.Text)
                fitOption.AddChildNode(_NODE_START_VALUE, FitOptions.GetStartValue(i), XmlSectionValueNodeType.Text)
                fitOptionsRoot.AddChildSection(fitOption)
            Next
        End If

        section.AddChildSection(fitOptionsRoot)

        section.AddChildNode(_NODE_VISIBLE, _visible)
    End Sub

    ''' <summary>
    ''' Goes through the copy constructor with the same name, so fit options are cloned as well.
    ''' </summary>
    Friend Function Clone() As TemplateParameterItem
        Return New TemplateParameterItem(Me, _name)
    End Function


#End Region


End Class

''' <summary>
''' Holds two parallel lists: entry i of _fit pairs with entry i of _startValue. Both lists stay
''' Nothing until the first AddFitOption, and Count reports 0 in that state.
''' </summary>
Public Class ParameterFitOptionsItem

#Region "Members"

    Private _fit As List(Of ParameterFit)
    Private _startValue As List(Of String)

#End Region

#Region "Friend Methods"

    ''' <summary>
    ''' Appends to both lists together, which keeps them the same length and their indices paired.
    ''' </summary>
    Friend Sub AddFitOption(ByVal fit As ParameterFit, ByVal startValue As String)
        If _fit Is Nothing Then
            _fit = New List(Of ParameterFit)
        End If
        _fit.Add(fit)
        If _startValue Is Nothing Then
            _startValue = New List(Of String)
        End If
        _startValue.Add(startValue)
    End Sub

    ''' <summary>
    ''' Returns the start value of the first pair whose fit matches; later duplicates are never
    ''' reached. For example, with pairs (Global, "10") and (Local, "20"), asking for Local returns
    ''' "20". With no match, including the case where no options exist, it throws ArgumentException.
    ''' </summary>
    Friend Function GetInitVal(ByVal fit As ParameterFit) As String
        For i As Integer = 0 To Count() - 1
            If _fit(i) = fit Then
                Return _startValue(i)
            End If
        Next
        Throw New ArgumentException()
    End Function

    ''' <summary>
    ''' Throws ArgumentOutOfRangeException for a bad index, and NullReferenceException if no option
    ''' was ever added.
    ''' </summary>
    Friend Function GetFitOption(ByVal index As Integer) As ParameterFit
        Return _fit(index)
    End Function

    Friend Function GetStartValue(ByVal index As Integer) As String
        Return _startValue(index)
    End Function

    ''' <summary>
    ''' Returns the internal list itself, not a copy, and Nothing before the first AddFitOption.
    ''' </summary>
    Friend Function GetFitOptions() As List(Of ParameterFit)
        Return _fit
    End Function

    Friend Function Count() As Integer
        If _fit Is Nothing Then
            Return 0
        End If
        Return _fit.Count
    End Function

    ''' <summary>
    ''' The new lists are built from arrays, so the clone's lists are independent of the original's.
    ''' An item with no options gives a clone whose lists are also Nothing.
    ''' </summary>
    Friend Function Clone() As ParameterFitOptionsItem
        Dim newItem As New ParameterFitOptionsItem
        If _fit Is Nothing Then Return newItem
        newItem._fit = New List(Of ParameterFit)(_fit.ToArray)
        newItem._startValue = New List(Of String)(_startValue.ToArray)

        Return newItem

    End Function

#End Region

End Class

Public Class FittedParameterItem
#Region "Members"

    Private _name As String
    Private _value As Double
    Private _stdErr As Double
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Value and standard error stay 0 until they are set after the fit.
    ''' </summary>
    Friend Sub New(ByVal prmName As String)
        ' only initialization by name of prm (used during initialization of ConcentraionfitparmeterList) value and
        ' stdErr are filled after model fit
        _name = prmName
    End Sub

    Friend Sub New(ByVal prmName As String, _
                   ByVal prmValue As Double, _
                   ByVal prmStdErr As Double)
        ' after fit initialize by values from fithas
        _name = prmName
        _value = prmValue
        _stdErr = prmStdErr
    End Sub

#End Region

#Region "Friend Properties"

    Friend ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Friend Property Value() As Double
        Get
            Return _value
        End Get
        Set(ByVal Value As Double)
            _value = Value
        End Set
    End Property

    Friend Property StandardError() As Double
        Get
            Return _stdErr
        End Get
        Set(ByVal Value As Double)
            _stdErr = Value
        End Set
    End Property

    ''' <summary>
    ''' Double division never throws. For example, value 2.5 and error 0.5 give 5, while an error of
    ''' 0 gives Infinity, or NaN when the value is also 0, as it is for an item built from a name
    ''' only.
    ''' </summary>
    Friend ReadOnly Property TValue() As Double
        Get
            Return _value / _stdErr
        End Get
    End Property

    Friend ReadOnly Property NameEqualsValue() As String
        Get
            ' Invariant culture keeps '.' as the decimal separator whatever the user's locale, so
            ' name "ka" with value 0.0015 gives "ka=0.0015".
            Return _name & "=" & _value.ToString(NumberFormatInfo.InvariantInfo)
        End Get
    End Property
#End Region

#Region "Methods"

    ' Get formatted value using significat digits
    Friend ReadOnly Property FormattedValue(ByVal format As EnumsAndHelp.PrmFormat) As String
        Get
            ' For PrmFormat.Plain, and any other format without a case, the extension returns
            ' Nothing.
            Return _value.FormatParameterValue(format)
        End Get
    End Property

    ' Get formatted standard error using significant digits
    Friend ReadOnly Property FormattedStandardError() As String
        Get
            ' The StdErr format rounds to two significant digits.
            Return _stdErr.FormatParameterValue(EnumsAndHelp.PrmFormat.StdErr)
        End Get
    End Property

    Friend ReadOnly Property FormattedTValue() As String
        Get
            ' The t-value also uses the StdErr format, so it too is shown to two significant
            ' digits.
            Return TValue.FormatParameterValue(EnumsAndHelp.PrmFormat.StdErr)
        End Get
    End Property

    Friend Function Clone() As FittedParameterItem
        Return New FittedParameterItem(_name, _value, _stdErr)
    End Function

#End Region

End Class
