' Fits one-dimensional affinity models of response against molar concentration, with one fitted
' curve per subset of a curve set. Parameters are stored per subset under keys built from the
' subset index and the parameter name. They are seeded from the template start values, fitted
' together in a single Expression, and written back by the same subset index. The fitted results
' are then drawn as chart curves, a parameter grid and a report grid. The calls run in order:
' AddCurveSet, then Prepare, then Fit, then DisplayResults. The pre-defined model creates its
' parameters in Prepare after checking the concentrations, while the user-defined model creates
' them in AddCurveSet.
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports Solrato.Math
Imports Solrato.Controls
Imports Solrato.Math.ModelFit
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Framework.Commands
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports System.Globalization
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Math.ExpressionEvaluator
Imports System.Drawing
Imports Solrato.X100.SharedModules
Imports Solrato.Math.ModelFit.PanelFilterControls
Imports System.IO
Imports System.Reflection
Imports Solrato.XmlManagement

''' <summary>
''' Base for affinity models whose expression text in _model is evaluated against the single
''' independent variable named in _variable.
''' </summary>
Public MustInherit Class ModelAffinity
    Inherits ModelBase

    ''' <summary>Constructor</summary>
    Public Sub New()
        ' The name "Conc" set below is the variable that the Expression in Fit and the chart
        ' expression string in DisplayResults substitute concentrations into.
        _modelType = Solrato.Math.ModelType.OneDimensional
        _variable = "Conc"
    End Sub

    ''' <summary>
    ''' Adds the curve set to be fitted.
    ''' </summary>
    ''' <param name="curveSet">Curve set whose subsets will be fitted.</param>
    ''' <param name="message">Returns error message when <see langword="false"/> is returned as function result.</param>
    ''' <returns><see langword="true"/> if ok else <see langword="false"/>.</returns>
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
        ' The base version only keeps the reference and never fails. Creating the parameters is
        ' left to the subclasses: the user-defined model does it right after this call, the
        ' pre-defined model does it in Prepare.
        _curveSet = curveSet
        Return True
    End Function

    ''' <summary>
    ''' Initialize <c>_parameters</c> after adding subset (which generates Max Response
    ''' in case of User-Defined model.  For other models will initialize user definable
    ''' parameters like KD in the case of 1:1 binding)
    ''' </summary>
    Protected Sub InitParameters()

        Dim subset As SampleSubSetItem
        Dim key As String
        Dim prm As FittedParameterItem
        Dim arrChannel1 As Double() = Nothing
        Dim arrChannel2 As Double() = Nothing
        Dim dblConc As Double
        Dim i As Integer
        
        ' The first pass creates every entry before any value is set, so GetParameter in the
        ' second pass finds each key. For example, 2 subsets and 3 template parameters give 6
        ' entries.
        For i = 0 To _curveSet.NoSubsets - 1
            subset = _curveSet.GetSubset(i)
            For Each prmTemplate As TemplateParameterItem In _parametersTemplate
                key = ParameterKey(i, prmTemplate.Name)
                _parameters.Add(key, New FittedParameterItem(prmTemplate.Name))
            Next
        Next
        ' In the second pass each subset gets its own start value, so an expression-based start
        ' value can differ from curve to curve.
        For i = 0 To _curveSet.NoSubsets - 1
            subset = _curveSet.GetSubset(i)
            For Each prmTemplate As TemplateParameterItem In _parametersTemplate
                prm = GetParameter(i, prmTemplate.Name)
                ' An empty start expression gives NaN, which marks the value as not yet given.
                If prmTemplate.StartValueExpression = "" Then
                    prm.Value = Double.NaN
                ElseIf Double.TryParse(prmTemplate.StartValueExpression, Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, dblConc) Then
                    prm.Value = dblConc
                Else
                    ' Any other text is treated as an expression over this subset's data. The
                    ' concentration array (arrChannel2) is passed first and the response array
                    ' second, matching the x/y order used by FitCurve in Fit.
                    subset.GetResponseVsMolarConcentration(arrChannel1, arrChannel2)
                    prm.Value = CurveMathUtil.CurveCalcChar(prmTemplate.StartValueExpression, arrChannel2, arrChannel1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Calculates the fit.
    ''' </summary>
    ''' <param name="fitModel">Instance of FitControl that contains fit.</param>
    ''' <param name="message">Returns error message when <see langword="false"/> is returned as function result.</param>
    ''' <returns><see langword="true"/> if ok else <see langword="false"/>.</returns>
    Protected Friend Overrides Function Fit(ByVal fitModel As FitModelControl, ByRef message As String) As Boolean

        ' This constant is used only to word the error message; the curve limit itself is checked
        ' inside BeginFit, which reports it as CurveCount.
        Const MaxNumberOfCurves As Integer = 64
        Dim iteration As Integer
        Dim arrChannel1 As Double() = Nothing
        Dim arrChannel2 As Double() = Nothing
        Dim key As String
        Dim prm As FittedParameterItem

        Dim currentFitControl As FitControl = fitModel.FitControl

        ' One Expression holds all curves, and each template parameter is declared once with its
        ' fit flag and positivity constraint.
        Dim expression As New Expression(_model, _variable)
        Dim curve As FitCurve
        For Each param As TemplateParameterItem In _parametersTemplate
            expression.AddParameter(param.Name, param.Fit, param.IsPositive)
        Next

        ' Curves are added in subset index order, with concentration as x and response as y. The
        ' results are later read back through expression.Parameters(i) with the same index, so
        ' this order must match.
        For k As Integer = 0 To _curveSet.NoSubsets - 1
            Dim ss As SampleSubSetItem = _curveSet.GetSubset(k)
            ss.GetResponseVsMolarConcentration(arrChannel1, arrChannel2)
            curve = New FitCurve(arrChannel2, arrChannel1)

            For Each prmTemplate As TemplateParameterItem In _parametersTemplate
                key = ParameterKey(k, prmTemplate.Name)
                prm = _parameters(key)
                curve.AddParameter(prmTemplate.Name, prm.Value)
            Next

            expression.AddCurve(curve)
        Next

        ' Only the parameter-count and curve-count failures of BeginFit become user messages; any
        ' other math exception is passed on to the caller.
        Try
            expression.BeginFit()
        Catch ex As SolratoMathException
            Select Case ex.Type
                Case SolratoMathExceptionType.ParameterCount
                    message = "There are too many parameters for kinetics evaluation."
                    Return False
                Case SolratoMathExceptionType.CurveCount
                    message = "The maximum number of curves for kinetics evaluation is <VAR>.".Replace("<VAR>", MaxNumberOfCurves.ToString)
                    Return False
                Case Else
                    Throw
            End Select
        End Try

        fitModel.ProgressLabelText = ""

        Try
            ' The loop polls the fit. It succeeds when DoIteration returns True or the user
            ' accepts the current values, and it fails when the user aborts. Application.DoEvents
            ' lets the form process the button clicks that set AcceptFit or AbortFit, and the 100
            ' ms sleep spaces out the polls.
            Do
                If expression.DoIteration(iteration) Or fitModel.AcceptFit Then
                    _fitSuccessful = True
                    Exit Do
                ElseIf fitModel.AbortFit Then
                    _fitSuccessful = False
                    Exit Do
                Else
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(100)
                End If
            Loop
        Catch ex As SolratoMathException
            ' A math error during iteration is reported as a failed fit with a hint about start
            ' values. The Finally block below calls EndFit on every path, including a rethrown
            ' exception.
            If ex.Type = SolratoMathExceptionType.Math Then
                message = "Calculating fit failed due to a math error." & vbCrLf & _
                          "Please check initial values for parameters."
                _fitSuccessful = False
            Else
                Throw
            End If
        Finally
            expression.EndFit()
        End Try

        ' When the fit is aborted, message is left unchanged, and _parameters and _chi2 keep their
        ' earlier values.
        If Not _fitSuccessful Then
            Return False
        End If

        ' The fitted value and standard error are copied back to the entry for the same subset
        ' index. The names reported by the expression must match the template names, because
        ' GetParameter looks them up by name.
        For i As Integer = 0 To _curveSet.NoSubsets - 1
            Dim subset As SampleSubSetItem = _curveSet.GetSubset(i)
            For Each fittedParam As FitCurveParameter In expression.Parameters(i)
                prm = GetParameter(i, fittedParam.Name)
                prm.Value = fittedParam.Value
                prm.StandardError = fittedParam.StandardError
            Next
        Next

        ' Chi2 is stored here because the last column of the report grid shows it.
        _chi2 = expression.Chi2
        Return True

    End Function

    ''' <summary>
    ''' Displays the result after a fit has been calculated on the <paramref name="fitControl"/>.
    ''' </summary>
    ''' <param name="fitControl">Instance of FitControl that is used to display the results.</param>
    Protected Friend Overrides Sub DisplayResults(ByVal fitControl As FitControl)
        Dim key As String
        Dim prm As FittedParameterItem
        Dim expression As String

        Dim arrChannel1 As Double() = Nothing
        Dim arrChannel2 As Double() = Nothing

        With fitControl
            .ShowQCTabPage = False
            .ShowResidualsTab = False
            ' BeginUpdate and EndUpdate around the rebuild let the chart redraw once, after all
            ' curves are added.
            .Chart.BeginUpdate()

            'clear the chart and build the Curve list
            .ClearChart()
            .SetChartMode(EnumsAndHelp.KineticsAffinityMode.Affinity)

            Dim color As Color

            For Each subset As SampleSubSetItem In _curveSet
                ' A single curve uses Color.Empty, the chart's default colour. With several
                ' subsets, the colour comes from the subset index, so the data points and the
                ' fitted curve of one subset share a colour.
                If _curveSet.NoSubsets = 1 Then
                    color = Color.Empty
                Else
                    color = KineticsAffinity.GetColor(subset.SubsetIndex)
                End If
                subset.DisplayRptResponseVsMolarConcentration(.Chart, color)

                ' Builds a pipe-separated text such as model|Conc|KD=1E-08|Rmax=12.5. Str always
                ' writes a period as the decimal point and puts a leading space before
                ' non-negative numbers; Trim removes that space.
                expression = _model & "|" & _variable
                For Each paramName As String In GetParameterNames()
                    key = ParameterKey(subset.SubsetIndex, paramName)
                    prm = _parameters(key)
                    expression += "|" & prm.Name & "=" & Str(prm.Value).Trim
                Next

                subset.GetResponseVsMolarConcentration(arrChannel1, arrChannel2)

                ' The drawn curve spans the smallest to the largest concentration of this subset.
                Dim min1 As Double = Double.MaxValue
                Dim max1 As Double = Double.MinValue
                For Each value As Double In arrChannel2
                    If value < min1 Then
                        min1 = value
                    End If
                    If value > max1 Then
                        max1 = value
                    End If
                Next

                ' When every concentration is the same, for example all 5E-08, the range would be
                ' empty, so it becomes 0 to 5E-08.
                If min1 = max1 Then
                    min1 = 0
                End If

                If _curveSet.NoSubsets = 1 Then
                    .Chart.CreateExpressionCurve("Req vs C", expression, min1, max1, color)
                Else
                    .Chart.CreateExpressionCurve("Curve " & CStr(subset.SubsetNumber), expression, min1, max1, color)
                End If
            Next
            .Chart.EndUpdate()

            DisplayParameters(fitControl)
            DisplayReportParameters(fitControl.ReportGrid)
        End With
    End Sub

    ''' <summary>
    ''' Lays out the grid as one header row, an optional row 1 for global parameters, and then one
    ''' row per subset. Each global or local parameter takes two columns (the value and its
    ''' statistic), and each constant takes one. For example, a global KD, a local Rmax and a
    ''' constant offset give 2+2+2... no: 2+2+1 = 5 columns.
    ''' </summary>
    Private Sub DisplayParameters(ByVal fitControl As FitControl)
        Dim ctrlParameterGrid As GridControl = fitControl.ParametersGrid

        Dim noGlobals As Integer
        Dim noLocals As Integer
        Dim noConstants As Integer
        GetNumberOfParameters(noGlobals, noLocals, noConstants)

        Dim bGlobalsDisplayedInFirstRow As Boolean

        If noGlobals > 0 Then
            bGlobalsDisplayedInFirstRow = True
        Else
            bGlobalsDisplayedInFirstRow = False
        End If

        With ctrlParameterGrid
            .BeginUpdate()
            .ClearCells(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), True)
            .Selections.Clear()

            .ColCount = 2 * noGlobals + 2 * noLocals + noConstants

            If bGlobalsDisplayedInFirstRow Then
                ' Each subset holds one entry per template parameter, so the division gives the
                ' number of subsets. For example, 9 entries over 3 templates give 3 rows, or 4
                ' when a globals row is added.
                .RowCount = 1 + CInt(_parameters.Count / _parametersTemplate.Count)
            Else
                .RowCount = CInt(_parameters.Count / _parametersTemplate.Count)
            End If

            .Item(0, 0).Text = " "
            .Item(1, 0).Text = " "

            'display parameter names
            Dim i As Integer = 1
            ' Each header cell stores the parameter's Format in its Tag, which the value cells
            ' read back. The statistic header shows SE or T according to the global FitStatistics
            ' setting. The column index advances exactly as colNo does in the filling loop below.
            For Each prmTemplate As TemplateParameterItem In _parametersTemplate
                If prmTemplate.Unit = "" Then
                    .Item(0, i).Text = prmTemplate.Name
                Else
                    .Item(0, i).Text = prmTemplate.Name & " (" & prmTemplate.Unit & ")"
                End If
                .Item(0, i).Tag = prmTemplate.Format
                If prmTemplate.IsGlobal Or prmTemplate.IsLocal Then
                    i = i + 1
                    Select Case EvaluationItemBase.FitStatistics
                        Case FitStatistics.StandardError
                            .Item(0, i).Text = "SE(" & prmTemplate.Name & ")"
                        Case FitStatistics.TValue
                            .Item(0, i).Text = "T(" & prmTemplate.Name & ")"
                    End Select
                End If
                i = i + 1
            Next

            Dim colNo As Integer = 1
            Dim rowNo As Integer
            If bGlobalsDisplayedInFirstRow Then
                rowNo = 2
            Else
                rowNo = 1
            End If

            ' The whole grid starts gray and only the cells that receive values turn white, so
            ' unused cells, such as global columns in the curve rows, stay gray.
            .BackColor = Color.LightGray
            For iSubset As Integer = 0 To _curveSet.NoSubsets - 1
                Dim curveSubsetItem As SampleSubSetItem = _curveSet.GetSubset(iSubset)

                .Item(rowNo, 0).Text = "Curve " & CStr(iSubset + 1)
                Dim prm As FittedParameterItem
                For Each prmTemplate As TemplateParameterItem In _parametersTemplate
                    If prmTemplate.IsGlobal Then
                        ' rowNo equals 2 only while the first subset is processed, so global
                        ' values are taken from subset 0 and written once into row 1. For later
                        ' subsets the statistic column is skipped by the extra increment.
                        If rowNo = 2 Then 'then display global parameters
                            prm = GetParameter(iSubset, prmTemplate.Name)
                            ' The FittedParameterItem default property is called with the format
                            ' kept in the header's Tag to produce the display text.
                            .Item(1, colNo).Text = prm(CType(.Item(0, colNo).Tag, EnumsAndHelp.PrmFormat))
                            .Item(1, colNo).BackColor = Color.White
                            colNo = colNo + 1
                            Select Case EvaluationItemBase.FitStatistics
                                Case FitStatistics.StandardError
                                    .Item(1, colNo).Text = prm.FormattedStandardError
                                Case FitStatistics.TValue
                                    .Item(1, colNo).Text = prm.FormattedTValue
                            End Select
                            .Item(1, colNo).BackColor = Color.White
                        Else
                            colNo = colNo + 1
                        End If
                    Else
                        prm = GetParameter(iSubset, prmTemplate.Name)
                        If prmTemplate.IsLocal Then
                            .Item(rowNo, colNo).Text = prm(CType(.Item(0, colNo).Tag, EnumsAndHelp.PrmFormat))
                            .Item(rowNo, colNo).BackColor = Color.White
                            colNo = colNo + 1
                            Select Case EvaluationItemBase.FitStatistics
                                Case FitStatistics.StandardError
                                    .Item(rowNo, colNo).Text = prm.FormattedStandardError
                                Case FitStatistics.TValue
                                    .Item(rowNo, colNo).Text = prm.FormattedTValue
                            End Select
                            .Item(rowNo, colNo).BackColor = Color.White
                        ElseIf prmTemplate.IsConstant Then
                            .Item(rowNo, colNo).Text = prm(CType(.Item(0, colNo).Tag, EnumsAndHelp.PrmFormat))
                            .Item(rowNo, colNo).BackColor = Color.White
                        End If
                    End If

                    ' This increment moves past the value column. For global and local parameters
                    ' the statistic column was already stepped over above, giving two columns
                    ' each, which matches ColCount.
                    colNo = colNo + 1
                Next
                colNo = 1
                rowNo = rowNo + 1
            Next

            ' The curve-label column is hidden when there is only one curve.
            .HideCols(0) = (_curveSet.NoSubsets = 1)

            .ColWidths.ResizeToFit(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), GridResizeToFitOptions.IncludeHeaders)
            .EndUpdate()
            .Refresh()
        End With
    End Sub

    ''' <summary>Displays results in report table on the fit control</summary>
    ''' <param name="reportGrid">Specifies grid on FitControl to display report data</param>
    Protected Overrides Sub DisplayReportParameters(ByVal reportGrid As GridControl)

        Dim unknownVars As StringCollection = Nothing

        With reportGrid
            If _reportParameters.Count = 0 Then
                .RowCount = 0
                Return
            End If

            .BeginUpdate()
            .ClearCells(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), True)
            .Selections.Clear()

            .ColCount = _reportParameters.Count + 1 ' Last column will be Chi2
            .RowCount = 1 'First row contains calculation colum headers

            Dim expEval As New ExpressionEvaluator
            Dim bMultiRow As Boolean = False
            'Find out if we have to display a separate row for each response
            Dim counter1 As Integer = 1
            ' The first pass classifies each report parameter. A definition that uses only global
            ' parameters gives the same value for every curve, so it stays FitTogether with one
            ' value in row 1. Any local or constant variable makes it SeparateFits and adds a row
            ' per curve.
            For Each reportParameter As ReportParameterItem In _reportParameters
                .Item(0, counter1).Tag = ParameterFit.FitTogether
                Dim unknownFunctions As StringCollection = Nothing
                expEval.FindUnknownFunctionsAndVariables(reportParameter.Definition, unknownFunctions, unknownVars)
                ' For each variable, check whether they refer to local, global or constant parameters (all except the hard coded ones)
                For Each unknownVar As String In unknownVars
                    Dim FittedTemplate As TemplateParameterItem = GetTemplateParameter(unknownVar, True)
                    If FittedTemplate.IsLocal Or FittedTemplate.IsConstant Then
                        bMultiRow = True
                        .Item(0, counter1).Tag = ParameterFit.SeparateFits
                    End If
                Next
                counter1 += 1
            Next

            If bMultiRow Then
                ' Row 1 holds the single values and rows 2 to N+1 hold the values per curve. For
                ' example, 3 subsets give RowCount 4.
                .RowCount = 1 + _curveSet.NoSubsets 'Add row for each response
            End If

            .Item(0, 0).Text = " " 'First column has params title, hide it headers
            .Item(1, 0).Text = " "

            'Display Report Parameter names on top
            counter1 = 1
            For Each reportParameter As ReportParameterItem In _reportParameters
                .Item(0, counter1).Text = reportParameter.Name
                counter1 += 1
            Next
            ' ChrW(178) is the superscript two.
            .Item(0, counter1).Text = "Chi" & ChrW(178) & " " + "(RU" & ChrW(178) & ")"

            If bMultiRow Then
                Dim groupCounter As Integer = 0
                Dim rowCounter As Integer = 2
                For Each bindingGroup As SampleSubSetItem In _curveSet
                    .Item(rowCounter, 0).Text = "Curve " & CStr(groupCounter + 1)
                    groupCounter += 1
                    rowCounter += 1
                Next
            End If

            .HideCols(0) = _curveSet.NoSubsets = 1
            .BackColor = Color.LightGray

            ' The second pass evaluates each definition once per subset, after filling the unknown
            ' variables from that subset's fitted parameters. The variables are cleared each time
            ' so no value carries over from the previous curve.
            counter1 = 1
            For Each reportParameter As ReportParameterItem In _reportParameters
                expEval.Variables.Clear()
                Dim unknownFunctions As StringCollection = Nothing
                expEval.FindUnknownFunctionsAndVariables(reportParameter.Definition, unknownFunctions, unknownVars)

                Dim groupCounter As Integer = 0
                Dim rowCounter As Integer = 2
                For Each bindingGroup As SampleSubSetItem In _curveSet
                    expEval.Variables.Clear()
                    'For each variable, check whether they refer to local, or global parameters (all except the hard coded ones)
                    For Each unknownVar As String In unknownVars
                        Dim fittedParameter As FittedParameterItem = GetParameter(groupCounter, unknownVar)
                        expEval.SetVariableValue(unknownVar, fittedParameter.Value)
                    Next
                    Dim value As Double = expEval.EvaluateNumber(reportParameter.Definition)

                    ' A FitTogether parameter is written only from subset 0, into row 1, and Exit
                    ' For leaves the subset loop. A SeparateFits parameter is written into rows 2
                    ' onward.
                    If CType(.Item(0, counter1).Tag, ParameterFit) = ParameterFit.FitTogether Then
                        .Item(1, counter1).Text = reportParameter(value)
                        ' The raw Double is kept in Tag next to the formatted text, so the number
                        ' stays available without parsing the text.
                        .Item(1, counter1).Tag = value
                        .Item(1, counter1).BackColor = Color.White
                        Exit For
                    Else
                        .Item(rowCounter, counter1).Text = reportParameter(value)
                        .Item(rowCounter, counter1).Tag = value
                        .Item(rowCounter, counter1).BackColor = Color.White
                        rowCounter += 1
                    End If
                    groupCounter += 1
                Next
                counter1 += 1
            Next

            ' ColCount equals the number of report parameters plus one, which is also where
            ' counter1 ends after the loop, so row 1 of the last column receives Chi² rounded to
            ' _CHI2_DIGITS significant digits.
            .Item(1, .ColCount).Text = SharedModules.NumberFormatter.FormatToSignificantDigits(_chi2, _CHI2_DIGITS, Nothing)
            .Item(1, .ColCount).Tag = _chi2
            .Item(1, counter1).BackColor = Color.White

            .ColWidths.ResizeToFit(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), GridResizeToFitOptions.IncludeHeaders)
            .EndUpdate()
            .Refresh()
        End With
    End Sub

    ''' <summary>Returns model type as <see cref="EnumsAndHelp.KineticsAffinityMode"/></summary>
    Friend Overrides Function ModelType() As EnumsAndHelp.KineticsAffinityMode
        ' Every affinity model reports Affinity mode, which DisplayResults also passes to
        ' SetChartMode.
        Return EnumsAndHelp.KineticsAffinityMode.Affinity
    End Function

    
End Class

''' <summary>
''' Class for pre-defined (built-in) models for affinity evaluations.
''' </summary>
Public MustInherit Class ModelAffinityPreDefined
    Inherits ModelAffinity

    ''' <summary>
    ''' The protected constructor means only derived built-in models can create instances.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Reads the model definition from an embedded XML resource.
    ''' </summary>
    ''' <param name="model">Specifies name of derived class which will also be name of XML ResourceName</param>
    Protected Sub ReadFromXML(ByVal model As Type, ByVal embeddedResourceXMLName As String)
        ' The resource is looked up using the namespace of the given type as a prefix to the name.
        Dim stream As Stream = model.Assembly.GetManifestResourceStream(model, embeddedResourceXMLName)
        Dim xml As String
        Using reader As New StreamReader(stream)
            xml = reader.ReadToEnd()
        End Using

        Dim xmlSection As XmlSection = New XmlSection(xml)
        ' The whole XML text is wrapped in an XmlSection and passed to the inherited reader, which
        ' fills in the model definition.
        MyBase.ReadModelFromXML(xmlSection)
    End Sub

    ''' <summary>
    ''' Returns True
    ''' </summary>
    Friend Overrides Function IsPreDefined() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Does necessary preparations before a fit.
    ''' </summary>
    ''' <param name="allowParametersDialog">Must be <see langword="false"/> for pre-defined models.</param>
    ''' <param name="parametersDialogOwner">Not used for pre-defined models.</param>
    ''' <param name="message">Returns error message when <see langword="false"/> is returned as function result.</param>
    ''' <returns><see langword="true"/> if ok else <see langword="false"/>.</returns>
    Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, _
                                      ByVal parametersDialogOwner As Form, _
                                      ByRef message As String) As Boolean

        ' The check runs before InitParameters, so parameters are created only for curve sets that
        ' pass. allowParametersDialog and parametersDialogOwner are not used here.
        If Not VerifyCurveSet(message) Then
            Return False
        Else
            InitParameters()
            Return True
        End If
    End Function

    Private Function VerifyCurveSet(ByRef message As String) As Boolean
        Dim arrChannel1 As Double() = Nothing
        Dim arrChannel2 As Double() = Nothing
        ' One list is reused and cleared for each subset.
        Dim uniqueValues As New List(Of Double)

        For Each subset As SampleSubSetItem In _curveSet
            subset.GetResponseVsMolarConcentration(arrChannel1, arrChannel2)
            uniqueValues.Clear()

            ' Distinct values are counted by exact Double equality. For example, 10, 10, 20, 40
            ' give 3 values and pass, while 10, 10, 20 give 2 and fail.
            For Each concValue As Double In arrChannel2
                If Not uniqueValues.Contains(concValue) Then
                    uniqueValues.Add(concValue)
                End If
            Next concValue

            ' The check stops at the first subset that fails. The wording refers to Rmax only when
            ' there are several curves.
            If uniqueValues.Count < 3 Then
                If _curveSet.NoSubsets = 1 Then
                    message = "At least three unique concentrations are necessary."
                Else
                    message = "At least three unique concentrations are necessary for each Rmax."
                End If
                Return False
            End If
        Next
        Return True
    End Function

