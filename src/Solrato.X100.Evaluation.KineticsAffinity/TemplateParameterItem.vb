Option Strict On
Option Explicit On
Option Infer Off

Imports Solrato.XmlManagement
Imports Solrato.Math
Imports System.Collections.Generic
Imports System.Linq

''' <summary>
''' List of TemplateParameters.
''' </summary>
Public Class TemplateParameterListItem
    Implements IEnumerable

    ''' <summary>
    ''' Items keep insertion order, which is the order they are written to XML and read back.
    ''' </summary>
    Private _items As New List(Of TemplateParameterItem)

    Private Const _NODE_PARAMETERS As String = "Parameters"
    Private Const _NODE_PARAMETER As String = "Parameter"

#Region " Contructor, reading from and saving to XML "

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' This constructor is only used to deserialize a list of TemplateParameters from xml.
    ''' </summary>
    Friend Sub New(ByVal templateParametersSection As XmlSection)

        ' Open appends to the list; this constructor yields exactly the stored parameters
        ' because the list starts empty.
        Me.Open(templateParametersSection)
    End Sub

    ''' <summary>
    ''' Reads template parameters from xml section.
    ''' </summary>
    Friend Sub Open(ByVal section As XmlSection)
        Dim parametersSection As XmlSection = section.GetSection(_NODE_PARAMETERS)
        Dim paramterSection As XmlSection
        ' Every child node of the Parameters element is read as a parameter, regardless of its
        ' name.
        For Each node As Xml.XmlNode In parametersSection.GetChildNodes
            paramterSection = New XmlSection(node)
            _items.Add(New TemplateParameterItem(paramterSection))
        Next
    End Sub

    ''' <summary>
    ''' Writes template parameters to xml section.
    ''' </summary>
    Friend Sub Save(ByRef section As XmlSection)
        ' Writes a Parameters element with one Parameter child per item, the shape that Open
        ' reads back.
        Dim parametersSection As New XmlSection("<Parameters></Parameters>")
        Dim parameterSection As XmlSection
        For Each templatePrm As TemplateParameterItem In _items
            parameterSection = New XmlSection("<Parameter></Parameter>")
            templatePrm.Save(parameterSection)
            parametersSection.AddChildSection(parameterSection)
        Next
        ' Only a child is added; section itself is not replaced even though it is passed
        ' ByRef.
        section.AddChildSection(parametersSection)
    End Sub

#End Region

#Region " List Manipulation "

    ''' <summary>
    ''' Add template parameter to list
    ''' </summary>
    Public Sub Add(ByVal templateParameter As TemplateParameterItem)

        _items.Add(templateParameter)

    End Sub

    ''' <summary>
    ''' Makes a complete copy of this object.
    ''' </summary>
    Friend Function Clone() As TemplateParameterListItem

        Dim templateParametersList As New TemplateParameterListItem

        For Each prm As TemplateParameterItem In _items
            ' Each item is cloned, so edits to the copy do not reach the original items.
            templateParametersList._items.Add(prm.Clone())
        Next

        Return templateParametersList

    End Function

    ''' <summary>
    ''' Returns a specific item from list
    ''' </summary>
    Friend Function Item(ByVal index As Integer) As TemplateParameterItem

        Return _items.Item(index)

    End Function

    ''' <summary>
    ''' Returns index of specific item from list
    ''' </summary>
    Friend Function IndexOf(ByVal templateParameter As TemplateParameterItem) As Integer

        Return _items.IndexOf(templateParameter)

    End Function

    ''' <summary>
    ''' Removes template parameter from list
    ''' </summary>
    Public Sub Remove(ByVal templateParameter As TemplateParameterItem)

        ' Removes the first entry equal to templateParameter. TemplateParameterItem does not
        ' override Equals, so that means the same instance. Nothing happens when it is absent.
        _items.Remove(templateParameter)

    End Sub

    ''' <summary>
    ''' Removes template parameter from specific position in list
    ''' </summary>
    Friend Sub RemoveAt(ByVal index As Integer)

        _items.RemoveAt(index)

    End Sub

    ''' <summary>
    ''' Inserts template parameter at specific position in list
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal templateParameter As TemplateParameterItem)
        _items.Insert(index, templateParameter)
    End Sub

    ''' <summary>
    ''' Returns number of list items
    ''' </summary>
    Friend Function Count() As Integer

        Return _items.Count

    End Function

    ''' <summary>
    ''' Returns enumerator for list
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        ' This is a non-generic enumerator, so For Each loops must declare the element type.
        Return _items.GetEnumerator

    End Function

