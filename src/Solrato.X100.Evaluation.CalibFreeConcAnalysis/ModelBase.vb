' Defines the abstract base for concentration-fit models, a collection that finds concrete model
' types in nearby assemblies, and the items that create them. ModelBase holds a model's
' expression, its parameter template and its fitted parameters, keyed by series, cycle and
' parameter name. Subclasses supply the curve-set, prepare, fit and display steps. State is
' persisted either through Open/Save or through the method-level OpenFromMethod/SaveToMethod pair,
' which use different section layouts. ModelCreatorCollection scans the program directory once
' when it is constructed and keeps one sorted ModelCreatorItem per accepted type, and callers then
' ask it for fresh model instances by display name or class name.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Framework
Imports Solrato.Math
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.XmlManagement

''' <summary>
''' This is the base class for all models
''' </summary>
Public MustInherit Class ModelBase

#Region " Variables "

  Protected _modelName As String
  Protected _modelDescription As String
  Protected _model As String ' Example: Rmax * (1-exp(-k1 * C))
  Protected _variable As String
  Protected _modelType As ModelType
  Protected _parametersTemplate As New TemplateParameterListItem
  Protected _parametersTemplateDefault As New TemplateParameterListItem
  ''' <summary>
  ''' Fitted results keyed by strings built with ParameterKey, such as "0:Cycle1:Rmax". The comparer
  ''' makes every lookup, Add and duplicate check ignore case.
  ''' </summary>
  Protected _parameters As New Dictionary(Of String, FittedParameterItem)(StringComparer.InvariantCultureIgnoreCase)
  ''' <summary>
  ''' Stays NaN from the constructor until Open loads a stored value or a subclass sets it after
  ''' fitting.
  ''' </summary>
  Protected _chi2 As Double
  Protected _fitStatus As EnumsAndHelp.FitResultStatus
  Protected _curveSet As CurveSetItem
  ''' <summary>
  ''' Zero-based here; ToString shows it one-based.
  ''' </summary>
  Protected _index As Integer
  Protected _fitDescription As String = ""

  Private _onlyWithPlusPackage As Boolean

#End Region 'Variables

#Region " Constructor "

  ''' <summary>
  ''' NaN marks "no fit yet". The Chi2 property only maps negative values to "N/A", so NaN is
  ''' returned as the text CStr gives for NaN.
  ''' </summary>
  Protected Sub New()
    _chi2 = Double.NaN
  End Sub

#End Region 'Constructor

#Region " Methods "

#Region " Abstracts "

  Protected Friend MustOverride Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
  Friend MustOverride Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As Form, ByRef message As String) As Boolean
  Protected Friend MustOverride Function Fit(ByVal fitControl As ConcentrationFitControl, ByVal seriesIndex As Integer, ByVal fitIndex As Integer, ByRef message As String, ByVal silent As Boolean) As Boolean
  Protected Friend MustOverride Sub DisplayInChart(ByVal fitControl As ConcentrationFitControl, ByVal seriesIndex As Integer)
  Protected Friend MustOverride Sub DisplayInGrid(ByVal fitControl As ConcentrationFitControl, ByVal seriesIndex As Integer)
  ''' <summary>
  ''' Implementations can create their own instance and pass it to the protected Clone(ModelBase)
  ''' overload to copy the shared state.
  ''' </summary>
  Protected Friend MustOverride Function Clone() As ModelBase
  Friend MustOverride Function IsPreDefined() As Boolean

#End Region 'Abstracts

#End Region 'Methods

