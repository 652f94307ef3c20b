' Base class for kinetics and affinity fit models. It holds the model expression and type, a
' template describing each parameter, the fitted values with their standard errors, the report
' parameters and the chi-square of the last fit. Derived classes supply the steps that add curve
' sets, prepare, fit and display results. The shared state is saved to and restored from an
' evaluation section (Save/Open), a method section (SaveToMethod/OpenFromMethod) and a model
' definition (ReadModelFromXML). Fitted values live in one dictionary under composite keys built
' by ParameterKey, and the lookup, serialization and thermodynamic export code all depend on that
' key layout.
#Region " Imports "

Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Math
Imports System.Data
Imports System.Globalization

Imports Syncfusion.Windows.Forms.Grid

Imports Solrato.Math
Imports Solrato.Math.Fitting
Imports Solrato.DateAndTime
Imports Solrato.UnitConverter
Imports Solrato.XmlManagement
Imports Solrato.ObjectManagement
Imports Solrato.Framework.Logging
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Helpers
Imports Solrato.X100.SharedModules.Language
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules.Messaging
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Windows.Forms
Imports System.Windows.Forms

#End Region

#Region "ModelBase"

Public MustInherit Class ModelBase

#Region " Constants "
    Private Const _NODE_MODEL_NAME As String = "ModelName"
    Private Const _NODE_MODEL As String = "Model"
    Private Const _NODE_MODEL_TYPE As String = "ModelType"
    Private Const _NODE_INDEX As String = "Index"
    Private Const _NODE_DESCRIPTION As String = "Description"
    Private Const _NODE_CHI2 As String = "Chi2"
    Private Const _SECTION_PARAMETERS_TEMPLATE As String = "ParametersTemplate"
    Private Const _SECTION_PARAMETERS As String = "Parameters"
    Private Const _NODE_REPORT_PARAMETERS As String = "ReportParameters"
    Private Const _KD As String = "kd"
    Private Const _KA As String = "ka"
    Private Const _KD_AFFINITY As String = "KD"

#End Region