#End Region

End Class

''' <summary>
''' This class holds all template data describing a parameter. This is where the 
''' fit type (constant, global, local) and fit options are specified.
''' </summary>
Public Class TemplateParameterItem

    Private _name As String
    Private _fit As Solrato.Math.ParameterFit ' Only used with fit! Use Value.Fit when initial is used.
    Private _positive As Boolean
    Private _fitOptions As ParameterFitOptionsItem
    Private _mapTo As EnumsAndHelp.PrmMapTo ' Only used for predefined models.
    Private _startValueExpression As String
    Private _format As EnumsAndHelp.PrmFormat ' Not to be used for calculations. The format handles presentation of values.
    Private _unit As String
    Private _description As String ' Only used for user defined models.
    Private _injection As EnumsAndHelp.PrmInjection
    Private _visible As Boolean ' Only used for isoaffinity.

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

#Region " Constructors "

    ''' <summary>
    ''' Sets the non constant default values
    ''' </summary>
    Private Sub SetDefaultValues()

        ' Every constructor calls this first, so fields a constructor does not set keep these
        ' values, for example Injection Always and Visible True.
        _name = ""
        _fit = ParameterFit.Constant
        _positive = False
        _fitOptions = New ParameterFitOptionsItem
        _mapTo = EnumsAndHelp.PrmMapTo.Nada
        _startValueExpression = ""
        _format = EnumsAndHelp.PrmFormat.Unknown
        _unit = ""
        _description = ""
        _injection = EnumsAndHelp.PrmInjection.Always
        _visible = True

    End Sub

    ''' <summary>
    ''' Constructor for user defined model.
    ''' </summary>
    Public Sub New(ByVal prmName As String, ByVal prmFit As Solrato.Math.ParameterFit, ByVal positive As Boolean, ByVal prmStartValueExpression As String, ByVal prmFormat As EnumsAndHelp.PrmFormat, ByVal prmUnit As String, ByVal injection As EnumsAndHelp.PrmInjection, Optional ByVal visible As Boolean = True)

        SetDefaultValues()

        _name = prmName
        _fit = prmFit
        _positive = positive
        ' mapTo stays Nada for user defined parameters.
        _fitOptions = New ParameterFitOptionsItem
        _startValueExpression = prmStartValueExpression
        _format = prmFormat
        _unit = prmUnit
        _injection = injection
        _visible = visible

    End Sub

    ''' <summary>
    ''' Constructor for predefined model.
    ''' </summary>
    Public Sub New(ByVal prmName As String, ByVal prmFit As Solrato.Math.ParameterFit, ByVal positive As Boolean, ByVal prmMapTo As EnumsAndHelp.PrmMapTo, ByVal prmFormat As EnumsAndHelp.PrmFormat, ByVal prmUnit As String, ByVal injection As EnumsAndHelp.PrmInjection)

        SetDefaultValues()

        _name = prmName
        _fit = prmFit
        _positive = positive
        _fitOptions = New ParameterFitOptionsItem
        ' The start value expression stays "" and Visible stays True for predefined
        ' parameters.
        _mapTo = prmMapTo
        _format = prmFormat
        _unit = prmUnit
        _injection = injection

    End Sub

    ''' <summary>
    ''' Constructor for template class.
    ''' </summary>
    ''' <param name="template"> The template parameter to be used as template. </param>
    Public Sub New(ByVal template As TemplateParameterItem, ByVal prmName As String)

        SetDefaultValues()

        _name = prmName
        _fit = template._fit
        _positive = template._positive
        ' The fit options are cloned so that the new parameter does not share its lists with
        ' the template. This constructor is used for Rmax_n and by Clone.
        _fitOptions = template._fitOptions.Clone
        _mapTo = template._mapTo
        _startValueExpression = template._startValueExpression
        _format = template._format
        _unit = template._unit
        _description = template._description
        _injection = template._injection
        _visible = template.Visible

    End Sub

    ''' <summary>
    ''' Create templateparamter from stored string. Only to be used 
    ''' for deserialization from message.
    ''' </summary>
    ''' <remarks>Calculation steps will fail since all data is not 
    ''' read back.</remarks>
    Friend Sub New(ByVal stream As String)

        SetDefaultValues()

        ' Expects "name|fit|unit|format", the string written by Save(). Name and unit must not
        ' contain "|", or the fields shift. Positive, mapping, start value and fit options are
        ' not carried and keep their defaults.
        Dim streamValue() As String = stream.Split("|"c)

        _name = streamValue(0)
        ' Enum.Parse is case-sensitive and throws on an unknown or empty name.
        _fit = CType([Enum].Parse(GetType(ParameterFit), streamValue(1)), ParameterFit)
        _unit = streamValue(2)
        _format = CType([Enum].Parse(GetType(EnumsAndHelp.PrmFormat), streamValue(3)), EnumsAndHelp.PrmFormat)

    End Sub

#End Region

#Region " Reading and Saving to Xml "

    ''' <summary>
    ''' Reads data from xml section.
    ''' </summary>
    Friend Sub New(ByVal section As XmlSection)

        SetDefaultValues()

        _name = section.GetString(_NODE_NAME)

        Dim fitStr As String = section.GetString(_NODE_FIT)
        ' Fit, AttachTo and Format are required: an empty or unknown value makes Enum.Parse
        ' throw.
        _fit = CType([Enum].Parse(GetType(ParameterFit), fitStr), ParameterFit)

        _positive = section.GetBoolean(_NODE_POSITIVE)

        _startValueExpression = section.GetString(_NODE_START_VALUE)

        fitStr = section.GetString(_NODE_ATTACH_TO)
        _mapTo = CType([Enum].Parse(GetType(EnumsAndHelp.PrmMapTo), fitStr), EnumsAndHelp.PrmMapTo)

        fitStr = section.GetString(_NODE_FORMAT)
        _format = CType([Enum].Parse(GetType(EnumsAndHelp.PrmFormat), fitStr), EnumsAndHelp.PrmFormat)

        _unit = section.GetString(_NODE_UNIT)

        _description = section.GetString(_NODE_DESCRIPTION)

        fitStr = section.GetString(_NODE_INJECTION)
        ' Injection and Visible may be absent, and then default to Always and True.
        If String.IsNullOrEmpty(fitStr) Then
            _injection = EnumsAndHelp.PrmInjection.Always
        Else
            _injection = CType([Enum].Parse(GetType(EnumsAndHelp.PrmInjection), fitStr), EnumsAndHelp.PrmInjection)
        End If

        Dim fitOptionsSection As XmlSection
        ' Each FitOption node contributes a fit type and a start value, added in document
        ' order.
        For Each node As xml.XmlNode In section.GetChildNodes(_NODE_FIT_OPTIONS)
            fitOptionsSection = New XmlSection(node)
            fitStr = fitOptionsSection.GetString(_NODE_FIT)
            Dim fitType As ParameterFit = CType([Enum].Parse(GetType(ParameterFit), fitStr), ParameterFit)
            Dim initVal As String = fitOptionsSection.GetString(_NODE_START_VALUE)
            _fitOptions.AddFitOption(fitType, initVal)
        Next

        fitStr = section.GetString(_NODE_VISIBLE)
        If String.IsNullOrEmpty(fitStr) Then
            _visible = True
        Else
            _visible = section.GetBoolean(_NODE_VISIBLE)
        End If

    End Sub

    ''' <summary>
    ''' Saves data to the stream/message.
    ''' </summary>
    ''' <remarks>Calculation steps will fail since all data is not saved.</remarks>
    Friend Function Save() As String

        ' Only these four fields are kept, pipe-separated, for example
        ' "Rmax_1|Global|RU|Response".
        Return (_name & "|" & _fit.ToString & "|" & _unit & "|" & _format.ToString)

    End Function

    ''' <summary>
    ''' Writes data to xml section.
    ''' </summary>
    Friend Sub Save(ByRef section As XmlSection)

        section.AddChildNode(_NODE_NAME, _name, XmlSectionValueNodeType.Element)
        section.AddChildNode(_NODE_FIT, _fit.ToString, XmlSectionValueNodeType.Element)
        section.AddChildNode(_NODE_POSITIVE, _positive)
        section.AddChildNode(_NODE_START_VALUE, _startValueExpression, XmlSectionValueNodeType.Element)
        ' mapTo is stored under the AttachTo node.
        section.AddChildNode(_NODE_ATTACH_TO, _mapTo.ToString, XmlSectionValueNodeType.Element)
        section.AddChildNode(_NODE_FORMAT, _format.ToString, XmlSectionValueNodeType.Element)
        section.AddChildNode(_NODE_UNIT, _unit, XmlSectionValueNodeType.Element)
        section.AddChildNode(_NODE_DESCRIPTION, _description, XmlSectionValueNodeType.Element)
        section.AddChildNode(_NODE_INJECTION, _injection.ToString, XmlSectionValueNodeType.Element)

        ' The FitOptions element is written even when empty, so it is always present when
        ' reading.
        Dim fitOptionsSection As XmlSection = New XmlSection("<FitOptions></FitOptions>")
        Dim fitOptionSection As XmlSection
        If _fitOptions.Count > 0 Then
            For fitOption As Integer = 0 To _fitOptions.Count - 1
                fitOptionSection = New XmlSection("<FitOption></FitOption>")
                fitOptionSection.AddChildNode(_NODE_FIT, _fitOptions.GetFitOption(fitOption).ToString, XmlSectionValueNodeType.Element)
                fitOptionSection.AddChildNode(_NODE_START_VALUE, _fitOptions.GetStartValue(fitOption), XmlSectionValueNodeType.Element)
                fitOptionsSection.AddChildSection(fitOptionSection)
            Next
        End If
        section.AddChildSection(fitOptionsSection)

        ' Visible is written last; files without it are read as True.
        section.AddChildNode(_NODE_VISIBLE, _visible)
    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Friend Property Fit() As Solrato.Math.ParameterFit
        Get
            Return _fit
        End Get
        Set(ByVal value As Solrato.Math.ParameterFit)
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

    Friend ReadOnly Property MapToAsString() As String
        Get
            Return EnumsAndHelp.MapToToString(_mapTo)
        End Get
    End Property

    Public ReadOnly Property IsGlobal() As Boolean
        Get
            Return (_fit = ParameterFit.Global)
        End Get
    End Property

    Friend ReadOnly Property IsLocal() As Boolean
        Get
            Return (_fit = ParameterFit.Local)
        End Get
    End Property

    Friend ReadOnly Property IsConstant() As Boolean
        Get
            Return (_fit = ParameterFit.Constant)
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

    ''' <summary>
    ''' Inverse of IsPositive.
    ''' </summary>
    Friend ReadOnly Property AllowNegativeValue() As Boolean
        Get
            Return (Not _positive)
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