#Region " Properties "

  Public ReadOnly Property Model() As String
    Get
      Return _model
    End Get
  End Property

  Public ReadOnly Property ModelName() As String
    Get
      Return _modelName
    End Get
  End Property

  Friend ReadOnly Property ModelDescription() As String
    Get
      Return _modelDescription
    End Get
  End Property

  Public Property FitStatus() As EnumsAndHelp.FitResultStatus
    Get
      Return _fitStatus
    End Get
    Set(ByVal Value As EnumsAndHelp.FitResultStatus)
      _fitStatus = Value
    End Set
  End Property

  ''' <summary>
  ''' Returned as text, not a number. Any negative value reads "N/A", and any other value goes
  ''' through CStr, which uses the current culture's number format.
  ''' </summary>
  Public ReadOnly Property Chi2() As String
    Get
      If _chi2 < 0 Then
        Return "N/A"
      End If
      Return CStr(_chi2)
    End Get
  End Property

  Public ReadOnly Property OnlyWithPlusPackage() As Boolean
    Get
      Return _onlyWithPlusPackage
    End Get
  End Property

  Public Property Index() As Integer
    Get
      Return _index
    End Get
    Set(ByVal Value As Integer)
      _index = Value
    End Set
  End Property

  Public Property FitDescription() As String
    Get
      ' Nothing is reported as an empty string, so callers never receive Nothing.
      If _fitDescription Is Nothing Then
        Return ""
      Else
        Return _fitDescription
      End If
    End Get
    Set(ByVal Value As String)
      _fitDescription = Value
    End Set
  End Property

  ''' <summary>
  ''' Example: with index 2, name "M" and description "d" this gives "3.  M - d". With a Nothing or
  ''' empty description it gives "3.  M", without the dash.
  ''' </summary>
  Public Overrides Function ToString() As String
    If _fitDescription Is Nothing Then
      Return CStr(_index + 1) & ".  " & _modelName
    ElseIf _fitDescription = "" Then
      Return CStr(_index + 1) & ".  " & _modelName
    End If
    Return CStr(_index + 1) & ".  " & _modelName & " - " & _fitDescription
  End Function

  Public Property CurveSet() As CurveSetItem
    Get
      Return _curveSet
    End Get
    Set(ByVal Value As CurveSetItem)
      _curveSet = Value
    End Set
  End Property

  Public Overridable ReadOnly Property ParametersTemplate() As TemplateParameterListItem
    Get
      Return _parametersTemplate
    End Get
  End Property

  Public Overridable ReadOnly Property ParametersTemplateDefault() As TemplateParameterListItem
    Get
      Return _parametersTemplateDefault
    End Get
  End Property


#End Region 'Properties

