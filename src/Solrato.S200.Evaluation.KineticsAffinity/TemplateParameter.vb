Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp
Imports Solrato.Math
Imports System.Xml

''' <summary>
''' Holds the properties of one model parameter template. NOTICE: After construction or New this
''' class is not in a valid state! A call to Open is a prerequisite.
''' </summary>
Public Class TemplateParameterListItem
  Implements IEnumerable(Of TemplateParameterItem)

  ''' <summary>
  ''' Items are kept in order, and Save writes them in that order.
  ''' </summary>
  Private _items As List(Of TemplateParameterItem)
  Private Const _NODE_PARAMETERS As String = "Parameters"
  Private Const _NODE_PARAMETERS_TEMPLATE As String = "ParametersTemplate"
  Private Const _NODE_PARAMETER As String = "Parameter"

  ''' <summary>
  ''' Constructs empty list of parameter templates
  ''' </summary>
  Friend Sub New()

    _items = New List(Of TemplateParameterItem)

  End Sub

  Friend Sub New(ByVal templateParametersSection As XmlSection)

    _items = New List(Of TemplateParameterItem)
    Open(templateParametersSection)

  End Sub

  ''' <summary>
  ''' Loads parameter template information from supplied section 
  ''' </summary>
  ''' <param name="section">Section that contains one template parameter information</param>
  Friend Sub Open(ByVal section As XmlSection)

    ' Replaces any earlier content rather than appending to it.
    _items = New List(Of TemplateParameterItem)
    Dim sc As XmlSection = section.GetSection(_NODE_PARAMETERS)
    If sc IsNot Nothing Then
      Dim sc1 As XmlSection
      For Each XmlNode As XmlNode In sc.GetChildNodes
        sc1 = Util.CreateSection(XmlNode)
        If XmlNode.Name = _NODE_PARAMETER Then
          _items.Add(New TemplateParameterItem(sc1))
        Else ' backwards compatibility
          _items.Add(New TemplateParameterItem(True, sc1))
        End If
      Next
    Else
      If section.ContainsSetting(_NODE_PARAMETERS_TEMPLATE) Then ' Ver 4.1 or lower
        sc = section.GetSection(_NODE_PARAMETERS_TEMPLATE)
      Else ' Ver 3.0 or lower
        sc = section
      End If
      Dim cnt As Integer = 0
      Dim sc2 As XmlSection
      ' Reads Parameter0, Parameter1, ... and stops at the first missing index, so a gap drops
      ' every later entry.
      Do
        sc2 = sc.GetSection(_NODE_PARAMETER & CStr(cnt))
        If sc2 Is Nothing Then Exit Do
        _items.Add(New TemplateParameterItem(True, sc2))
        cnt = cnt + 1
      Loop
    End If

  End Sub

  ''' <summary>
  ''' Always writes the newest layout: one Parameters node with Parameter children, which Open reads
  ''' back through the XmlSection constructor.
  ''' </summary>
  Friend Sub Save(ByRef section As XmlSection)
    Dim doc As XmlDocument = section.Document
    Dim sc As XmlSection = Util.CreateSection(_NODE_PARAMETERS, doc)
    For Each item As TemplateParameterItem In _items
      Dim sc1 As XmlSection = Util.CreateSection(_NODE_PARAMETER, doc)
      item.Save(sc1)
      sc.AddChildSection(sc1)
    Next
    section.AddChildSection(sc)
  End Sub

  ''' <summary>
  ''' No check for Nothing or duplicates; the TemplateParameterItemComparer is where the
  ''' name-and-unit rule is applied.
  ''' </summary>
  Public Sub Add(ByVal templateParameter As TemplateParameterItem)
    _items.Add(templateParameter)
  End Sub

  ''' <summary>
  ''' Deep copy: each item is cloned, so changing the copy leaves this list untouched.
  ''' </summary>
  Friend Function Clone() As TemplateParameterListItem
    Dim templateParameterListClone As TemplateParameterListItem = New TemplateParameterListItem()
    For Each Item As TemplateParameterItem In _items
      templateParameterListClone._items.Add(Item.Clone)
    Next
    Return templateParameterListClone
  End Function

  ''' <summary>
  ''' Throws ArgumentOutOfRangeException outside 0 to Count - 1.
  ''' </summary>
  Friend Function Item(ByVal index As Integer) As TemplateParameterItem
    Return _items(index)
  End Function

  ''' <summary>
  ''' Returns -1 when absent; matching is by reference because TemplateParameterItem does not
  ''' override Equals.
  ''' </summary>
  Friend Function IndexOf(ByVal templateParameter As TemplateParameterItem) As Integer
    Return _items.IndexOf(templateParameter)
  End Function

  ''' <summary>
  ''' Removes by reference; an equal-looking item that is another instance is not removed.
  ''' </summary>
  Public Sub Remove(ByVal templateParameter As TemplateParameterItem)
    _items.Remove(templateParameter)
  End Sub

  Friend Sub RemoveAt(ByVal index As Integer)
    _items.RemoveAt(index)
  End Sub

  Public Sub Insert(ByVal index As Integer, ByVal templateParameter As TemplateParameterItem)
    _items.Insert(index, templateParameter)
  End Sub

  Friend Function Count() As Integer
    Return _items.Count
  End Function

  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    Return CType(_items.GetEnumerator, System.Collections.IEnumerator)
  End Function

  Public Function GetEnumerator1() As IEnumerator(Of TemplateParameterItem) Implements System.Collections.Generic.IEnumerable(Of TemplateParameterItem).GetEnumerator
    Return CType(_items.GetEnumerator, IEnumerator(Of TemplateParameterItem))
  End Function

  Public Sub Clear()
    _items.Clear()
  End Sub

End Class

''' <summary>
''' Contains information about a parameter in a model that have to be set before calculation
''' </summary>
Public Class TemplateParameterItem

  ''' <summary>
  ''' Parameter name
  ''' </summary>
  Private _name As String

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
  ''' <summary>
  ''' Bit 4 of the old Fit integer; the lower bits hold the fit mode.
  ''' </summary>
  Private Const _BM_PRM_POSITIVE As Short = 16


  ''' <summary>
  ''' Sets default values to class private variables
  ''' </summary>
  Private Sub SetDefaultValues()

    ' Every constructor calls this first, so fields a constructor does not set keep these values.
    _name = ""
    _fit = ParameterFit.Local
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
  ''' Loads parameter information to this class
  ''' </summary>
  ''' <param name="prmName">Parameter name</param>
  ''' <param name="prmFit">Parameter fit mode</param>
  ''' <param name="positive">If parameter must be positive or not</param>
  ''' <param name="prmStartValueExpression">Parameter value</param>
  ''' <param name="prmFormat">Parameter format</param>
  ''' <param name="prmUnit">Parameter unit</param>
  ''' <param name="injection">Specifies whether value is changed for each cycle or not</param>
  Public Sub New(ByVal prmName As String, ByVal prmFit As ParameterFit, ByVal positive As Boolean, _
            ByVal prmStartValueExpression As String, ByVal prmFormat As PrmFormat, ByVal prmUnit As String, ByVal injection As PrmInjection, Optional ByVal visible As Boolean = True)

    ' MapTo stays Nada and Description stays empty.
    SetDefaultValues()
    _name = prmName
    _fit = prmFit
    _positive = positive
    _fitOptions = New ParameterFitOptionsItem()
    _startValueExpression = prmStartValueExpression
    _format = prmFormat
    _unit = prmUnit
    _injection = injection
    _visible = visible
  End Sub

  ''' <summary>
  ''' Loads parameter information to this class
  ''' </summary>
  ''' <param name="prmName">Parameter name</param>
  ''' <param name="prmFit">Parameter fit mode</param>
  ''' <param name="positive">If parameter must be positive or not</param>
    ''' <param name="prmMapTo">Parameter type (fitted/assay)</param>
  ''' <param name="prmFormat">Parameter format</param>
  ''' <param name="prmUnit">Parameter unit</param>
  ''' <param name="injection">Specifies whether value is changed for each cycle or not</param>
  Public Sub New(ByVal prmName As String, ByVal prmFit As ParameterFit, ByVal positive As Boolean, _
             ByVal prmMapTo As PrmMapTo, ByVal prmFormat As PrmFormat, ByVal prmUnit As String, ByVal injection As PrmInjection)

    ' StartValueExpression stays empty and Visible stays True.
    SetDefaultValues()
    _name = prmName
    _fit = prmFit
    _positive = positive
    _fitOptions = New ParameterFitOptionsItem()
    _mapTo = prmMapTo
    _format = prmFormat
    _unit = prmUnit
    _injection = injection

  End Sub

  ''' <summary>
  ''' Copies all settings of template under a new name; the fit options are cloned, so editing them
  ''' does not change the template.
  ''' </summary>
  Public Sub New(ByVal template As TemplateParameterItem, ByVal prmName As String)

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

  ''' <summary>
  ''' Loads parameter information from a string of the form name|fit|unit|format
  ''' </summary>
  ''' <param name="stream">Parameter information separated by |</param>
  Friend Sub New(ByVal stream As String)

    SetDefaultValues()
    ' Needs at least four fields, otherwise IndexOutOfRangeException; a | inside the name or unit
    ' shifts the fields.
    Dim parts() As String = stream.Split("|"c)
    _name = parts(0)
    ' Enum.Parse throws ArgumentException for an unknown name.
    _fit = CType(System.Enum.Parse(GetType(ParameterFit), parts(1)), ParameterFit)
    _unit = parts(2)
    ' Positive, start value, MapTo, injection and fit options are not part of this text and keep
    ' their defaults.
    _format = CType(System.Enum.Parse(GetType(PrmFormat), parts(3)), PrmFormat)

  End Sub

  ''' <summary>
  ''' Loads parameter information from supplied section
  ''' </summary>
  ''' <param name="section">Section that contains one template parameter information</param>
  Friend Sub New(ByVal section As XmlSection)

    SetDefaultValues()
    _name = section.GetString(_NODE_NAME)
    Dim value As String = section.GetString(_NODE_FIT)
    _fit = CType(System.Enum.Parse(GetType(ParameterFit), value), ParameterFit)
    _positive = section.GetBoolean(_NODE_POSITIVE)
    _startValueExpression = section.GetString(_NODE_START_VALUE)
    value = section.GetString(_NODE_ATTACH_TO)
    _mapTo = CType(System.Enum.Parse(GetType(PrmMapTo), value), PrmMapTo)
    value = section.GetString(_NODE_FORMAT)
    _format = CType(System.Enum.Parse(GetType(PrmFormat), value), PrmFormat)
    _unit = section.GetString(_NODE_UNIT)
    _description = section.GetString(_NODE_DESCRIPTION)
    value = section.GetString(_NODE_INJECTION)
    ' Empty or Nothing means Always, so sections without this node still load.
    If String.IsNullOrEmpty(value) Then
      _injection = EnumsAndHelp.PrmInjection.Always
    Else
      _injection = CType(System.Enum.Parse(GetType(PrmInjection), value), PrmInjection)
    End If
    ' Each FitOption child gives one fit mode and start value pair, added in document order.
    For Each node As XmlNode In section.GetChildNodes(_NODE_FIT_OPTIONS)
      Dim fitOptionSection As XmlSection = Util.CreateSection(node)
      value = fitOptionSection.GetString(_NODE_FIT)
      Dim fitOption As ParameterFit = CType(System.Enum.Parse(GetType(ParameterFit), value), ParameterFit)
      Dim startValue As String = fitOptionSection.GetString(_NODE_START_VALUE)
      _fitOptions.AddFitOption(fitOption, startValue)
    Next
    value = section.GetString(_NODE_VISIBLE)
    ' Empty or Nothing means visible, so sections written without this node still load.
    If String.IsNullOrEmpty(value) Then
      _visible = True
    Else
      _visible = section.GetBoolean(_NODE_VISIBLE)
    End If

  End Sub

  ''' <summary>
  ''' Loads parameter information stored in the old format
  ''' </summary>
  ''' <param name="OldVersion">Marks the old format</param>
  ''' <param name="section">Section that contains one template parameter information</param>
  Friend Sub New(ByVal OldVersion As Boolean, ByVal section As XmlSection)

    SetDefaultValues()
    _name = section.GetString(_NODE_NAME)
    Dim mapToText As String
    Dim text As String
    Dim fitValue As Integer = section.GetInteger(_NODE_FIT)
    ' Example: a stored value of 18 leaves 2 after removing bit 16, giving Global_ and Positive
    ' True. A remainder other than 0, 1 or 2 keeps the default Local.
    Select Case fitValue And Not _BM_PRM_POSITIVE
      Case 0
        _fit = ParameterFit.Constant
      Case 1
        _fit = ParameterFit.Local
      Case 2
        _fit = ParameterFit.Global_
    End Select
    _positive = (fitValue And _BM_PRM_POSITIVE) > 0
    _startValueExpression = section.GetString(_NODE_START_VALUE)
    ' Must follow the Select, because Fit is read here to record the single fit option.
    _fitOptions.AddFitOption(Fit, _startValueExpression)
    mapToText = section.GetString(_NODE_ATTACH_TO)
    _mapTo = CType(System.Enum.Parse(GetType(PrmMapTo), mapToText), PrmMapTo)
    text = section.GetString(_NODE_FORMAT)
    If text IsNot Nothing Then
      _format = CType(System.Enum.Parse(GetType(PrmFormat), text), PrmFormat)
    End If
    text = section.GetString(_NODE_UNIT)
    If text IsNot Nothing Then
      _unit = text
    End If
    text = section.GetString(_NODE_DESCRIPTION)
    If text IsNot Nothing Then
      _description = text
    End If

  End Sub

  ''' <summary>
  ''' Returns parameter information as name|fit|unit|format
  ''' </summary>
  Friend Function Save() As String
    ' Same field order as the String constructor reads, so the two round-trip unless the name or
    ' unit contains |.
    Return _name & "|" & _fit.ToString() & "|" & _unit & "|" & _format.ToString()
  End Function

  ''' <summary>
  ''' Saves parameter information to supplied section
  ''' </summary>
  ''' <param name="section">Section to add the parameter information to</param>
  Friend Sub Save(ByRef section As XmlSection)
    Dim doc As XmlDocument = section.Document
    section.AddChildNode(_NODE_NAME, _name, XmlSectionValueNodeType.CData)
    section.AddChildNode(_NODE_FIT, _fit.ToString(), XmlSectionValueNodeType.CData)
    section.AddChildNode(_NODE_POSITIVE, _positive)
    section.AddChildNode(_NODE_START_VALUE, _startValueExpression, XmlSectionValueNodeType.CData)
    section.AddChildNode(_NODE_ATTACH_TO, _mapTo.ToString(), XmlSectionValueNodeType.CData)
    section.AddChildNode(_NODE_FORMAT, _format.ToString(), XmlSectionValueNodeType.CData)
    section.AddChildNode(_NODE_UNIT, _unit, XmlSectionValueNodeType.CData)
    section.AddChildNode(_NODE_DESCRIPTION, _description, XmlSectionValueNodeType.CData)
    section.AddChildNode(_NODE_INJECTION, _injection.ToString(), XmlSectionValueNodeType.CData)
    ' The FitOptions node is written even when empty, so the loader always finds it.
    Dim fitOptionsSection As XmlSection = Util.CreateSection(_NODE_FIT_OPTIONS, doc)
    If FitOptions.Count() > 0 Then
      Dim fitOptionSection As XmlSection
      For index As Integer = 0 To FitOptions.Count() - 1
        fitOptionSection = Util.CreateSection(_NODE_FIT_OPTION, doc)
        fitOptionSection.AddChildNode(_NODE_FIT, FitOptions.GetFitOption(index).ToString(), XmlSectionValueNodeType.CData)
        fitOptionSection.AddChildNode(_NODE_START_VALUE, FitOptions.GetStartValue(index), XmlSectionValueNodeType.CData)
        fitOptionsSection.AddChildSection(fitOptionSection)
      Next
    End If
    section.AddChildSection(fitOptionsSection)
    section.AddChildNode(_NODE_VISIBLE, _visible)
  End Sub

  ''' <summary>
  ''' Gets parameter name
  ''' </summary>
  Public ReadOnly Property Name() As String
    Get
      Return _name
    End Get
  End Property

  ''' <summary>
  ''' Gets parameter name with unit
  ''' </summary>
  Public ReadOnly Property NameAndUnit() As String
    Get

      If String.IsNullOrEmpty(_unit) = False Then
        ' Example: name "k" and unit "1/s" give "k (1/s)"; an empty unit gives just "k".
        Return String.Format("{0} ({1})", _name, _unit)
      Else
        Return _name
      End If

    End Get

  End Property

  ''' <summary>
  ''' Parameter fit mode
  ''' </summary>
  Private _fit As ParameterFit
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

  Private _mapTo As EnumsAndHelp.PrmMapTo
    Friend ReadOnly Property MapTo() As EnumsAndHelp.PrmMapTo
        Get
            Return _mapTo
        End Get
    End Property

    Friend ReadOnly Property MapToAsString() As String
        Get
      Return MapToToString(_mapTo)
        End Get
    End Property

    Public ReadOnly Property IsGlobal() As Boolean
        Get
            Return _fit = ParameterFit.Global_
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

    ''' <summary>
    ''' If parameter must be positive
    ''' </summary>
    Private _positive As Boolean
    ''' <summary>
    ''' If parameter must be positive
    ''' </summary>
    Friend ReadOnly Property IsPositive() As Boolean
        Get
            Return _positive
        End Get
    End Property

    ''' <summary>
    ''' Options about parameter start values
    ''' </summary>
    Private _fitOptions As ParameterFitOptionsItem
    Public ReadOnly Property FitOptions() As ParameterFitOptionsItem
        Get
            Return _fitOptions
        End Get
    End Property

    ''' <summary>
    ''' Parameter start value expression
    ''' </summary>
    Private _startValueExpression As String
    ''' <summary>
    ''' Parameter start value expression
    ''' </summary>
    Friend Property StartValueExpression() As String
        Get
            Return _startValueExpression
        End Get
        Set(ByVal value As String)
            _startValueExpression = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter unit
    ''' </summary>
    Private _unit As String
    ''' <summary>
    ''' Parameter unit
    ''' </summary>
    Public ReadOnly Property Unit() As String
        Get
            Return _unit
        End Get
    End Property

    Friend ReadOnly Property AllowNegativeValue() As Boolean
        Get
            Return Not _positive
        End Get
    End Property

    ''' <summary>
    ''' Parameter description
    ''' </summary>
    Private _description As String
    ''' <summary>
    ''' Parameter description
    ''' </summary>
    Friend Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter format
    ''' </summary>
    Private _format As EnumsAndHelp.PrmFormat
    Friend ReadOnly Property [Format]() As EnumsAndHelp.PrmFormat
        Get
            Return _format
        End Get
    End Property

    Private _injection As EnumsAndHelp.PrmInjection
    Public ReadOnly Property Injection() As EnumsAndHelp.PrmInjection
        Get
            Return _injection
        End Get
    End Property

    Private _visible As Boolean
    Friend ReadOnly Property Visible() As Boolean
        Get
            Return _visible
        End Get
    End Property

    ''' <summary>
    ''' Creates a copy of this object
    ''' </summary>
    ''' <returns>A copy of this object</returns>
    Friend Function Clone() As TemplateParameterItem

        ' Goes through the copy constructor, so fit options are deep-copied as well.
        Return New TemplateParameterItem(Me, _name)

    End Function

    Friend Sub SetInjectionProperty(ByVal newInjectionProperty As PrmInjection)
        _injection = newInjectionProperty
    End Sub

End Class


''' <summary>
''' Two templates are equal when their NameAndUnit texts match exactly and case-sensitively; neither
''' argument may be Nothing.
''' </summary>
Public Class TemplateParameterItemComparer
  Implements IEqualityComparer(Of TemplateParameterItem)

  Public Overloads Function Equals(ByVal x As TemplateParameterItem, ByVal y As TemplateParameterItem) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of TemplateParameterItem).Equals
    ' The reason we are using NameAndUnit is that when running the screening setup a name and unit pair must be 
    ' unique when it comes to adding and removing parameters. Therefore to maintain system homogeneity we are going to
    ' use the same approach when comparing the actual templates against themselves.
    Return String.Equals(x.NameAndUnit, y.NameAndUnit, StringComparison.Ordinal)
  End Function

  Public Overloads Function GetHashCode(ByVal obj As TemplateParameterItem) As Integer Implements System.Collections.Generic.IEqualityComparer(Of TemplateParameterItem).GetHashCode
    ' Hashes the same text Equals compares, so equal items always share a hash.
    Return obj.NameAndUnit.GetHashCode
  End Function
End Class

''' <summary>
''' Two parallel lists: the fit mode at index i pairs with the start value at index i.
''' </summary>
Public Class ParameterFitOptionsItem

  Private _fit As List(Of ParameterFit)
  Private _startValue As List(Of String)

  ''' <summary>
  ''' After this Count returns 0, and the index and lookup methods throw until an option is added
  ''' again.
  ''' </summary>
  Friend Sub Clear()
    _fit = Nothing
    _startValue = Nothing

  End Sub

  ''' <summary>
  ''' Adds to both lists together so they always keep the same length.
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
  ''' The first entry with a matching fit mode wins; no match throws ArgumentException.
  ''' </summary>
  Friend Function GetInitVal(ByVal fit As ParameterFit) As String
    Dim index As Integer
    For index = 0 To _fit.Count - 1
      If _fit.Item(index) = fit Then
        Return _startValue.Item(index)
      End If
    Next index
    Throw New ArgumentException
  End Function

  Friend Function GetFitOption(ByVal index As Integer) As ParameterFit
    Return _fit.Item(index)
  End Function

  Friend Function GetStartValue(ByVal index As Integer) As String
    Return _startValue.Item(index)
  End Function

  ''' <summary>
  ''' Returns the internal list itself, or Nothing when no option was added; adding to it without a
  ''' start value breaks the pairing.
  ''' </summary>
  Friend Function GetFitOptions() As List(Of ParameterFit)
    Return _fit

  End Function

  Friend Function Count() As Integer
    If _fit Is Nothing Then
      Return 0
    Else
      Return _fit.Count()
    End If
  End Function

  ''' <summary>
  ''' New lists are built, so the clone and this object can change independently.
  ''' </summary>
  Friend Function Clone() As ParameterFitOptionsItem
    Dim item As ParameterFitOptionsItem = New ParameterFitOptionsItem()
    If _fit Is Nothing Then
      Return item
    End If
    item._fit = New List(Of ParameterFit)(_fit.ToArray())
    item._startValue = New List(Of String)(_startValue.ToArray())
    Return item
  End Function

End Class