#Region " Clone "

    ''' <summary>
    ''' Makes a complete copy of this object.
    ''' </summary>
    Friend Function Clone() As TemplateParameterItem
        ' Copies through the template constructor, keeping the same name.
        Return New TemplateParameterItem(Me, _name)
    End Function

#End Region

#Region " Set/Get Templeate Options "

    Friend Sub SetInjectionProperty(ByVal newInjectionProperty As EnumsAndHelp.PrmInjection)

        _injection = newInjectionProperty

    End Sub

#End Region

End Class

''' <summary>
''' Class holding fit type (local, global, constant) and corresponding start value.
''' </summary>
Public Class ParameterFitOptionsItem

    ''' <summary>
    ''' Parallel lists: index i of _fit pairs with index i of _startValue. Both stay Nothing
    ''' until the first AddFitOption and again after Clear.
    ''' </summary>
    Private _fit As List(Of Solrato.Math.ParameterFit)
    Private _startValue As List(Of String)

#Region " Constructor "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Clears all list items.
    ''' </summary>
    Friend Sub Clear()

        _fit = Nothing
        _startValue = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Adds fit option - fit type and initial value.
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
    ''' Returns initial value for specific fit type.
    ''' </summary>
    ''' <remarks>Throws exception if fit option can't be found.</remarks>
    Friend Function GetInitVal(ByVal fit As ParameterFit) As String

        ' If a fit type was added twice, the start value of the first matching entry is
        ' returned.
        For i As Integer = 0 To _fit.Count - 1

            If _fit(i) = fit Then
                Return _startValue(i)
            End If

        Next

        ' ArgumentException when the fit type has no entry.
        Throw New ArgumentException()

    End Function

    ''' <summary>
    ''' Returns fit options.
    ''' </summary>
    Friend Function GetFitOption(ByVal index As Integer) As ParameterFit

        Return _fit(index)

    End Function

    ''' <summary>
    ''' Returns start value.
    ''' </summary>
    Friend Function GetStartValue(ByVal index As Integer) As String

        Return _startValue(index)

    End Function

    ''' <summary>
    ''' Returns fit options.
    ''' </summary>
    Friend Function GetFitOptions() As List(Of ParameterFit)

        ' Returns the internal list itself, or Nothing when no option was added; changes to it
        ' affect this object.
        Return _fit

    End Function

   
    ''' <summary>
    ''' Returns number of fit options.
    ''' </summary>
    Friend Function Count() As Integer

        ' Nothing counts as zero options.
        If _fit Is Nothing Then
            Return 0
        Else
            Return _fit.Count
        End If

    End Function

    ''' <summary>
    ''' This function returns copy of the data in the instance.
    ''' </summary>
    ''' <returns>A copy of this object.</returns>
    Friend Function Clone() As ParameterFitOptionsItem

        Dim thisCopy As ParameterFitOptionsItem = New ParameterFitOptionsItem

        If _fit Is Nothing Then
            Return thisCopy
        Else

            ' New lists, so adding to the copy leaves this object unchanged; the elements are
            ' enum values and strings.
            thisCopy._fit = New List(Of ParameterFit)(_fit.ToArray())
            thisCopy._startValue = New List(Of String)(_startValue.ToArray())
            Return thisCopy

        End If
    End Function