#Region " Internal Methods "

  ''' <summary>
  ''' Simply the opposite of the subclass's IsPreDefined answer; OpenFromMethod uses it to decide
  ''' whether to read the expression.
  ''' </summary>
  Friend Function IsUserDefined() As Boolean
    Return Not (IsPreDefined())
  End Function

  Friend Function GetParameterNames() As String()
    ' The array is sized from Count and filled in enumeration order, so the names come out in
    ' template order.
    Dim listOfNames(_parametersTemplate.Count - 1) As String
    Dim i As Integer = 0

    ' Get all parameter names.
    For Each parameter As TemplateParameterItem In _parametersTemplate
      listOfNames(i) = parameter.Name
      i += 1
    Next

    Return listOfNames
  End Function

  ''' <summary>
  ''' Example: series 0, cycle "Cycle1", name "Rmax" gives "0:Cycle1:Rmax". The shorter overload
  ''' below leaves out the cycle, giving "0:Rmax".
  ''' </summary>
  Friend Shared Function ParameterKey(ByVal seriesIndex As Integer, ByVal cycle As String, ByVal parameterName As String) As String
    Return seriesIndex.ToString() + ":" + cycle + ":" + parameterName
  End Function

  Friend Shared Function ParameterKey(ByVal seriesIndex As Integer, ByVal parameterName As String) As String
    Return seriesIndex.ToString() + ":" + parameterName
  End Function

  Friend Shared Function GetParameterNameFromKey(ByVal key As String) As String
    ' Takes the text after the last colon, so "0:Cycle1:Rmax" gives "Rmax". A key with no colon is
    ' returned whole, because LastIndexOf returns -1 and the substring then starts at 0.
    Return key.Substring(key.LastIndexOf(":") + 1)
  End Function

  Friend Function GetParameter(ByVal seriesIndex As Integer, ByVal cycleName As String, ByVal parameterName As String) As FittedParameterItem
    Dim key As String = ParameterKey(seriesIndex, cycleName, parameterName)
    ' The dictionary indexer throws KeyNotFoundException when the key is absent; the case of the
    ' name does not matter.
    Return _parameters(key)
  End Function

  Friend Function GetParameter(ByVal seriesIndex As Integer, ByVal cycleName As String, ByVal parameterName As String, ByVal injectionIndex As Integer) As FittedParameterItem
    ' Per-injection parameters add "#" and the index to the name. Example: "Rmax" with injection 2
    ' is looked up as "0:Cycle1:Rmax#2", and GetParameterNameFromKey on that key gives "Rmax#2".
    Dim parameterNameWithInjectionIndex As String = parameterName + "#" + injectionIndex.ToString()
    Dim key As String = ParameterKey(seriesIndex, cycleName, parameterNameWithInjectionIndex)
    Return _parameters(key)
  End Function

  Friend Function GetParameter(ByVal seriesIndex As Integer, ByVal parameterName As String) As FittedParameterItem
    Dim key As String = ParameterKey(seriesIndex, parameterName)
    Return _parameters(key)
  End Function

  ' Returns a parameter with name "parameterName", for any series and cycle.
  Friend Function GetAnyParameter(ByVal parameterName As String) As FittedParameterItem
    ' Returns the first entry, in dictionary enumeration order, whose part after the last colon
    ' equals the name. Unlike keyed lookups this comparison uses =, not the dictionary's
    ' case-insensitive comparer. It returns Nothing instead of throwing when nothing matches.
    For Each key As String In _parameters.Keys
      Dim parameterNameInKey As String = key.Substring(key.LastIndexOf(":") + 1)
      If parameterNameInKey = parameterName Then
        Return _parameters(key)
      End If
    Next
    Return Nothing
  End Function

  Protected Friend Function GetParameterValue(ByVal seriesIndex As Integer, ByVal cycleName As String, ByVal parameterName As String) As Double
    ' Throws, like GetParameter, when no entry exists for this series, cycle and name.
    Return GetParameter(seriesIndex, cycleName, parameterName).Value
  End Function

  Protected Friend Function GetTemplateParameter(ByVal templateParameterName As String, ByVal ignoreCase As Boolean) As TemplateParameterItem

    ' Linear search that returns the first template entry whose name matches, or Nothing. The
    ' ignoreCase argument decides whether "rmax" matches "Rmax".
    For Each templateParam As TemplateParameterItem In _parametersTemplate
      If String.Compare(templateParam.Name, templateParameterName, ignoreCase) = 0 Then
        Return templateParam
      End If
    Next

    Return Nothing
  End Function

  ''' <summary>
  ''' All three counts are reset and then filled by reference. Each parameter is counted once, with
  ''' global checked before local and local before constant, and a parameter with none of the three
  ''' flags is not counted at all.
  ''' </summary>
  Protected Sub GetNumberOfParameters(ByRef numberOfGlobalParameters As Integer, ByRef numberOfLocalParameters As Integer, ByRef numberOfConstantParameters As Integer)
    numberOfGlobalParameters = 0
    numberOfLocalParameters = 0
    numberOfConstantParameters = 0

    For Each templateParam As TemplateParameterItem In _parametersTemplate
      If templateParam.IsGlobal Then
        numberOfGlobalParameters += 1
      ElseIf templateParam.IsLocal Then
        numberOfLocalParameters += 1
      ElseIf templateParam.IsConstant Then
        numberOfConstantParameters += 1
      End If
    Next
  End Sub

  Protected Function AtLeastOneParameterIsMissingStartValue() As Boolean
    ' Any NaN value counts as a missing start value. An empty dictionary gives False.
    For Each fittedParamItem As FittedParameterItem In _parameters.Values
      If Double.IsNaN(fittedParamItem.Value) Then
        Return True
      End If
    Next
    Return False
  End Function

  Protected Friend Function GetParameterValue(ByVal seriesIndex As Integer, ByVal parameterName As String) As Double
    Return GetParameter(seriesIndex, parameterName).Value
  End Function

  Protected Sub Clone(ByVal clone As ModelBase)
    ' Copies shared state into a new instance made by the subclass. The templates and every fitted
    ' parameter are cloned, so editing the copy leaves this model untouched. The curve set, the
    ' description and the plus-package flag are not assigned, so the clone keeps whatever its
    ' constructor set for them.
    clone._modelName = _modelName
    clone._model = _model
    clone._variable = _variable
    clone._modelType = _modelType
    clone._parametersTemplate = _parametersTemplate.Clone()
    clone._parametersTemplateDefault = _parametersTemplateDefault.Clone()
    ' A new dictionary with the same case-insensitive comparer, so the clone's lookups behave like
    ' the original's.
    clone._parameters = New Dictionary(Of String, FittedParameterItem)(StringComparer.InvariantCultureIgnoreCase)
    For Each key As String In _parameters.Keys
      Dim fittedParamItem As FittedParameterItem = _parameters(key)
      clone._parameters.Add(key, fittedParamItem.Clone)
    Next
    clone._chi2 = _chi2
    clone._fitStatus = _fitStatus
    clone._index = _index
    clone._fitDescription = _fitDescription
  End Sub

#End Region 'Internal Methods

#Region "ReadModelFromXML"

  Protected Overridable Sub ReadModelFromXML(ByVal modelSection As XmlSection)
    ' Reads the definition of a predefined model. The "Name" attribute must be present, or
    ' InnerText is read from Nothing.
    _modelName = modelSection.GetAttribute("Name").InnerText

    ' A missing "OnlyInPlusPackage" node means the model is generally available;
    ' ModelCreatorItem.Create drops models where the flag is True.
    If (modelSection.GetString("OnlyInPlusPackage") Is Nothing) Then
      _onlyWithPlusPackage = False
    Else
      _onlyWithPlusPackage = modelSection.GetBoolean("OnlyInPlusPackage")
    End If

    ' "ExpressionType" may be stored as a digit or as an enum name; StringToModelType accepts
    ' both.
    _modelType = StringToModelType(modelSection.GetString("ExpressionType"))
    _model = modelSection.GetString("Expression")
    _variable = modelSection.GetString("Variable")
    _modelDescription = modelSection.GetString(_NODE_DESCRIPTION)

    ' Both templates are opened from the same section. They start equal but are separate objects,
    ' so later edits to _parametersTemplate leave the default intact.
    _parametersTemplate.Open(modelSection)
    _parametersTemplateDefault.Open(modelSection)
  End Sub

#End Region 'ReadModelFromXML

#Region " Open & Save "

  Private Const _NODE_MODEL_NAME As String = "ModelName"
  Private Const _NODE_MODEL As String = "Model"
  Private Const _NODE_MODEL_TYPE As String = "ModelType"
  Private Const _NODE_INDEX As String = "Index"
  Private Const _NODE_DESCRIPTION As String = "Description"
  Private Const _NODE_CHI2 As String = "Chi2"
  Private Const _SECTION_PARAMETERS_TEMPLATE As String = "ParametersTemplate"
  Private Const _SECTION_PARAMETERS As String = "Parameters"
  Private Const _NODE_REPORT_PARAMETERS As String = "ReportParameters"
  Private Const _NODE_FIT_STATUS As String = "FitStatus"

  ''' <summary>
  ''' Restores a saved fit from the layout written by Save. The model name is not part of this
  ''' section and keeps the value the instance already has.
  ''' </summary>
  Protected Friend Overridable Sub Open(ByVal modelSection As XmlSection, ByVal curveSet As CurveSetItem)
    Dim fittedParameter As FittedParameterItem,
         [paramArray](), paramArrayArray() As String

    _index = modelSection.GetInteger(_NODE_INDEX)
    _model = modelSection.GetString(_NODE_MODEL)
    Dim modelType As String = modelSection.GetString(_NODE_MODEL_TYPE)
    ' Save writes the type as its enum name, so Enum.Parse can read it back. An unknown name
    ' throws ArgumentException.
    _modelType = CType([Enum].Parse(GetType(ModelType), modelType), ModelType)
    _fitDescription = modelSection.GetString(_NODE_DESCRIPTION)
    _chi2 = modelSection.GetDouble(_NODE_CHI2)
    _fitStatus = CType(modelSection.GetInteger(_NODE_FIT_STATUS), EnumsAndHelp.FitResultStatus)

    _parametersTemplate = New TemplateParameterListItem()
    Dim sectionParameterTemplate As XmlSection = modelSection.GetSection(_SECTION_PARAMETERS_TEMPLATE)
    ' The template is rebuilt from its own subsection, replacing the one built by the constructor
    ' or by ReadModelFromXML.
    _parametersTemplate = New TemplateParameterListItem(sectionParameterTemplate)

    ' The parameters attribute has the form "key|value|stderr;key|value|stderr". Empty entries are
    ' skipped, so an empty attribute adds no parameters.
    paramArrayArray = modelSection.GetString(_SECTION_PARAMETERS).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
    For Each paramText As String In paramArrayArray
      [paramArray] = paramText.Split("|"c)
      ' Example: "0:Cycle1:Rmax|1.5|0.02" creates item "Rmax" with value 1.5 and standard error
      ' 0.02. Both numbers are parsed with the invariant culture so that they match Save.
      fittedParameter = New FittedParameterItem(GetParameterNameFromKey([paramArray](0)), Double.Parse([paramArray](1), Globalization.NumberFormatInfo.InvariantInfo), Double.Parse([paramArray](2), Globalization.NumberFormatInfo.InvariantInfo))
      ' Entries are added to whatever _parameters already holds. A key already present, ignoring
      ' case, makes Add throw ArgumentException.
      _parameters.Add([paramArray](0), fittedParameter)
    Next

    _curveSet = curveSet
  End Sub


  Protected Friend Overridable Sub Save(ByVal modelSection As XmlSection)
    ' Writes the layout that Open reads back. "Version" is written here but Open does not read it.
    modelSection.AddChildNode("Version", 1)
    modelSection.AddChildNode(_NODE_INDEX, _index)
    modelSection.AddChildNode(_NODE_MODEL, Model, XmlSectionValueNodeType.Attribute)
    modelSection.AddChildNode(_NODE_MODEL_TYPE, _modelType.ToString, XmlSectionValueNodeType.Attribute)
    modelSection.AddChildNode(_NODE_DESCRIPTION, _fitDescription, XmlSectionValueNodeType.Attribute)
    modelSection.AddChildNode(_NODE_CHI2, _chi2)
    modelSection.AddChildNode(_NODE_FIT_STATUS, CInt(_fitStatus))

    ' Save parameter templates.
    Dim modelParameterTemplateSection As New XmlSection("<ParametersTemplate></ParametersTemplate>")
    ' The template goes into its own "ParametersTemplate" subsection, which Open locates by that
    ' name.
    _parametersTemplate.Save(modelParameterTemplateSection)
    modelSection.AddChildSection(modelParameterTemplateSection)

    ' Builds the "key|value|stderr;..." string that Open splits. The invariant culture keeps the
    ' decimal point stable across locales.
    Dim [paramArray] As New Text.StringBuilder
    Dim fittedParameter As FittedParameterItem
    For Each key As String In _parameters.Keys
      fittedParameter = _parameters(key)
      ' With no fitted parameters the builder stays empty and nothing is removed below.
      [paramArray].Append(key & "|" & fittedParameter.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & fittedParameter.StandardError.ToString(Globalization.NumberFormatInfo.InvariantInfo) & ";")
    Next
    If [paramArray].Length > 0 Then
      [paramArray].Remove([paramArray].Length - 1, 1) ' Remove last unnecessary ";".
    End If
    modelSection.AddChildNode(_SECTION_PARAMETERS, [paramArray].ToString, XmlSectionValueNodeType.Attribute)
  End Sub

  ''' <summary>
  ''' The method-level layout differs from Save: the type is written as its integer value under
  ''' "ExpressionType", and the template goes straight into the given section without a subsection.
  ''' </summary>
  Friend Sub SaveToMethod(ByVal modelSection As XmlSection)
    modelSection.AddChildNode("Expression", _model, XmlSectionValueNodeType.Attribute)
    modelSection.AddChildNode("ExpressionType", CInt(_modelType))
    _parametersTemplate.Save(modelSection)
  End Sub

  Friend Sub OpenFromMethod(ByVal modelSection As XmlSection)
    ' Only user-defined models take their expression and type from the method; predefined models
    ' keep the ones read from their own definition.
    If IsUserDefined() Then
      _model = modelSection.GetString("Expression")
      _modelType = ModelBase.StringToModelType(modelSection.GetString("ExpressionType"))
    End If
    _parametersTemplate.Open(modelSection)
  End Sub

  ''' <summary>
  ''' Maps the stored digits "1" to "4" to enum members. Any other text, such as an enum name, goes
  ''' through Enum.Parse, which throws on an unknown name.
  ''' </summary>
  Private Shared Function StringToModelType(ByVal str As String) As ModelType
    Select Case str
      Case "1"
        Return ModelType.Expression
      Case "2"
        Return ModelType.DLL
      Case "3"
        Return ModelType.ODE
      Case "4"
        Return ModelType.RIODE
      Case Else
        Return CType([Enum].Parse(GetType(ModelType), str), ModelType)
    End Select
  End Function

#End Region 'Open & Save

End Class 'ModelBase

''' <summary>
''' Lists the model types found in this program's directory, one creator item per accepted type.
''' </summary>
Public Class ModelCreatorCollection
  Implements IEnumerable

