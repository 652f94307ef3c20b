' Holds the shared state and persistence of a kinetics/affinity fit model: the model expression
' and type, a template of parameter definitions, fitted values keyed by subset, cycle and name,
' report parameters, chi-square and optional adjustment results. Derived classes carry out the fit
' pipeline through the abstract members (AddCurveSet, Prepare, Fit, DisplayResults). This base
' reads and writes the state in three XML shapes: the evaluation section (Open/Save), the method
' definition (SaveToMethod/OpenFromMethod, GetModelSection) and the model library definition
' (ReadModelFromXML). Every lookup of a fitted value goes through ParameterKey strings, so each
' path that fills _parameters must use the same key layout. Export to XML, to Excel and to the
' text preview renders the derived class's report and parameter grids, which the export
' customization provider can replace.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Text
Imports System.Xml
Imports Solrato.Framework
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.XmlManagement
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp
Imports Solrato.Math

''' <summary>
''' Abstract base of the fit models; concrete models supply fitting, display, cloning and their
''' mode, and this class supplies lookup, status checks, persistence and export.
''' </summary>
Public MustInherit Class ModelBase

#Region "Fields"
    Protected _modelName As String
    Protected _modelDescription As String
    Protected _model As String
    Protected _variable As String
    Protected _modelType As MathModelType
    Protected _parametersTemplate As TemplateParameterListItem
    ''' <summary>
    ''' Fitted values keyed by ParameterKey strings such as "0:Cycle1:ka" (subset:cycle:name) or
    ''' "0:ka" (subset:name); because of the case-insensitive comparer, "0:cycle1:KA" finds the same
    ''' entry.
    ''' </summary>
    Protected _parameters As Dictionary(Of String, FittedParameterItem)
    Protected _reportParameters As ReportParameterListItem
    ''' <summary>
    ''' NaN until Open loads a value or a derived fit sets it; Chi2 shows negative values as "N/A"
    ''' and NumericChi2 turns them into NaN.
    ''' </summary>
    Protected _chi2 As Double
    Protected _constRmaxExpression As String
    ''' <summary>
    ''' The ConstRmaxExpression setter discards these results whenever the expression text changes.
    ''' </summary>
    Private _adjustmentResults As AdjustmentResults
    Protected _fitSuccessful As Boolean
    Protected _curveSet As CurveSetItem
    Protected _index As Integer
    Protected _fitDescription As String
    Private _onlyWithPlusPackage As Boolean
    ''' <summary>
    ''' ReadModelFromXML computes it from the library definition, and Save/Open,
    ''' SaveToMethod/OpenFromMethod and Clone carry it along; a Nothing or empty value is not
    ''' written.
    ''' </summary>
    Private _hashValue As String
    Friend Property CustomizeDataForExportProvider As ICustomizeDataForExportProvider

    'XML element names
    Private Const _NODE_MODEL_NAME As String = "ModelName"
    Private Const _NODE_MODEL As String = "Model"
    Private Const _NODE_MODEL_TYPE As String = "ModelType"
    Private Const _NODE_INDEX As String = "Index"
    Private Const _NODE_DESCRIPTION As String = "Description"
    Private Const _NODE_CHI2 As String = "Chi2"
    Private Const _NODE_CONST_RMAX_EXPRESSION As String = "ConstRmaxExpression"
    Private Const _SECTION_ADJUSTMENT_RESULTS As String = "AdjustmentResults"
    Private Const _SECTION_PARAMETERS_TEMPLATE As String = "ParametersTemplate"
    Private Const _SECTION_PARAMETERS As String = "Parameters"
    Private Const _NODE_REPORT_PARAMETERS As String = "ReportParameters"

    'pre XML
    Private Const _NODE_HASH_VALUE As String = "HashValue"
    Private Const _CUSTOM_EXPORT_DATA As String = "CustomExportData"

    ''' <summary>
    ''' Names looked up by ShareThermodynamicData; "kd" and "KD" stay distinct because the lookup
    ''' there calls GetTemplateParameter with ignoreCase False.
    ''' </summary>
    Private Const _KD As String = "kd"
    Private Const _KA As String = "ka"
    Private Const _KD_AFFINITY As String = "KD"
#End Region

#Region "Constuctor"
    ''' <summary>
    ''' Starts with an empty template, empty report and parameter collections and a NaN chi-square,
    ''' so NumericChi2 gives NaN until a value is loaded; the export provider is created here and
    ''' stays non-null unless a caller replaces it.
    ''' </summary>
    Protected Sub New()
        _parametersTemplate = New TemplateParameterListItem()
        _reportParameters = New ReportParameterListItem()
        _parameters = New Dictionary(Of String, FittedParameterItem)(StringComparer.InvariantCultureIgnoreCase)
        _fitDescription = ""
        _chi2 = Double.NaN
        _constRmaxExpression = Nothing
        _adjustmentResults = Nothing
        Me.CustomizeDataForExportProvider = New CustomizeDataForExportProvider()
    End Sub
#End Region 'Constuctor