#Region " Member variables "

    Protected _modelName As String
    Protected _modelDescription As String
    Protected _model As String
    Protected _variable As String
    Protected _modelType As Solrato.Math.ModelType
    Protected _parametersTemplate As TemplateParameterListItem = New TemplateParameterListItem
    ''' <summary>
    ''' Keys are "subset:cycle:name" or "subset:name" strings from ParameterKey and are compared
    ''' case-insensitively, so "0:ka" and "0:KA" are the same entry; Clone rebuilds the dictionary
    ''' with the same comparer to keep that behaviour.
    ''' </summary>
    Protected _parameters As Dictionary(Of String, FittedParameterItem) = _
                        New Dictionary(Of String, FittedParameterItem)(StringComparer.InvariantCultureIgnoreCase)
    Protected _reportParameters As ReportParameterListItem = New ReportParameterListItem
    Protected _chi2 As Double
    Protected _fitSuccessful As Boolean
    Protected _curveSet As CurveSetItem
    Protected _index As Integer
    Protected _fitDescription As String = ""
    ''' <summary>
    ''' Set only by ReadModelFromXML; ModelCreatorItem uses it to hide the model when the plus
    ''' package is not active.
    ''' </summary>
    Private _onlyWithPlusPackage As Boolean

#End Region

#Region " Constructors "

    Public Sub New()
        ' NaN marks a model that has no fit result yet.
        _chi2 = Double.NaN
    End Sub

#End Region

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


    ''' <summary>
    ''' A negative chi-square is shown as "N/A". NaN is not less than zero, so an unfitted model
    ''' returns NaN converted to text through the implicit Double-to-String conversion.
    ''' </summary>
    Public ReadOnly Property Chi2() As String
        Get
            If (_chi2 < 0) Then
                Return "N/A"
            Else
                Return _chi2
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets fit convergence
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FitSuccessful() As Boolean
        Get
            Return _fitSuccessful
        End Get
        Set(ByVal Value As Boolean)
            _fitSuccessful = Value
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
        Set(ByVal Value As Integer)
            _index = Value
        End Set
    End Property

    Public Property FitDescription() As String
        Get
            ' A null description is reported as an empty string so callers can concatenate or
            ' compare it without a null check.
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

    Public Property CurveSet() As CurveSetItem
        Get
            Return _curveSet
        End Get
        Set(ByVal Value As CurveSetItem)
            _curveSet = Value
        End Set
    End Property

    ''' <summary>
    ''' The list label uses a 1-based number: index 0, name "Langmuir" and no description gives "1.
    ''' Langmuir", and with description "run A" it gives "1.  Langmuir - run A".
    ''' </summary>
    Public Overrides Function ToString() As String
        If (_fitDescription Is Nothing) Then
            Return _index + 1 & ".  " & _modelName
        ElseIf _fitDescription = "" Then
            Return _index + 1 & ".  " & _modelName
        Else
            Return _index + 1 & ".  " & _modelName & " - " & _fitDescription
        End If

    End Function

    Public Overridable ReadOnly Property ParametersTemplate() As TemplateParameterListItem
        Get
            Return _parametersTemplate
        End Get
    End Property

    Friend Function IsUserDefined() As Boolean
        Return Not IsPreDefined()
    End Function

    Friend Function GetParameterNames() As String()
        ' The array is sized to the template count and filled in the template's enumeration order.
        Dim parameterNames(_parametersTemplate.Count - 1) As String
        Dim i As Integer = 0

        For Each item As TemplateParameterItem In _parametersTemplate
            parameterNames(i) = item.Name
            i += 1
        Next

        Return parameterNames
    End Function

    ''' <summary>
    ''' Used to access the _parameters collection with some abstraction.
    ''' Returns the key by which a parameter is stored in the _parameters collection,
    ''' given an index, cycleName and parameterName.
    ''' </summary>
    ''' <param name="subsetIndex"></param>
    ''' <param name="cyclename"></param>
    ''' <param name="parameterName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ParameterKey(ByVal subsetIndex As Integer, ByVal cyclename As String, ByVal parameterName As String) As String
        ' Example: subset 2, cycle "C1", parameter "ka" gives "2:C1:ka". GetParameterNameFromKey
        ' takes the text after the last colon, so parameter names must not contain ':'.
        Return subsetIndex.ToString & ":" & cyclename & ":" & parameterName
    End Function

    ''' <summary>
    ''' Returns the key by which a global parameter is stored in a _parameters collection,
    ''' given an index and parameterName.
    ''' </summary>
    ''' <param name="subsetIndex"></param>
    ''' <param name="parameterName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ParameterKey(ByVal subsetIndex As Integer, ByVal parameterName As String) As String
        ' Global parameters have no cycle part: subset 2 and "ka" give "2:ka".
        Return subsetIndex.ToString & ":" & parameterName
    End Function

    Friend Function GetParameterNameFromKey(ByVal key As String) As String
        ' Example: "2:C1:ka" gives "ka". A key without any colon makes LastIndexOf return -1, so
        ' the whole key is returned.
        Return key.Substring(key.LastIndexOf(":") + 1)
    End Function

    Friend Function GetParameter(ByVal subsetIndex As Integer, ByVal cycleName As String, ByVal parameterName As String) As FittedParameterItem
        Dim key As String = ParameterKey(subsetIndex, cycleName, parameterName)
        ' The dictionary indexer throws KeyNotFoundException when no parameter was stored under
        ' the built key.
        Return _parameters(key)
    End Function

    ''' <summary>
    ''' Gets a fitted parameter with a given cycleName, subsetIndex, parameterName and injectionIndex.
    ''' </summary>
    ''' <param name="subsetIndex"></param>
    ''' <param name="cycleName"></param>
    ''' <param name="parameterName"></param>
    ''' <param name="injectionIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetParameter(ByVal subsetIndex As Integer, ByVal cycleName As String, ByVal parameterName As String, ByVal injectionIndex As Integer) As FittedParameterItem
        ' Per-injection parameters carry a "#n" suffix on the name: "ka" with injection 3 in
        ' subset 0, cycle "C1" is looked up as "0:C1:ka#3".
        Dim parameterNameWithInjectionIndex As String = parameterName & "#" & injectionIndex.ToString
        Dim key As String = ParameterKey(subsetIndex, cycleName, parameterNameWithInjectionIndex)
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
    ''' Matches on the last key segment only and returns the first hit in dictionary order, so with
    ''' several subsets or cycles the entry returned is whichever is enumerated first.
    ''' Injection-suffixed keys such as "0:C1:ka#3" end in "ka#3" and never match "ka". Returns
    ''' Nothing when no key matches.
    ''' </summary>
    Friend Function GetAnyParameter(ByVal parameterName As String) As FittedParameterItem
        For Each key As String In _parameters.Keys
            Dim extractedKey As String = key.Substring(key.LastIndexOf(":") + 1)
            If extractedKey = parameterName Then
                Return _parameters(key)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Case correct check.
    ''' </summary>
    ''' <param name="templateParameterName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Function GetTemplateParameter(ByVal templateParameterName As String, ByVal ignoreCase As Boolean) As TemplateParameterItem
        ' The caller chooses between an exact-case and a case-insensitive name match; the first
        ' template entry that matches is returned, or Nothing.
        For Each templateParam As TemplateParameterItem In _parametersTemplate
            If String.Compare(templateParam.Name, templateParameterName, ignoreCase) = 0 Then
                Return templateParam
            End If
        Next
        Return Nothing
    End Function

    Protected Sub GetNumberOfParameters(ByRef numberOfGlobalParameters As Integer, ByRef numberOfLocalParameters As Integer, ByRef numberOfConstantParameters As Integer)
        numberOfGlobalParameters = 0
        numberOfLocalParameters = 0
        numberOfConstantParameters = 0

        ' Each template entry counts in only the first category it belongs to, checked in the
        ' order global, local, constant; entries in none of the three are not counted.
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

    ''' <summary>
    ''' A NaN value means no start value was supplied. An empty parameter dictionary returns False.
    ''' </summary>
    Protected Function AtLeastOneParameterIsMissingStartValue() As Boolean
        For Each fittedParam As FittedParameterItem In _parameters.Values
            If Double.IsNaN(fittedParam.Value) Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region " MustOveride Methods "

    ''' <summary>
    ''' Contract for derived models: attach curve sets, prepare (optionally showing a parameters
    ''' dialog), fit, show results and report parameters, clone, and state their mode and whether
    ''' they are predefined.
    ''' </summary>
    Protected Friend MustOverride Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
    Friend MustOverride Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As Form, ByRef message As String) As Boolean
    Protected Friend MustOverride Function Fit(ByVal fitModel As FitModelControl, ByRef message As String) As Boolean
    Protected Friend MustOverride Sub DisplayResults(ByVal fitControl As FitControl)
    Protected Friend MustOverride Function Clone() As ModelBase
    Friend MustOverride Function ModelType() As EnumsAndHelp.KineticsAffinityMode
    Friend MustOverride Function IsPreDefined() As Boolean
    Protected MustOverride Sub DisplayReportParameters(ByVal reportGrid As GridControl)

#End Region

#Region " Open/Save "

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="modelSection"></param>
    ''' <param name="curveSet"></param>
    ''' <remarks></remarks>
    Protected Friend Overridable Sub Open(ByVal modelSection As XmlSection, ByVal curveSet As CurveSetItem)
        Dim versionNo As Integer = modelSection.GetInteger("Version")

        _index = modelSection.GetInteger(_NODE_INDEX)
        _model = modelSection.GetString(_NODE_MODEL)

        Dim tempString As String = modelSection.GetString(_NODE_MODEL_TYPE)
        ' The type is stored by enum name, as Save writes it with ToString; a name that is not an
        ' enum member makes Enum.Parse throw.
        _modelType = CType([Enum].Parse(GetType(Solrato.Math.ModelType), tempString), Solrato.Math.ModelType)

        _fitDescription = modelSection.GetString(_NODE_DESCRIPTION)

        _chi2 = modelSection.GetDouble(_NODE_CHI2)
        _parametersTemplate = New TemplateParameterListItem
        Dim parametersTemplateSection As XmlSection = modelSection.GetSection(_SECTION_PARAMETERS_TEMPLATE)
        ' The template is read from the "ParametersTemplate" child section that Save writes.
        _parametersTemplate = New TemplateParameterListItem(parametersTemplateSection)

        Dim parameterString As String = modelSection.GetString(_SECTION_PARAMETERS)
        ' The text has the form "key|value|stderr;key|value|stderr", as written by Save. Each row
        ' is split on '|': the full key is kept as the dictionary key, and its last segment
        ' becomes the parameter's name.
        Dim tokenizer As StringTokenizer = New StringTokenizer(parameterString, _
                                                               New Char() {";"c}, _
                                                               False)

        Dim row As String
        Dim parameter As FittedParameterItem
        Dim tokens() As String
        While (tokenizer.HasMoreTokens())
            row = tokenizer.GetNextToken()
            tokens = row.Split(New Char() {"|"c})
            ' Numbers are parsed with the invariant culture to match Save, so a file written on a
            ' comma-decimal system reads back the same.
            parameter = New FittedParameterItem(GetParameterNameFromKey(tokens(0)), _
                                                Double.Parse(tokens(1), NumberFormatInfo.InvariantInfo), _
                                                Double.Parse(tokens(2), NumberFormatInfo.InvariantInfo))
            ' Entries are added to whatever is already in _parameters; a key that is already
            ' present makes Dictionary.Add throw.
            _parameters.Add(tokens(0), parameter)
        End While

        _reportParameters = New ReportParameterListItem
        parameterString = modelSection.GetString(_NODE_REPORT_PARAMETERS)
        ' An empty node means no report parameters. Otherwise each ';'-separated token is passed
        ' to the ReportParameterItem constructor, mirroring ReportParameterItem.Save in Save.
        If parameterString <> "" Then
            Dim tokens2() As String = parameterString.Split(New Char() {";"c})
            For Each token As String In tokens2
                _reportParameters.Add(New ReportParameterItem(token))
            Next
        End If


        _curveSet = curveSet
    End Sub

    Protected Friend Overridable Sub Save(ByVal modelSection As XmlSection)
        modelSection.AddChildNode("Version", 1)
        modelSection.AddChildNode(_NODE_INDEX, _index)
        modelSection.AddChildNode(_NODE_MODEL, Model, XmlSectionValueNodeType.CDataSection)
        modelSection.AddChildNode(_NODE_MODEL_TYPE, _modelType.ToString, XmlSectionValueNodeType.CDataSection)
        modelSection.AddChildNode(_NODE_DESCRIPTION, _fitDescription, XmlSectionValueNodeType.CDataSection)
        modelSection.AddChildNode(_NODE_CHI2, _chi2)
        ' The template goes into its own "ParametersTemplate" child section, which Open later
        ' locates with GetSection.
        Dim templateSection As XmlSection = New XmlSection("<ParametersTemplate></ParametersTemplate>")
        _parametersTemplate.Save(templateSection)
        modelSection.AddChildSection(templateSection)


        ' Example: one parameter "0:ka" with value 1000 and standard error 5 produces
        ' "0:ka|1000|5". Invariant formatting keeps '.' as the decimal separator whatever the
        ' user's culture.
        Dim str As New StringBuilder
        For Each key As String In _parameters.Keys
            Dim parameter As FittedParameterItem = _parameters(key)
            str.Append(key & "|" & parameter.Value.ToString(NumberFormatInfo.InvariantInfo) & _
                              "|" & parameter.StandardError.ToString(NumberFormatInfo.InvariantInfo) & _
                              ";")
        Next
        ' Drops the trailing ";" separator; with no parameters the text stays empty.
        If str.Length > 0 Then str.Remove(str.Length - 1, 1)
        modelSection.AddChildNode(_SECTION_PARAMETERS, str.ToString, XmlSectionValueNodeType.CDataSection)

        Dim token As ReportParameterItem
        str = New StringBuilder
        ' The Count check keeps Remove from running on an empty builder; the result is the tokens
        ' joined by ';', which Open splits again.
        If _reportParameters.Count > 0 Then
            For Each token In _reportParameters
                str.Append(token.Save & ";")
            Next
            str.Remove(str.Length - 1, 1)
        End If
        modelSection.AddChildNode(_NODE_REPORT_PARAMETERS, str.ToString, XmlSectionValueNodeType.CDataSection)
    End Sub

#End Region

#Region " Open/Save method "

    Friend Sub SaveToMethod(ByVal modelSection As XmlSection)
        modelSection.AddChildNode("Expression", _model, XmlSectionValueNodeType.CDataSection)
        ' The type is written as its integer value; OpenFromMethod turns it back with
        ' StringToModelType, which handles numeric text.
        modelSection.AddChildNode("ExpressionType", CInt(_modelType))

        'Xml serialization of settings data for future use when modidy script has been created
        _parametersTemplate.Save(modelSection)
        _reportParameters.Save(modelSection)
    End Sub


    Friend Sub OpenFromMethod(ByVal modelSection As XmlSection)
        ' Predefined models keep their built-in expression, type and report parameters. Only
        ' user-defined models take these from the method. The template is replaced by the
        ' method's in both cases.
        If IsUserDefined() Then
            _model = modelSection.GetString("Expression")
            _modelType = StringToModelType(modelSection.GetString("ExpressionType"))
        End If
        _parametersTemplate = New TemplateParameterListItem(modelSection)
        If IsUserDefined() Then _reportParameters.Open(modelSection)

    End Sub
#End Region


    ''' <summary>
    ''' Writes the model name, 1-based index and description, then the first set of global affinity
    ''' or rate constants found. A global "KD" wins. Otherwise global "kd" and "ka" are written, and
    ''' if there is no global "ka", numbered names are probed from 1 upward: KD&lt;n&gt;, or else
    ''' kd&lt;n&gt; and ka&lt;n&gt;. For example, with globals kd1, ka1 and kd2, the output is kd1,
    ''' ka1 and kd2, and the loop stops at n = 2 because neither KD2 nor ka2 exists.
    ''' </summary>
    Friend Sub ShareThermodynamicData(ByVal fitSection As XmlSection)
        fitSection.AddChildNode(_NODE_MODEL_NAME, _modelName, XmlSectionValueNodeType.CDataSection)
        fitSection.AddChildNode(_NODE_INDEX, _index + 1)
        fitSection.AddChildNode(_NODE_DESCRIPTION, _fitDescription, XmlSectionValueNodeType.CDataSection)
        Dim parameterValue As Double
        If GetThermodynamicParameter(_KD_AFFINITY, parameterValue) Then
            'Global parameter based kinetic name: "KD"
            fitSection.AddChildNode(_KD_AFFINITY, parameterValue)
        Else
            If GetThermodynamicParameter(_KD, parameterValue) Then
                'Global parameter based kinetics name: "kd"
                fitSection.AddChildNode(_KD, parameterValue)
            End If
            If GetThermodynamicParameter(_KA, parameterValue) Then
                'Global parameter based kinetics name: "ka"
                fitSection.AddChildNode(_KA, parameterValue)
            Else
                Dim subsetIndexWith1 As Integer = 1
                While (True)
                    Dim success As Boolean = False
                    If GetThermodynamicParameter(_KD_AFFINITY & subsetIndexWith1.ToString, parameterValue) Then
                        fitSection.AddChildNode(_KD_AFFINITY & subsetIndexWith1.ToString, parameterValue)
                        success = True
                    End If
                    If Not success Then
                        If GetThermodynamicParameter(_KD & subsetIndexWith1.ToString, parameterValue) Then
                            fitSection.AddChildNode(_KD & subsetIndexWith1.ToString, parameterValue)
                        End If
                        If GetThermodynamicParameter(_KA & subsetIndexWith1.ToString, parameterValue) Then
                            fitSection.AddChildNode(_KA & subsetIndexWith1.ToString, parameterValue)
                            success = True
                        End If
                    End If
                    ' A number is continued past only if KD<n> or ka<n> was found; kd<n> on its
                    ' own is written but ends the probing.
                    If Not success Then Exit While
                    subsetIndexWith1 += 1
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' The template lookup is case-sensitive, so "KD" (affinity) and "kd" (dissociation rate) stay
    ''' distinct even though _parameters ignores case. The value comes from GetAnyParameter, so once
    ''' the template names the parameter as global, a fitted entry with that name is expected to
    ''' exist.
    ''' </summary>
    Private Function GetThermodynamicParameter(ByVal parameterName As String, ByRef parameterValue As Double) As Boolean
        Dim templateParam As TemplateParameterItem = GetTemplateParameter(parameterName, False)
        If Not templateParam Is Nothing AndAlso templateParam.IsGlobal Then
            Dim fittedParam As FittedParameterItem = GetAnyParameter(parameterName)
            parameterValue = fittedParam.Value
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Called by derived Clone implementations to copy the base state into a new instance.
    ''' Template, fitted parameters and report parameters are copied through their own Clone methods
    ''' so edits to the copy do not reach the source. _curveSet, _modelDescription and
    ''' _onlyWithPlusPackage are not copied here.
    ''' </summary>
    Protected Sub Clone(ByVal clone As ModelBase)
        clone._modelName = _modelName
        clone._model = _model
        clone._variable = _variable
        clone._modelType = _modelType
        clone._parametersTemplate = _parametersTemplate.Clone
        clone._parameters = New Dictionary(Of String, FittedParameterItem)(StringComparer.InvariantCultureIgnoreCase)
        For Each key As String In _parameters.Keys
            Dim fittedParameterItem As FittedParameterItem = _parameters.Item(key)
            clone._parameters.Add(key, fittedParameterItem.Clone)
        Next
        clone._reportParameters = _reportParameters.Clone
        clone._chi2 = _chi2
        clone._fitSuccessful = _fitSuccessful
        clone._index = _index
        clone._fitDescription = _fitDescription
    End Sub

#Region " Open from file "

    ''' <summary>
    ''' Reads a model definition. A missing OnlyInPlusPackage node (GetString returns Nothing) means
    ''' the model is available without the plus package. Template and report parameters are opened
    ''' into the existing instances.
    ''' </summary>
    Protected Overridable Sub ReadModelFromXML(ByVal modelSection As XmlSection)
        _modelName = modelSection.GetAttribute("Name").InnerText
        If modelSection.GetString("OnlyInPlusPackage") Is Nothing Then
            _onlyWithPlusPackage = False
        Else
            _onlyWithPlusPackage = modelSection.GetBoolean("OnlyInPlusPackage")
        End If

        _modelType = StringToModelType(modelSection.GetString("ExpressionType"))
        _model = modelSection.GetString("Expression")
        _variable = modelSection.GetString("Variable")
        _modelDescription = modelSection.GetString(_NODE_DESCRIPTION)
        _parametersTemplate.Open(modelSection)
        _reportParameters.Open(modelSection)
    End Sub

    ''' <summary>
    ''' Writes a model and description header, then renders the report parameters into a temporary
    ''' grid through the derived DisplayReportParameters and copies that grid cell by cell.
    ''' </summary>
    Friend Sub Export2Excel(ByVal workSheet As X100.SharedModules.ExportToExcel.ExcelWorkSheet)
        workSheet.InsertEmptyRows(1)
        workSheet.InsertText("Model:")
        workSheet.InsertText(_modelName)
        workSheet.GotoNextRow()
        workSheet.InsertText("Description:")
        workSheet.InsertText(_fitDescription)
        workSheet.InsertEmptyRows(1)

        Dim grid As New Syncfusion.Windows.Forms.Grid.GridControl
        DisplayReportParameters(grid)

        With grid
            ' An empty grid leaves only the header rows on the sheet.
            If .RowCount = 0 Then Exit Sub
            ' Both loops run from 0 to the count inclusive, so indices 0 through RowCount and 0
            ' through ColCount are all exported.
            For row As Integer = 0 To .RowCount
                For col As Integer = 0 To .ColCount
                    ' Cells whose Tag holds a Double are written from that value in the current
                    ' culture instead of from the cell's display text.
                    If TypeOf (.Item(row, col).Tag) Is Double Then
                        Dim valued As Double = CType(.Item(row, col).Tag, Double)
                        workSheet.InsertText(valued.ToString(System.Globalization.NumberFormatInfo.CurrentInfo))
                    Else
                        workSheet.InsertText(.Item(row, col).Text)
                    End If
                Next
                workSheet.GotoNextRow()
            Next
        End With

    End Sub

    ''' <summary>
    ''' The codes "1" to "4" are mapped explicitly. Any other text goes to Enum.Parse, which accepts
    ''' member names or numeric values and throws on anything else.
    ''' </summary>
    Friend Shared Function StringToModelType(ByVal str As String) As Solrato.Math.ModelType
        Select Case (str)
            Case "1"
                Return Solrato.Math.ModelType.System_Event1
            Case "2"
                Return Solrato.Math.ModelType.System_Event2
            Case "3"
                Return Solrato.Math.ModelType.System_Event3
            Case "4"
                Return Solrato.Math.ModelType.Custom_Event4
            Case Else
                Return [Enum].Parse(GetType(Solrato.Math.ModelType), str)
        End Select
    End Function

#End Region

End Class

#End Region