End Class


''' <summary>
''' Class for user-defined models for affinity evaluations
''' </summary>
Public Class ModelAffinityUserDefined
    Inherits ModelAffinity

    ''' <summary>
    ''' Creates new user-defined model
    ''' </summary>
    ''' <param name="modelName">Name of model to create</param>
    Public Sub New(ByVal modelName As String)
        ' Only the name is set here; the definition stays empty until it is filled in elsewhere.
        _modelName = modelName
    End Sub

    ''' <summary>
    ''' Creates new user defined model by reading definition from an XML string.
    ''' </summary>
    ''' <param name="modelSection">XmlSection for UserDefinedModel to read.</param>
    Friend Sub New(ByVal modelSection As XmlSection)
        ' The definition comes entirely from the given section.
        ReadModelFromXML(modelSection)
    End Sub

    ''' <summary>
    ''' Adds a curve subset to the model and also initializes model parameters.
    ''' </summary>
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
        If Not MyBase.AddCurveSet(curveSet, message) Then
            Return False
        Else
            ' Parameters are created as soon as the curve set is stored, so Prepare can check them
            ' and the dialog can edit them.
            InitParameters()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Does necessary preparations before a fit.
    ''' </summary>
    ''' <param name="allowParametersDialog">Specifies whether to allow the system to show
    ''' a dialog box asking for missing parameter start values if these are missing.</param>
    ''' <param name="parametersDialogOwner">Specifies the owner window for the parameters dialog that may be shown.</param>
    ''' <param name="message">Returns error message when <see langword="false"/> is returned as function result.</param>
    ''' <returns><see langword="true"/> if ok else <see langword="false"/>.</returns>
    Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, _
                                      ByVal parametersDialogOwner As Form, _
                                      ByRef message As String) As Boolean
        ' When every parameter already has a start value the model is ready. Otherwise the dialog
        ' decides: OK succeeds, and cancelling fails without setting message. When no dialog is
        ' allowed, an error message is returned instead.
        If Not AtLeastOneParameterIsMissingStartValue() Then
            Return True
        ElseIf allowParametersDialog Then
            Dim dialog As New ParametersDialog(Me)
            If dialog.DoModal(parametersDialogOwner) = DialogResult.OK Then
                Return True
            Else
                Return False
            End If
        Else
            message = "At least one parameter is missing start value"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Clones the call instance.
    ''' </summary>
    ''' <returns>A new instance that is a copy of the call instance.</returns>
    Protected Friend Overrides Function Clone() As ModelBase
        ' A new instance with the same name is passed to the inherited Clone overload to be filled
        ' in.
        Dim copy As New ModelAffinityUserDefined(_modelName)
        Clone(copy)
        Return copy
    End Function

    ''' <summary>
    ''' Returns False
    ''' </summary>
    Friend Overrides Function IsPreDefined() As Boolean
        Return False
    End Function

End Class