#Region "Properties"
    Public ReadOnly Property Model() As String
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property SolratoMathModelType() As MathModelType
        Get
            Return _modelType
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

    ''' <summary>
    ''' Only negative values become "N/A"; NaN fails the &lt; 0 test, so a model that was never
    ''' fitted returns NaN converted to text.
    ''' </summary>
    Public ReadOnly Property Chi2() As String
        Get
            If _chi2 < 0 Then
                Return "N/A"
            Else
                Return _chi2
            End If
        End Get
    End Property

    Public Property ConstRmaxExpression() As String
        Get
            Return _constRmaxExpression
        End Get
        Set(ByVal value As String)
            ' Ordinal comparison: assigning the same text keeps the cached adjustment results,
            ' while any other value discards them, including a switch between Nothing and an empty
            ' string.
            If String.Equals(_constRmaxExpression, value, StringComparison.Ordinal) Then Return
            _constRmaxExpression = value
            _adjustmentResults = Nothing
        End Set
    End Property

    Friend Property AdjustmentResults() As AdjustmentResults
        Get
            Return _adjustmentResults
        End Get
        Set(ByVal value As AdjustmentResults)
            _adjustmentResults = value
        End Set
    End Property

    Public ReadOnly Property NumericChi2() As Double
        Get
            ' Negative values map to NaN, and NaN passes through unchanged.
            If _chi2 < 0 Then
                Return Double.NaN
            Else
                Return _chi2
            End If
        End Get
    End Property

    Public Property FitSuccessful() As Boolean
        Get
            Return _fitSuccessful
        End Get
        Set(ByVal value As Boolean)
            _fitSuccessful = value
        End Set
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
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property FitDescription() As String
        Get
            ' Callers always get a string; a Nothing stored by Open or by the setter reads as
            ' empty.
            If _fitDescription Is Nothing Then Return ""

            Return _fitDescription
        End Get
        Set(ByVal value As String)
            _fitDescription = value
        End Set
    End Property

    Public Property CurveSet() As CurveSetItem
        Get
            Return _curveSet
        End Get
        Set(ByVal value As CurveSetItem)
            _curveSet = value
        End Set
    End Property

    ''' <summary>
    ''' Numbers the fit from 1 for display: index 0, name "A" and description "run" give "1.  A -
    ''' run"; a Nothing or empty description drops the " - " part and gives "1.  A".
    ''' </summary>
    Public Overrides Function ToString() As String
        If _fitDescription Is Nothing Then
            Return (_index + 1).ToString() & ".  " & _modelName
        ElseIf _fitDescription = "" Then
            Return (_index + 1).ToString() & ".  " & _modelName
        Else
            Return (_index + 1).ToString() & ".  " & _modelName & " - " & _fitDescription
        End If
    End Function


    Public Overridable ReadOnly Property ParametersTemplate() As TemplateParameterListItem
        Get
            Return _parametersTemplate
        End Get
    End Property

    Public Overridable ReadOnly Property ReportParameters() As ReportParameterListItem
        Get
            Return _reportParameters
        End Get
    End Property

    ''' <summary>
    ''' Returns the same list as ReportParameters unless a derived class overrides it.
    ''' </summary>
    Public Overridable ReadOnly Property NonSpecialReportParameters() As ReportParameterListItem
        Get
            Return _reportParameters
        End Get
    End Property

    Public Overridable ReadOnly Property HasConstRmax() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overridable ReadOnly Property ShowQCTabPage() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overridable ReadOnly Property ShowResidualsTab() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property HashValue() As String
        Get
            Return _hashValue
        End Get
    End Property
#End Region 'Properties

#Region "Abstracts"

    ''' <summary>
    ''' Each Boolean member reports failure through its ByRef message.
    ''' </summary>
    Protected Friend MustOverride Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean

    Protected Friend MustOverride Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As System.Windows.Forms.Form, ByRef message As String) As Boolean

    Protected Friend MustOverride Function Fit(ByVal fitModel As IFitModelView, ByRef message As String) As Boolean

    Protected Friend MustOverride Sub DisplayResults(ByVal fitPresenter As IKineticAndAffinityFitView)

    Protected MustOverride Sub DisplayReportParameters(ByVal reportGrid As GridControl)

    Protected MustOverride Sub DisplayParameters(ByVal reportGrid As GridControl)

    Protected Friend MustOverride Function Clone() As ModelBase

    Protected Friend MustOverride Function GetReportParameterValue(ByVal reportParameter As ReportParameterItem) As Double

    Protected Friend MustOverride Function ModelType() As KineticsAffinityMode

    Protected Friend MustOverride Function IsPreDefined() As Boolean
#End Region

#Region "Methods"