#Region " Variables "

  Private _modelCreators As New ArrayList

#End Region 'Variables

#Region " Constructor "

  Friend Sub New()
    ReadPreDefinedModels()
    ' ArrayList.Sort uses ModelCreatorItem.CompareTo, so predefined items come first and each
    ' group is ordered by display name.
    _modelCreators.Sort()
  End Sub

#End Region 'Constructor

#Region " Methods "

  Private Sub ReadPreDefinedModels()
    Dim location As String = Me.GetType.Assembly.Location
    location = System.IO.Path.GetDirectoryName(location)
    Dim directoryInfo As New System.IO.DirectoryInfo(location)
    If directoryInfo.Exists Then
      ' Only files whose names start with the models prefix are considered, and the check below
      ' then keeps those whose names end in ".dll".
      For Each fileInfo As System.IO.FileInfo In directoryInfo.GetFiles("Solrato.X100.Evaluation.CalibFreeConcAnalysis.Models*")
        If fileInfo.Name.EndsWith(".dll") Then
          ' An exception while loading or creating types in one file ends the scan of that file
          ' and is ignored, so that file's remaining types are not added and the scan continues
          ' with the next file.
          Try
            For Each t As Type In System.Reflection.Assembly.LoadFrom(fileInfo.FullName).GetTypes
              Dim currentType As Type = t

              ' Climbs to the topmost base class below Object. Example: C inherits B and B
              ' inherits ModelBase, so the loop stops at ModelBase.
              Do While currentType.BaseType IsNot Nothing AndAlso currentType.BaseType IsNot GetType(Object)
                currentType = currentType.BaseType
              Loop

              ' Types are compared by full name, so a ModelBase type loaded from a second copy of
              ' the assembly still matches.
              If (currentType.FullName = GetType(ModelBase).FullName) Then
                Dim m As New ModelCreatorItem
                ' Create rejects types marked as plus-package only, and those are never added.
                If m.Create(t) Then
                  _modelCreators.Add(m)
                End If
              End If
            Next
          Catch ex As Exception
          End Try
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Returns a new instance from the first creator whose display name matches exactly, or Nothing
  ''' when none matches.
  ''' </summary>
  Friend Function CreateModelFromDisplayName(ByVal displayName As String) As ModelBase
    For Each creatorItem As ModelCreatorItem In _modelCreators
      If creatorItem.DisplayName = displayName Then
        Return creatorItem.CreateInstance
      End If
    Next

    Return Nothing
  End Function

  ''' <summary>
  ''' Matches the short class name, not the full name. If two assemblies define classes with the
  ''' same name, the first one in sorted order wins.
  ''' </summary>
  Friend Function CreateModelFromClassName(ByVal className As String) As ModelBase
    For Each creatorItem As ModelCreatorItem In _modelCreators
      If creatorItem.ClassName = className Then
        Return creatorItem.CreateInstance
      End If
    Next

    Return Nothing
  End Function