End Class

''' <summary>
''' All fitted data is stored in this class. Std Err is stored on absolute format.
''' </summary>
Public Class FittedParameterItem

    Private _name As String
    Private _value As Double
    Private _stdErr As Double
#Region " Constructors "

    ''' <summary>
    ''' Initializes object, to be used before parameter is fitted.
    ''' </summary>
    Friend Sub New(ByVal prmName As String)

        _name = prmName

    End Sub

    ''' <summary>
    ''' Initializes object, used when fitted values is to be assigned directly.
    ''' </summary>
    Friend Sub New(ByVal prmName As String, ByVal prmValue As Double, ByVal prmStdErr As Double)

        _name = prmName
        _value = prmValue
        _stdErr = prmStdErr

    End Sub

#End Region

#Region " Properties "

    Friend ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' The u-value search in ModelKineticsPreDefined scales and restores this value in place.
    ''' </summary>
    Friend Property Value() As Double
        Get
            Return _value
        End Get
        Set(ByVal value As Double)
            _value = value
        End Set
    End Property
    Friend Property StandardError() As Double
        Get
            Return _stdErr
        End Get
        Set(ByVal value As Double)
            _stdErr = value
        End Set
    End Property

    Friend ReadOnly Property TValue() As Double
        Get
            ' Example: a value of 2.0 and a standard error of 0.5 give 4. A standard error of
            ' 0 gives an infinite or NaN result rather than an exception.
            Return _value / _stdErr
        End Get
    End Property

    Friend ReadOnly Property NameEqualsValue() As String
        Get
            ' Invariant culture keeps "." as the decimal separator, for example "Rmax_1=12.5",
            ' whatever the user's locale.
            Return _name & "=" & _value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
        End Get
    End Property

    ''' <summary>
    ''' Different formats for the value.
    ''' </summary>
    Default Friend ReadOnly Property FormattedValue(ByVal format As EnumsAndHelp.PrmFormat) As String
        Get
            Return FormatParameterValue.FormatValue(_value, format)
        End Get
    End Property

    Friend ReadOnly Property FormattedStandardError() As String
        Get
            Return FormatParameterValue.FormatValue(_stdErr, EnumsAndHelp.PrmFormat.StdErr)
        End Get
    End Property

    Friend ReadOnly Property FormattedTValue() As String
        Get
            ' The t value uses the StdErr format, like the standard error.
            Return FormatParameterValue.FormatValue(TValue, EnumsAndHelp.PrmFormat.StdErr)
        End Get
    End Property

#End Region

#Region " Clone "

    ''' <summary>
    ''' Makes a complete copy of this object.
    ''' </summary>
    Friend Function Clone() As FittedParameterItem

        Return New FittedParameterItem(_name, _value, _stdErr)

    End Function

#End Region

End Class