#Region "Functional"

    Friend Function IsUserDefined() As Boolean
        Return Not IsPreDefined()
    End Function

    ''' <summary>
    ''' Returns the template names in template order; the array is sized from Count before
    ''' enumeration, so the enumeration must yield exactly Count items.
    ''' </summary>
    Friend Function GetParameterNames() As String()
        Dim result(_parametersTemplate.Count - 1) As String
        Dim i As Integer = 0
        For Each tParam As TemplateParameterItem In _parametersTemplate
            result(i) = tParam.Name
            i += 1
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds the _parameters key: ParameterKey(0, "Cycle1", "ka") gives "0:Cycle1:ka". Save and
    ''' Open store these keys as they are, so changing the layout changes the stored format.
    ''' </summary>
    Friend Function ParameterKey(ByVal subsetIndex As Integer, ByVal cyclename As String, ByVal parameterName As String) As String
        Return subsetIndex.ToString() & ":" & cyclename & ":" & parameterName
    End Function

    ''' <summary>
    ''' Subset-level key without a cycle: ParameterKey(2, "Rmax") gives "2:Rmax".
    ''' </summary>
    Friend Function ParameterKey(ByVal subsetIndex As Integer, ByVal parameterName As String) As String
        Return subsetIndex.ToString() & ":" & parameterName
    End Function

    ''' <summary>
    ''' Takes the text after the last colon, so "0:Cycle1:ka#2" yields "ka#2"; a key with no colon
    ''' is returned whole because LastIndexOf gives -1 and the substring starts at 0.
    ''' </summary>
    Friend Function GetParameterNameFromKey(ByVal key As String) As String
        Return key.Substring(key.LastIndexOf(":") + 1)
    End Function

    Friend Function GetParameter(ByVal subsetIndex As Integer, ByVal cycleName As String, ByVal parameterName As String) As FittedParameterItem
        Dim key As String = ParameterKey(subsetIndex, cycleName, parameterName)
        ' Uses the Dictionary indexer, so a missing key throws KeyNotFoundException instead of
        ' returning Nothing.
        Return _parameters(key)
    End Function

    Friend Function GetParameter(ByVal subsetIndex As Integer, ByVal cycleName As String, ByVal parameterName As String, ByVal injectionIndex As Integer) As FittedParameterItem
        ' Per-injection parameters carry the injection index after '#': name "ka" with injection 2
        ' in subset 0, cycle "Cycle1" looks up "0:Cycle1:ka#2".
        Dim parameterNameWithIndex As String = parameterName & "#" & injectionIndex.ToString()
        Dim key As String = ParameterKey(subsetIndex, cycleName, parameterNameWithIndex)
        Return _parameters(key)
    End Function

    Protected Friend Function GetParameterValue(ByVal subsetIndex As Integer, ByVal cycleName As String, ByVal parameterName As String) As Double
        Return GetParameter(subsetIndex, cycleName, parameterName).Value
    End Function

    Friend Function GetParameter(ByVal subsetIndex As Integer, ByVal parameterName As String) As FittedParameterItem
        Dim key As String = ParameterKey(subsetIndex, parameterName)
        Return _parameters(key)
    End Function

    Protected Friend Function GetParameterValue(ByVal subsetIndex As Integer, ByVal parameterName As String) As Double
        Return GetParameter(subsetIndex, parameterName).Value
    End Function

    ''' <summary>
    ''' Replaces the dictionary instead of clearing it and keeps the case-insensitive comparer; a
    ''' reference taken earlier to the old dictionary still sees the old values.
    ''' </summary>
    Public Overridable Sub ResetParameters()
        _parameters = New Dictionary(Of String, FittedParameterItem)(StringComparer.InvariantCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' Looks up a fitted value by bare name in any subset or cycle, with no unit check.
    ''' </summary>
    Public Function GetAnyParameter(ByVal parameterName As String) As FittedParameterItem
        Return GetAnyParameter(parameterName, Nothing)
    End Function

    Friend Function GetAnyParameter(ByVal parameterName As String, ByVal unit As String) As FittedParameterItem
        Dim format As PrmFormat = PrmFormat.Unknown
        Return GetAnyParameterWithFormat(parameterName, unit, format)
    End Function

    Public Function GetAnyParameterWithFormat(ByVal parameterName As String, ByRef format As PrmFormat) As FittedParameterItem
        Return GetAnyParameterWithFormat(parameterName, Nothing, format)
    End Function

    ''' <summary>
    ''' Returns a fitted value only when the template defines the name (exact-case match) and, for a
    ''' predefined model given a unit, the template unit matches ordinally. format is reset to
    ''' Unknown first, so a caller that gets Nothing from a failed template check sees Unknown; once
    ''' the template matches, format is set even if no fitted value is found.
    ''' </summary>
    Friend Function GetAnyParameterWithFormat(ByVal parameterName As String, ByVal unit As String, ByRef format As PrmFormat) As FittedParameterItem
        Dim tp As TemplateParameterItem
        format = PrmFormat.Unknown
        tp = GetTemplateParameter(parameterName, False)
        If tp Is Nothing OrElse
            (unit IsNot Nothing AndAlso IsPreDefined() AndAlso Not String.Equals(tp.Unit, unit, StringComparison.Ordinal)) Then
            Return Nothing
        End If

        format = tp.Format
        For Each key As String In _parameters.Keys
            ' The second segment is the cycle name in "subset:cycle:name" keys and the parameter
            ' name in "subset:name" keys; keys whose second segment is empty, such as "0::ka", are
            ' skipped. The last segment must equal parameterName, and the first match enumerated
            ' is returned.
            Dim splitKey() As String = key.Split(New String() {":"}, StringSplitOptions.None)
            Dim keyPart As String = splitKey(1)
            If String.IsNullOrEmpty(keyPart) Then Continue For
            If key.Substring(key.LastIndexOf(":") + 1) = parameterName Then
                Return _parameters(key)
            End If
        Next
        Return Nothing
    End Function

    Friend Function GetParameterStatus(ByVal name As String) As ParameterResultStatus
        Return GetParameterStatus(name, Nothing)
    End Function

    ''' <summary>
    ''' Resolves the name through GetUniqueTemplateParameter, so both an unknown name and an
    ''' ambiguous one report ParameterNotAvailable.
    ''' </summary>
    Friend Function GetParameterStatus(ByVal name As String, ByVal unit As String) As ParameterResultStatus
        Dim p As TemplateParameterItem = GetUniqueTemplateParameter(name, unit)

        If p Is Nothing Then Return ParameterResultStatus.ParameterNotAvailable

        Return GetParameterStatus(p)
    End Function

    ''' <summary>
    ''' A parameter has a single reportable value (OK) when it is global, or when it is constant or
    ''' local, there is one subset, and either the model is ModelAffinity or the first subset holds
    ''' fewer than 2 items. Example: a local parameter in a non-affinity model with one subset of 3
    ''' items gives ParameterLocal, and with one subset of 1 item gives OK. A template flagged as
    ''' none of the three gives None. Requires _curveSet to be set.
    ''' </summary>
    Private Function GetParameterStatus(ByVal t As TemplateParameterItem) As ParameterResultStatus
        If t.IsGlobal _
            OrElse ((t.IsConstant OrElse t.IsLocal) AndAlso _curveSet.NoSubsets = 1 AndAlso (TypeOf Me Is ModelAffinity OrElse _curveSet.GetSubset(0).Count < 2)) Then
            Return ParameterResultStatus.OK
        ElseIf t.IsLocal Then
            Return ParameterResultStatus.ParameterLocal
        ElseIf t.IsConstant Then
            Return ParameterResultStatus.ParameterConstant
            'result is not available
        Else
            Return ParameterResultStatus.None
        End If
    End Function

    ''' <summary>
    ''' True only when a single value exists to report, that is when the status is OK.
    ''' </summary>
    Friend Function IsParameterUnique(ByVal templateParameter As TemplateParameterItem) As Boolean
        Return GetParameterStatus(templateParameter) = ParameterResultStatus.OK
    End Function

    Friend Function IsParameterConstant(ByVal name As String) As Boolean
        Return IsParameterConstant(name, Nothing)
    End Function

    Friend Function IsParameterConstant(ByVal name As String, ByVal unit As String) As Boolean
        Dim p As TemplateParameterItem = GetUniqueTemplateParameter(name, unit)
        If p Is Nothing Then Return False
        ' A Fit setting of 0 marks a parameter held constant; an unknown or ambiguous name gives
        ' False.
        Return p.Fit = 0
    End Function

    ''' <summary>
    ''' Names match case-insensitively. The unit filter applies only when a unit is given and the
    ''' model is predefined, so user-defined models match by name alone. Zero matches and several
    ''' matches both give Nothing, so callers cannot tell a missing name from an ambiguous one. The
    ''' LINQ query is deferred and runs again for each Count and First call.
    ''' </summary>
    Private Function GetUniqueTemplateParameter(ByVal name As String, ByVal unit As String) As TemplateParameterItem
        Dim tmp = From p As TemplateParameterItem In _parametersTemplate
            Where String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase) AndAlso
            (unit Is Nothing OrElse Not IsPreDefined() OrElse String.Equals(p.Unit, unit, StringComparison.Ordinal))

        If tmp.Count = 0 Then Return Nothing
        If tmp.Count > 1 Then Return Nothing

        Return tmp.First()
    End Function

    ''' <summary>
    ''' Linear search that returns the first match; String.Compare uses the current culture, and
    ''' with ignoreCase False the match is case-sensitive.
    ''' </summary>
    Protected Friend Function GetTemplateParameter(ByVal templateParameterName As String, ByVal ignoreCase As Boolean) As TemplateParameterItem
        For Each tParam As TemplateParameterItem In _parametersTemplate
            If String.Compare(tParam.Name, templateParameterName, ignoreCase) = 0 Then Return tParam
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts each template parameter once, checked in the order global, local, constant; a
    ''' parameter flagged as none of these is not counted. The ByRef results are zeroed first, so
    ''' the caller's earlier values do not carry over.
    ''' </summary>
    Protected Sub GetNumberOfParameters(ByRef numberOfGlobalParameters As Integer, ByRef numberOfLocalParameters As Integer, ByRef numberOfConstantParameters As Integer)

        numberOfGlobalParameters = 0
        numberOfLocalParameters = 0
        numberOfConstantParameters = 0

        For Each tParam As TemplateParameterItem In _parametersTemplate
            If tParam.IsGlobal Then numberOfGlobalParameters += 1 Else _
                If tParam.IsLocal Then numberOfLocalParameters += 1 Else _
                If tParam.IsConstant Then numberOfConstantParameters += 1
        Next
    End Sub

    ''' <summary>
    ''' Only global and local parameters are varied, so constants are left out: 2 global, 3 local
    ''' and 1 constant give 5.
    ''' </summary>
    Protected Function GetNumberOfFittedParameters() As Integer

        Dim numberOfGlobalParameters As Integer
        Dim numberOfLocalParameters As Integer
        Dim numberOfConstantParameters As Integer
        GetNumberOfParameters(numberOfGlobalParameters, numberOfLocalParameters, numberOfConstantParameters)
        Return numberOfGlobalParameters + numberOfLocalParameters
    End Function

    Protected Function AtLeastOneParameterIsMissingStartValue() As Boolean
        Return FirstParameterMissingStartValue() IsNot Nothing
    End Function

    ''' <summary>
    ''' A NaN value marks a parameter whose start value was not supplied; the first such parameter
    ''' enumerated is returned, or Nothing when there is none.
    ''' </summary>
    Protected Function FirstParameterMissingStartValue() As FittedParameterItem
        Return _parameters.Values.FirstOrDefault(Function(p As FittedParameterItem) Double.IsNaN(p.Value))
    End Function

    ''' <summary>
    ''' The base model never accepts an empty start value; derived models can override this per mode
    ''' and parameter.
    ''' </summary>
    Friend Overridable Function AllowEmptyStartValue(ByVal mode As KineticsAffinityMode, ByVal templateParameter As TemplateParameterItem) As Boolean
        Return False
    End Function

    Public Overridable Function HasQCWarning() As Boolean
        Return False
    End Function
#End Region

#Region "Behavioural"
    ''' <summary>
    ''' Restores a fit from an evaluation section written by Save and binds it to the given curve
    ''' set. The Version value is read but does not change the parsing. The model type falls back to
    ''' Linear when the node is missing or empty; otherwise the stored enum name is parsed, and an
    ''' unknown name makes Enum.Parse throw.
    ''' </summary>
    Protected Friend Overridable Sub Open(ByVal modelSection As XmlSection, ByVal curveSet As CurveSetItem)

        modelSection.GetInteger("Version")
        _index = modelSection.GetInteger(_NODE_INDEX)
        _model = modelSection.GetString(_NODE_MODEL)


        Dim modelTypeString As String = modelSection.GetString(_NODE_MODEL_TYPE)
        If Not String.IsNullOrEmpty(modelTypeString) Then
            _modelType = CType([Enum].Parse(GetType(MathModelType), modelTypeString), MathModelType)
        Else
            _modelType = MathModelType.Linear
        End If

        _fitDescription = modelSection.GetString(_NODE_DESCRIPTION)
        _chi2 = modelSection.GetDouble(_NODE_CHI2)
        ' An absent node maps to Nothing, which matches Save writing these settings only when they
        ' have a value.
        If modelSection.ContainsSetting(_NODE_CONST_RMAX_EXPRESSION) Then
            _constRmaxExpression = modelSection.GetString(_NODE_CONST_RMAX_EXPRESSION)
        Else
            _constRmaxExpression = Nothing
        End If

        If modelSection.ContainsSetting(_SECTION_ADJUSTMENT_RESULTS) Then
            _adjustmentResults = New AdjustmentResults(modelSection.GetSection(_SECTION_ADJUSTMENT_RESULTS))
        Else
            _adjustmentResults = Nothing
        End If


        _parametersTemplate = New TemplateParameterListItem

        Dim templateSection As XmlSection = modelSection.GetSection(_SECTION_PARAMETERS_TEMPLATE)
        _parametersTemplate = New TemplateParameterListItem(templateSection)

        ' Parameters are stored as "key|value|stderr" entries joined by ';' with invariant
        ' numbers, e.g. "0:Cycle1:ka|150000|1200;0:Rmax|35.2|0.4"; each item takes its name from
        ' the last segment of its key.
        Dim parameterString As String = modelSection.GetString(_SECTION_PARAMETERS)

        If Not String.IsNullOrEmpty(parameterString) Then
            Dim parameterStrings() As String = parameterString.Split(";"c)

            For i As Integer = 0 To parameterStrings.Length - 1

                Dim keyValue() As String = parameterStrings(i).Split("|"c)
                Dim p As FittedParameterItem = New FittedParameterItem(GetParameterNameFromKey(keyValue(0)),
                                                                       Double.Parse(keyValue(1), NumberFormatInfo.InvariantInfo),
                                                                       Double.Parse(keyValue(2), NumberFormatInfo.InvariantInfo))
                ' Entries are added to the existing dictionary without clearing it, and a key
                ' already present makes Dictionary.Add throw ArgumentException.
                _parameters.Add(keyValue(0), p)
            Next i
        End If

        _reportParameters = New ReportParameterListItem

        parameterString = modelSection.GetString(_NODE_REPORT_PARAMETERS)
        ' Report parameters are ';'-separated strings, each parsed by the ReportParameterItem
        ' constructor; a missing or empty value leaves the list empty, because VB string
        ' comparison treats Nothing as "".
        If parameterString <> "" Then
            Dim parameterStrings() As String = parameterString.Split(";"c)

            For Each ps As String In parameterStrings
                _reportParameters.Add(New ReportParameterItem(ps))
            Next
        End If
        If modelSection.ContainsSetting(_NODE_HASH_VALUE) Then
            _hashValue = modelSection.GetString(_NODE_HASH_VALUE)
        Else
            _hashValue = Nothing
        End If

        ' The curve set is bound after the parameters load, and the export provider opens last
        ' because it receives this model and its ModelType().
        _curveSet = curveSet

        Dim customExportDataSection = modelSection.GetSection(_CUSTOM_EXPORT_DATA)
        If customExportDataSection IsNot Nothing Then
            CustomizeDataForExportProvider.Open(customExportDataSection, ModelType(), Me)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of Open: writes version 1, the index, the expression, the type name, the
    ''' description, chi-square, the optional const Rmax expression and adjustment results, the
    ''' template, the fitted values, the report parameters, the optional hash and the export
    ''' customization. Node names and encodings must stay in step with Open.
    ''' </summary>
    Protected Friend Overridable Sub Save(ByVal modelSection As XmlSection)

        Dim document As XmlDocument = modelSection.Document

        modelSection.AddChildNode("Version", 1)
        modelSection.AddChildNode(_NODE_INDEX, _index)
        modelSection.AddChildNode(_NODE_MODEL, Model, XmlSectionValueNodeType.StringCData)
        modelSection.AddChildNode(_NODE_MODEL_TYPE, _modelType.ToString(), XmlSectionValueNodeType.StringCData)
        modelSection.AddChildNode(_NODE_DESCRIPTION, _fitDescription, XmlSectionValueNodeType.StringCData)
        modelSection.AddChildNode(_NODE_CHI2, _chi2)

        If Not String.IsNullOrEmpty(_constRmaxExpression) Then
            modelSection.AddChildNode(_NODE_CONST_RMAX_EXPRESSION, _constRmaxExpression, XmlSectionValueNodeType.StringCData)
        End If

        If Not _adjustmentResults Is Nothing Then
            Dim adjustmentResultsSection As XmlSection = Util.CreateSection(_SECTION_ADJUSTMENT_RESULTS, document)
            _adjustmentResults.Save(adjustmentResultsSection)
            modelSection.AddChildSection(adjustmentResultsSection)
        End If


        Dim parameterTemplateSection As XmlSection = Util.CreateSection(_SECTION_PARAMETERS_TEMPLATE, document)
        _parametersTemplate.Save(parameterTemplateSection)
        modelSection.AddChildSection(parameterTemplateSection)

        ' Appends "key|value|stderr;" for each parameter with invariant formatting, so values read
        ' back the same on any culture; the trailing ';' is then removed, so Open's Split produces
        ' no empty entry, which would fail to parse.
        Dim resultString As New StringBuilder()
        For Each key As String In _parameters.Keys
            Dim p As FittedParameterItem = _parameters(key)
            resultString.Append(key & "|" &
                                p.Value.ToString(NumberFormatInfo.InvariantInfo) & "|" &
                                p.StandardError.ToString(NumberFormatInfo.InvariantInfo) & ";")
        Next key
        If resultString.Length > 0 Then resultString.Remove(resultString.Length - 1, 1)
        modelSection.AddChildNode(_SECTION_PARAMETERS, resultString.ToString(), XmlSectionValueNodeType.StringCData)

        resultString = New StringBuilder()
        ' The removal of the last separator is guarded by Count, because an empty builder has
        ' nothing to remove.
        If _reportParameters.Count > 0 Then
            For Each rp As ReportParameterItem In _reportParameters
                resultString.Append(rp.Save() & ";")
            Next rp
            resultString.Remove(resultString.Length - 1, 1)
        End If
        modelSection.AddChildNode(_NODE_REPORT_PARAMETERS, resultString.ToString(), XmlSectionValueNodeType.StringCData)

        If Not String.IsNullOrEmpty(_hashValue) Then
            modelSection.AddChildNode(_NODE_HASH_VALUE, _hashValue, XmlSectionValueNodeType.StringCData)
        End If

        If CustomizeDataForExportProvider IsNot Nothing Then
            Dim customExportData As XmlSection = Util.CreateSection(_CUSTOM_EXPORT_DATA, document)
            CustomizeDataForExportProvider.Save(customExportData)
            modelSection.AddChildSection(customExportData)
        End If
    End Sub

    ''' <summary>
    ''' Writes the method form: version 2 with the Expression/ExpressionType labels that
    ''' OpenFromMethod uses to pick its labels; the template and report parameters save straight
    ''' into this section, not into child sections.
    ''' </summary>
    Friend Overridable Sub SaveToMethod(ByVal modelSection As XmlSection)
        If Not String.IsNullOrEmpty(_hashValue) Then
            modelSection.AddChildNode(_NODE_HASH_VALUE, _hashValue, XmlSectionValueNodeType.StringCData)
        End If

        modelSection.AddChildNode("Version", 2)
        modelSection.AddChildNode("Expression", _model, XmlSectionValueNodeType.StringCData)
        modelSection.AddChildNode("ExpressionType", _modelType.ToString(), XmlSectionValueNodeType.StringCData)
        _parametersTemplate.Save(modelSection)
        _reportParameters.Save(modelSection)

        CustomizeDataForExportProvider.SaveToMethod(modelSection)
    End Sub

    ''' <summary>
    ''' Wraps the SaveToMethod output in a standalone "Model" section on a new XmlDocument, with
    ''' Name, Type (the derived ModelType()) and Definition attributes, the last being PreDefined or
    ''' UserDefined.
    ''' </summary>
    Friend Function GetModelSection() As XmlSection
        Dim result = Util.CreateSection(_NODE_MODEL, New XmlDocument())
        result.AddAttribute("Name", _modelName)
        result.AddAttribute("Type", Me.ModelType().ToString())
        If IsPreDefined() Then
            result.AddAttribute("Definition", "PreDefined")
        Else
            result.AddAttribute("Definition", "UserDefined")
        End If
        SaveToMethod(result)

        Return result
    End Function

    ''' <summary>
    ''' Counterpart of SaveToMethod. Only user-defined models read the expression, the type and the
    ''' report parameters from the method; predefined ones keep what their library definition
    ''' supplied and take only the hash and the template from it.
    ''' </summary>
    Protected Friend Overridable Sub OpenFromMethod(ByVal modelSection As XmlSection)

        If modelSection.ContainsSetting(_NODE_HASH_VALUE) Then
            _hashValue = modelSection.GetString(_NODE_HASH_VALUE)
        Else
            _hashValue = Nothing
        End If

        If IsUserDefined() Then

            Dim version As Integer
            ' A section without a Version is treated as version 1, which stores the
            ' Formula/FormulaType labels.
            If modelSection.ContainsSetting("Version") Then
                version = modelSection.GetInteger("Version")
            Else
                version = 1
            End If

            Dim expressionLabel As String
            Dim expressionTypeLabel As String
            If version > 1 Then
                ' version 2, expression and expression type is stored
                expressionLabel = "Expression"
                expressionTypeLabel = "ExpressionType"
            Else
                ' version 1 formula and formula type is stored
                expressionLabel = "Formula"
                expressionTypeLabel = "FormulaType"
            End If
            _model = modelSection.GetString(expressionLabel)
            ' StringToModelType accepts both numeric codes and enum names.
            _modelType = StringToModelType(modelSection.GetString(expressionTypeLabel))

        End If

        _parametersTemplate.Open(modelSection)

        If IsUserDefined() Then
            _reportParameters.Open(modelSection)

        End If

        CustomizeDataForExportProvider.OpenFromMethod(modelSection, ModelType(), Me)
    End Sub

    ''' <summary>
    ''' Writes the model name, the 1-based index, the description and the global affinity/rate
    ''' constants. Precedence: a global KD is written alone; otherwise kd is written if present and
    ''' a global ka ends the search; otherwise numbered names are scanned from 1. Example: globals
    ''' KD1 and KD2 write both and stop at 3; globals kd1, ka1, kd2 and ka2 write all four; if kd1
    ''' exists but ka1 does not, kd1 is written and the scan stops.
    ''' </summary>
    Friend Sub ShareThermodynamicData(ByVal fitSection As XmlSection)
        fitSection.AddChildNode(_NODE_MODEL_NAME, _modelName, XmlSectionValueNodeType.StringCData)
        fitSection.AddChildNode(_NODE_INDEX, _index + 1)
        fitSection.AddChildNode(_NODE_DESCRIPTION, _fitDescription, XmlSectionValueNodeType.StringCData)
        Dim parameterValue As Double
        If GetThermodynamicParameter(_KD_AFFINITY, parameterValue) Then
            fitSection.AddChildNode(_KD_AFFINITY, parameterValue)
            Return
        End If

        If GetThermodynamicParameter(_KD, parameterValue) Then fitSection.AddChildNode(_KD, parameterValue)
        If GetThermodynamicParameter(_KA, parameterValue) Then
            fitSection.AddChildNode(_KA, parameterValue)
            Return
        End If

        Dim suffixIndex As Integer = 1

        ' Scans suffixes 1, 2, ... and stops at the first suffix where neither KDn nor kan is
        ' found as a global template parameter.
        While True
            Dim found As Boolean = False
            If GetThermodynamicParameter(_KD_AFFINITY & suffixIndex.ToString(), parameterValue) Then
                fitSection.AddChildNode(_KD_AFFINITY & suffixIndex.ToString(), parameterValue)
                found = True
            End If

            If Not found Then
                If GetThermodynamicParameter(_KD & suffixIndex.ToString(), parameterValue) Then fitSection.AddChildNode(_KD & suffixIndex.ToString(), parameterValue)
                If GetThermodynamicParameter(_KA & suffixIndex.ToString(), parameterValue) Then
                    fitSection.AddChildNode(_KA & suffixIndex.ToString(), parameterValue)
                    found = True
                End If
            End If

            If Not found Then Exit While

            suffixIndex += 1

        End While
    End Sub

    ''' <summary>
    ''' Succeeds only for a global template parameter with this exact-case name; the value comes
    ''' from the first fitted entry of that name found by GetAnyParameter.
    ''' </summary>
    Private Function GetThermodynamicParameter(ByVal parameterName As String, ByRef parameterValue As Double) As Boolean
        Dim parameterTemplate As TemplateParameterItem = GetTemplateParameter(parameterName, False)

        If parameterTemplate Is Nothing Then Return False
        If Not parameterTemplate.IsGlobal Then Return False

        Dim parameter As FittedParameterItem = GetAnyParameter(parameterName)
        parameterValue = parameter.Value
        Return True
    End Function

    ''' <summary>
    ''' Copies this instance's state into the instance passed as source; the template, the fitted
    ''' parameters, the report parameters, the adjustment results and the export provider are given
    ''' copies made by their Clone methods. _modelDescription, _onlyWithPlusPackage and _curveSet
    ''' are not copied here.
    ''' </summary>
    Protected Sub Clone(ByVal source As ModelBase)
        source._modelName = _modelName
        source._model = _model
        source._variable = _variable
        source._modelType = _modelType
        source._parametersTemplate = _parametersTemplate.Clone()
        source._parameters = New Dictionary(Of String, FittedParameterItem)(StringComparer.InvariantCultureIgnoreCase)
        For Each key As String In _parameters.Keys
            Dim p As FittedParameterItem = _parameters(key)
            source._parameters.Add(key, p.Clone())
        Next key
        source._reportParameters = _reportParameters.Clone()
        source._chi2 = _chi2
        source._constRmaxExpression = _constRmaxExpression
        If _adjustmentResults IsNot Nothing Then
            source._adjustmentResults = _adjustmentResults.Clone()
        Else
            source._adjustmentResults = Nothing
        End If
        source._fitSuccessful = _fitSuccessful
        source._index = _index
        source._fitDescription = _fitDescription
        source._hashValue = _hashValue
        source.CustomizeDataForExportProvider = CustomizeDataForExportProvider.Clone
    End Sub

    ''' <summary>
    ''' Loads a model definition from a library section: the Name attribute, the OnlyInPlusPackage
    ''' flag (False when absent), the expression and type, the variable, the description, the
    ''' template and the report parameters. The labels for version 2 or version 1 are chosen by
    ''' whether an Expression node exists.
    ''' </summary>
    Protected Overridable Sub ReadModelFromXML(ByVal modelSection As XmlSection)

        _modelName = modelSection.GetAttribute("Name").InnerText

        If modelSection.GetString("OnlyInPlusPackage") Is Nothing Then
            _onlyWithPlusPackage = False
        Else
            _onlyWithPlusPackage = modelSection.GetBoolean("OnlyInPlusPackage")
        End If

        Dim expressionLabel As String
        Dim expressionTypeLabel As String

        If modelSection.ContainsSetting("Expression") Then
            ' version 2, model expression and expression type stored
            expressionLabel = "Expression"
            expressionTypeLabel = "ExpressionType"
        Else
            'version 1, model formula and formula type stored
            expressionLabel = "Formula"
            expressionTypeLabel = "FormulaType"
        End If

        _model = modelSection.GetString(expressionLabel)
        _modelType = StringToModelType(modelSection.GetString(expressionTypeLabel))
        _variable = modelSection.GetString("Variable")
        _modelDescription = modelSection.GetString(_NODE_DESCRIPTION)

        _parametersTemplate.Open(modelSection)
        _reportParameters.Open(modelSection)

        ' The hash of the whole definition's XML text goes with the model into saved fits and
        ' methods through Save and SaveToMethod.
        _hashValue = Util.GetMd5Hash(modelSection.ToXml)

    End Sub

    ''' <summary>
    ''' Renders the derived class's report and parameter grids off-screen and exports them into a
    ''' "Fit" section; when export customization is available, only the customized "Export Data"
    ''' table is written.
    ''' </summary>
    Friend Function Export2XML() As XmlSection
        Dim doc As New XmlDocument()

        Dim result As XmlSection = Util.CreateSection("Fit", doc)

        result.AddChildNode(_NODE_MODEL, _modelName, XmlSectionValueNodeType.StringCData)
        result.AddChildNode(_NODE_DESCRIPTION, _fitDescription, XmlSectionValueNodeType.StringCData)

        Dim gridReport As GridControl = New GridControl()
        DisplayReportParameters(gridReport)

        Dim gridParameter As GridControl = New GridControl()
        DisplayParameters(gridParameter)
        If CustomizeDataForExportProvider.IsDataForExportGridAvailable Then
            Dim gridDataForExport As GridControl = New GridControl()
            ' The provider is initialised from the grids only while it has no parameters, so a
            ' customization already loaded by Open or OpenFromMethod is kept.
            If CustomizeDataForExportProvider.GetParameterCount() = 0 Then
                CustomizeDataForExportProvider.Init(gridParameter, gridReport)
                CustomizeDataForExportProvider.ApplyColumnDefinitions()
            End If
            CustomizeDataForExportProvider.UpdateDataForExportGrid(gridDataForExport, _curveSet, ModelType())
            ExportGrid2XML(result, "Export Data", gridDataForExport)
            gridDataForExport.Dispose()
        Else
            ExportGrid2XML(result, "Report", gridReport)
            ExportGrid2XML(result, _SECTION_PARAMETERS, gridParameter)
        End If
        gridReport.Dispose()
        gridParameter.Dispose()

        Return result
    End Function

    ''' <summary>
    ''' Row 0 and column 0 hold the headers; body cells become tab-separated text, one line per row,
    ''' each ending in a line feed. Only a cell whose Tag is a Double gives a value (invariant
    ''' format); any other cell leaves an empty field. Example: a 2x2 body with Tags 1.5 and text in
    ''' row 1, nothing and 3 in row 2 gives the lines "1.5" plus an empty field, then an empty field
    ''' plus "3".
    ''' </summary>
    Private Sub ExportGrid2XML(ByVal section As XmlSection, ByVal title As String, ByVal grid As GridControl)
        With grid

            If .RowCount = 0 Then Exit Sub

            Dim colHeaders As New StringCollection()
            For i As Integer = 1 To .ColCount
                colHeaders.Add(.Item(0, i).Text)
            Next

            Dim rowHeaders As New StringCollection()
            For i As Integer = 1 To .RowCount
                rowHeaders.Add(.Item(i, 0).Text)
            Next

            Dim ts As New StringBuilder()
            For row As Integer = 1 To .RowCount
                For col As Integer = 1 To .ColCount
                    If TypeOf .Item(row, col).Tag Is Double Then
                        Dim t As Double = CType(.Item(row, col).Tag, Double)
                        ts.Append(t.ToString(NumberFormatInfo.InvariantInfo))
                    End If
                    ts.Append(vbTab)
                Next
                ' Drops the tab appended after the last column of the row.
                ts.Length -= 1
                ts.Append(vbLf)
            Next


            Dim node As XmlElement = Table2ExportXML.Table2XML(title, colHeaders, rowHeaders, ts.ToString())
            section.AddChildSection(Util.CreateSection(node))
        End With
    End Sub

    ''' <summary>
    ''' Writes the model and description rows, then the same tables as Export2XML to the worksheet;
    ''' the report and parameter tables are separated by a move to the next row.
    ''' </summary>
    Friend Sub Export2Excel(ByVal workSheet As ExportToExcel.ExcelWorkSheet)

        workSheet.InsertEmptyRows(1)
        workSheet.InsertText("Model:")
        workSheet.InsertText(_modelName)
        workSheet.GotoNextRow()
        workSheet.InsertText("Description:")
        workSheet.InsertText(_fitDescription)
        workSheet.InsertEmptyRows(1)

        Dim gridReport As GridControl = New GridControl()
        DisplayReportParameters(gridReport)

        Dim gridParameter As GridControl = New GridControl()
        DisplayParameters(gridParameter)
        Dim gridDataForExport As GridControl = New GridControl()
        If CustomizeDataForExportProvider.IsDataForExportGridAvailable Then
            If CustomizeDataForExportProvider.GetParameterCount() = 0 Then
                CustomizeDataForExportProvider.Init(gridParameter, gridReport)
                CustomizeDataForExportProvider.ApplyColumnDefinitions()
            End If
            CustomizeDataForExportProvider.UpdateDataForExportGrid(gridDataForExport, _curveSet, ModelType())
            ExportGrid2Excel(workSheet, "Export Data", gridDataForExport)
        Else
            ExportGrid2Excel(workSheet, "Report", gridReport)
            workSheet.GotoNextRow()
            ExportGrid2Excel(workSheet, _SECTION_PARAMETERS, gridParameter)
        End If
        gridReport.Dispose()
        gridParameter.Dispose()
        gridDataForExport.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the title row, then every cell including the header row and column, one worksheet row
    ''' per grid row. A Double in Tag is formatted with the current culture, unlike the invariant
    ''' XML export; any other cell writes its display text.
    ''' </summary>
    Private Sub ExportGrid2Excel(ByVal workSheet As ExportToExcel.ExcelWorkSheet, ByVal title As String, ByVal grid As GridControl)
        workSheet.InsertTextRow(title)

        With grid

            ' A grid with no rows still gets its title row, because the title is written before
            ' this check.
            If .RowCount = 0 Then Exit Sub

            For row As Integer = 0 To .RowCount
                For col As Integer = 0 To .ColCount
                    If TypeOf .Item(row, col).Tag Is Double Then
                        Dim t As Double = CType(.Item(row, col).Tag, Double)
                        workSheet.InsertText(t.ToString(NumberFormatInfo.CurrentInfo))
                    Else
                        workSheet.InsertText(.Item(row, col).Text)
                    End If
                Next col
                workSheet.GotoNextRow()
            Next row
        End With
    End Sub

    ''' <summary>
    ''' Adds the model name and a five-column parameter table. A parameter mapped to anything other
    ''' than Nada shows the mapping under "Attach to" and an empty start value; otherwise its start
    ''' expression shows and "Attach to" is blank. Positive-constrained parameters get "(positive)"
    ''' after the fit mode.
    ''' </summary>
    Friend Sub ToPreview(ByRef txtGen As EvalItemPreviewGenerator)
        txtGen.AddRow(_NODE_MODEL)
        txtGen.AddIndentedRow("Name:", _modelName)

        txtGen.AddIndentedRow("Parameters:")
        txtGen.BeginTable(5, True)
        Dim col As New StringCollection()
        col.AddRange(New String() {"Name", "Fit", "Start value", "Attach to", "Unit"})

        txtGen.AddTableRow(col)

        For Each tp As TemplateParameterItem In _parametersTemplate
            col.Clear()
            col.Add(tp.Name)
            If tp.IsPositive Then
                col.Add(tp.FitAsString & " (positive)")
            Else
                col.Add(tp.FitAsString)
            End If
            If tp.MapTo = PrmMapTo.Nada Then
                col.Add(tp.StartValueExpression)
                col.Add("")
            Else
                col.Add("")
                col.Add(tp.MapTo.ToString())
            End If
            col.Add(tp.Unit)

            txtGen.AddTableRow(col)
        Next

        txtGen.EndTable()
        txtGen.AddEmptyRow()
        If CustomizeDataForExportProvider IsNot Nothing Then
            CustomizeDataForExportProvider.ToPreview(txtGen)
        End If
    End Sub

    ''' <summary>
    ''' Maps the numeric codes "1" to "4" to Bivariate, Analytic, Linear and Implicit; anything else
    ''' goes to Enum.Parse, which accepts member names and numeric text and throws on unrecognised
    ''' input.
    ''' </summary>
    Friend Shared Function StringToModelType(ByVal str As String) As MathModelType
        Select Case str
            Case "1"
                Return MathModelType.Bivariate
            Case "2"
                Return MathModelType.Analytic
            Case "3"
                Return MathModelType.Linear
            Case "4"
                Return MathModelType.Implicit
            Case Else
                Return CType([Enum].Parse(GetType(MathModelType), str), MathModelType)
        End Select
    End Function
#End Region

#End Region

End Class 'end of class ModelBase