#End Region 'Methods

#Region " Properties "

  Public ReadOnly Property Count() As Integer
    Get
      Return _modelCreators.Count
    End Get
  End Property
#End Region 'Properties

#Region " IEnumerable Members "

  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    Return _modelCreators.GetEnumerator
  End Function

#End Region
End Class

''' <summary>
''' Describes one model type and creates fresh instances of it on request.
''' </summary>
Public Class ModelCreatorItem
  Implements IComparable

#Region " Variables "

  Private _classType As Type
  Private _displayName As String
  ''' <summary>
  ''' Set only by Create, so every item in the collection is marked predefined.
  ''' </summary>
  Private _preDefined As Boolean
  Private _modelDescripton As String

#End Region 'Variables

#Region " Constructor "

  Friend Sub New()
  End Sub

#End Region 'Constructor

#Region " Properties "

  Friend ReadOnly Property ClassName() As String
    Get
      Return _classType.Name
    End Get
  End Property

  Friend ReadOnly Property DisplayName() As String
    Get
      Return _displayName
    End Get
  End Property

  Friend ReadOnly Property ModelDescription() As String
    Get
      Return _modelDescripton
    End Get
  End Property
#End Region 'Properties

#Region " Methods "

  Friend Function Create(ByVal classObject As Type) As Boolean
    _classType = classObject
    ' A temporary instance is created only to read its name, description and plus-package flag.
    ' CreateInstance is called with ignoreCase True, and a type that cannot be cast to ModelBase
    ' throws here.
    Dim preDefinedModel As ModelBase = CType(_classType.Assembly.CreateInstance(_classType.FullName, True), ModelBase)

    If Not preDefinedModel.OnlyWithPlusPackage Then
      _displayName = preDefinedModel.ModelName
      _modelDescripton = preDefinedModel.ModelDescription
      _preDefined = True
      preDefinedModel = Nothing
      Return True                       ' If the model is successfully created
    End If

    Return False
  End Function

  ''' <summary>
  ''' Each call returns a new instance built through its parameterless constructor, so the models
  ''' handed out never share state.
  ''' </summary>
  Friend Function CreateInstance() As ModelBase
    Return CreatePreDefinedModel()
  End Function

  Private Function CreatePreDefinedModel() As ModelBase
    Return CType(_classType.Assembly.CreateInstance(_classType.FullName, True), ModelBase)
  End Function

  Friend Function IsPreDefined() As Boolean
    Return _preDefined
  End Function

#End Region 'Methods

#Region " IComparable Members "

  Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
    Dim other As ModelCreatorItem = TryCast(obj, ModelCreatorItem)
    If other Is Nothing Then
      Return 0
    End If

    ' Predefined items sort before the others. Within the same group the order is a culture-aware
    ' comparison of display names. A non-item argument compares as equal.
    If IsPreDefined() And Not other.IsPreDefined() Then
      Return -1
    ElseIf Not IsPreDefined() And other.IsPreDefined() Then
      Return 1
    Else
      Return _displayName.CompareTo(other.DisplayName)
    End If
  End Function

#End Region

#Region " Equals "

  Public Overrides Function Equals(obj As Object) As Boolean
    Dim other As ModelCreatorItem = TryCast(obj, ModelCreatorItem)
    If other Is Nothing Then
      Return False
    End If

    If IsPreDefined() And Not other.IsPreDefined() Then
      Return True
    ElseIf Not IsPreDefined() And other.IsPreDefined() Then
      Return True
    Else
      Return _displayName.Equals(other.DisplayName)
    End If
  End Function

#End Region

End Class
