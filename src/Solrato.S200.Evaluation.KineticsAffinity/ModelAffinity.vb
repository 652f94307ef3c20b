' Fits a concentration-dependent affinity model across a set of curves, one per sample subset, and
' shows the outcome in a chart and three grids. AddCurveSet stores the curve set. InitParameters
' then creates one FittedParameterItem per subset and template parameter, keyed by ParameterKey,
' and seeds it from its start expression; an empty constant Rmax can be replaced by an adjusted
' value instead. Fit seeds an iterative fit with those values, then writes back values, standard
' errors and chi². DisplayResults draws the chart, parameter grid, report grid and export grid, in
' that order. Report rows whose names start with a tab are the constant-Rmax rows, and each member
' handles them separately.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Threading
Imports Solrato.Math
Imports Solrato.Math.ModelFit
Imports Solrato.Math.ExpressionEvaluator
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.SharedModules
Imports Syncfusion.Windows.Forms.Grid

Public MustInherit Class ModelAffinity
    Inherits ModelBase
    ''' <summary>
    ''' Marks the report rows added by AppendConstRmaxReport. Those rows hold display text rather
    ''' than an expression, so the rebuild, the report grid and NonSpecialReportParameters all check
    ''' for this prefix. The prefix is stripped before the name is shown.
    ''' </summary>
    Private Const _SPECIAL_PREFIX As String = ControlChars.Tab

    ''' <summary>
    ''' The model works against concentration. "Conc" is the independent-variable name passed to
    ''' Expression in Fit and placed first in the qualifier strings built by DisplayChart and
    ''' GetCurveFit.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        _modelType = Solrato.Math.MathModelType.CONC
        _variable = "Conc"
        DisplayQualityIndicators = True
        DisplayResultIndicators = True
    End Sub

    ''' <summary>
    ''' Works in two passes over the subsets. The first pass creates every entry; for example, 3
    ''' subsets and 2 template parameters give 6 entries. The second pass fills in start values. It
    ''' has to be a separate pass because GetParameter looks entries up and they must all exist
    ''' first. Fit and the display methods read these entries by key, so this must run after
    ''' AddCurveSet and before them.
    ''' </summary>
    Protected Sub InitParameters()
        Dim subset As SampleSubSetItem
        Dim key As String
        Dim tmpParametrName As String
        Dim tmpParameterValue As Double
        Dim xArray() As Double = Nothing
        Dim yArray() As Double = Nothing

        'Clear the old parameters
        _parameters.Clear()

        'Fill _parameters for affinity
        For subsetIndex = 0 To _curveSet.NoSubsets - 1
            subset = _curveSet.GetSubset(subsetIndex)
            For Each tmpParameter As TemplateParameterItem In _parametersTemplate
                tmpParametrName = tmpParameter.Name
                key = ParameterKey(subsetIndex, tmpParameter.Name)
                _parameters.Add(key, New FittedParameterItem(tmpParametrName))
            Next
        Next

        'Set initial parameters
        For subsetIndex = 0 To _curveSet.NoSubsets - 1
            subset = _curveSet.GetSubset(subsetIndex)
            For Each tmpParameter As TemplateParameterItem In _parametersTemplate
                Dim fittedParameter As FittedParameterItem = GetParameter(subsetIndex, tmpParameter.Name)
                Dim startValueExpression As String = Nothing
                Dim AdjustValue As System.Func(Of Double, Double) = Nothing
                GetExpressionAndAdjustment(tmpParameter, startValueExpression, AdjustValue)

                Dim evaluatedValue As Double
                ' An empty expression gives NaN, which still goes through AdjustValue. The default
                ' adjustment passes NaN on unchanged.
                If String.IsNullOrEmpty(startValueExpression) Then
                    evaluatedValue = Double.NaN
                Else
                    ' A plain number is parsed with the invariant culture, so "1e-6" means the
                    ' same under any UI decimal separator. Anything that does not parse is treated
                    ' as an expression and evaluated over this subset's own data arrays.
                    If Double.TryParse(startValueExpression, Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpParameterValue) Then
                        evaluatedValue = tmpParameterValue
                    Else
                        subset.GetResponseVsMolarConcentration(xArray, yArray)
                        evaluatedValue = CurveMathUtil.CurveCalcChar(startValueExpression, yArray, xArray)
                    End If
                End If

                ' AdjustValue does nothing unless constant-Rmax adjustment applies. When it does,
                ' each call also replaces AdjustmentResults and rebuilds the tab-prefixed report
                ' rows, so after the loop those rows describe the last subset processed.
                fittedParameter.Value = AdjustValue(evaluatedValue)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns both results through ByRef arguments: the expression to evaluate, and a function
    ''' that turns its evaluated number into the stored start value.
    ''' </summary>
    Private Sub GetExpressionAndAdjustment(ByVal templateParameter As TemplateParameterItem, ByRef startValueExpression As String, ByRef AdjustValue As System.Func(Of Double, Double))
        ' check for constant Rmax expression and replace it if we need to adjust Rmax
        startValueExpression = templateParameter.StartValueExpression

        AdjustValue = Function(v As Double) v ' default, no-op

        ' IsConstantRmax only matches an Rmax that is constant and has an empty start expression.
        ' A constant Rmax with an explicit start value keeps it untouched. When AdjustmentSettings
        ' is Nothing, the identity adjustment stays in place.
        If IsConstantRmax(templateParameter) AndAlso (Not AdjustmentSettings Is Nothing) Then
            ' Without a molecular weight, the expression is not substituted and stays empty, so
            ' InitParameters stores NaN for this parameter.
            Dim mw As Double? = _curveSet.GetMolecularWeight

            If Not String.IsNullOrEmpty(ConstRmaxExpression) AndAlso mw.HasValue Then
                startValueExpression = ConstRmaxExpression

                ' The lambda captures mw and _curveSet and only runs later, when InitParameters
                ' applies it to the evaluated ConstRmaxExpression. A Nothing result from
                ' CalculateAdjustedRmax yields NaN; otherwise FinalRmax becomes the parameter's
                ' start value.
                AdjustValue = Function(constRmax As Double) As Double
                                  AdjustmentResults = AdjustmentSettings.CalculateAdjustedRmax( _
                                      constRmax, _curveSet.GetFirstFileNumber, _
                                      _curveSet.GetFirstCurveName, mw.Value, _curveSet.GetAverageCycleNumber)
                                  AppendConstRmaxReport()
                                  If AdjustmentResults Is Nothing Then
                                      Return Double.NaN
                                  End If
                                  Return AdjustmentResults.FinalRmax
                              End Function
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds four report rows describing the Rmax adjustment. It is only reached through the
    ''' adjustment lambda, which is only built when AdjustmentSettings is not Nothing, so the
    ''' Me.AdjustmentSettings reads below do not meet Nothing.
    ''' </summary>
    Private Sub AppendConstRmaxReport()
        'Adjust the reports for the currently displayed curve set
        Dim adjustedRmaxStr As String
        If Not AdjustmentResults Is Nothing Then
            ' Formats to one decimal in the current culture; for example, 12.345 becomes "12.3",
            ' or "12,3" in cultures that use a comma.
            adjustedRmaxStr = AdjustmentResults.AdjustedRmax.ToString("0.0", NumberFormatInfo.CurrentInfo)
        Else
            adjustedRmaxStr = "N/A" ' Can occur for erroneous data
        End If

        Dim adjustmentEnabled As String
        Dim positiveControlName As String
        Dim positiveControlFitFunction As String
        If Me.AdjustmentSettings.AdjustmentEnabled Then
            adjustmentEnabled = "Yes"
            positiveControlName = Me.AdjustmentSettings.PositiveControlName
            positiveControlFitFunction = Me.AdjustmentSettings.ModelName
        Else
            adjustmentEnabled = "No"
            positiveControlName = "N/A"
            positiveControlFitFunction = "N/A"
        End If

        ' Remove any previous constant Rmax rows.
        ' Note that _reportParameters is recreated upon each fit, so this sub can be called repeatedly and it
        ' will recreate the constant Rmax rows.
        _reportParameters = New ReportParameterListItem(_reportParameters.Where( _
            Function(r As ReportParameterItem) Not r.Name.StartsWith(_SPECIAL_PREFIX, StringComparison.Ordinal)))

        ' Then add the rows again.
        _reportParameters.Add(New ReportParameterItem(_SPECIAL_PREFIX & "Control Rmax (RU/100 Da)", adjustedRmaxStr))
        _reportParameters.Add(New ReportParameterItem(_SPECIAL_PREFIX & "Rmax Adjustment", adjustmentEnabled))
        _reportParameters.Add(New ReportParameterItem(_SPECIAL_PREFIX & "Positive Control", positiveControlName))
        _reportParameters.Add(New ReportParameterItem(_SPECIAL_PREFIX & "Adjustment Fitting Function", positiveControlFitFunction))
    End Sub

    ''' <summary>
    ''' Set to True in the constructor.
    ''' </summary>
    Protected Friend Property DisplayQualityIndicators As Boolean
    Public Property DisplayResultIndicators As Boolean

    ''' <summary>
    ''' Builds an Expression from the model text and variable, then registers every template
    ''' parameter. It adds one FitCurve per subset, seeded with the current values in _parameters,
    ''' so each subset needs an entry for each template parameter or the dictionary lookup fails. It
    ''' then iterates until done and copies the results back. Returns False with message set for the
    ''' handled failures, and True when the fitted values were stored.
    ''' </summary>
    Protected Friend Overrides Function Fit(ByVal fitModel As IFitModelView, ByRef message As String) As Boolean
        Dim i As Integer
        Dim maxIt As Integer
        Dim stopIteration As Boolean

        Dim tmpCurveParameter As FitCurveParameter
        Dim parameter As FittedParameterItem
        Dim parameterKey As String
        Dim FitControl As IFitView
        Dim xArray() As Double = Nothing
        Dim yArray() As Double = Nothing

        Dim expr As Expression
        Dim curve As FitCurve
        Dim returnValue As Boolean

        Dim totalDataItemNumber As Integer = 0
        Dim totalParameterNumber As Integer = 0

        FitControl = fitModel.FitControl

        'Init fit
        expr = New Expression(_model, _variable)

        'Parameters settings
        For Each tmpParameter As TemplateParameterItem In _parametersTemplate
            expr.AddParameter(tmpParameter.Name, tmpParameter.Fit, tmpParameter.IsPositive)
            ' Counts free parameters for the chi² check. A local parameter counts once per subset
            ' and a global one counts once; any other fit kind adds nothing. For example, 4
            ' subsets with a local Rmax and a global KD give 4 + 1 = 5.
            Select Case tmpParameter.Fit
                Case ParameterFit.Local
                    totalParameterNumber += _curveSet.NoSubsets
                Case ParameterFit.Global
                    totalParameterNumber += 1
            End Select
        Next

        'Add data to Expression for fit
        For i = 0 To _curveSet.NoSubsets - 1
            _curveSet.GetSubset(i).GetResponseVsMolarConcentration(xArray, yArray)
            curve = New FitCurve(yArray, xArray)
            For Each tmpParameter As TemplateParameterItem In _parametersTemplate
                parameterKey = Me.ParameterKey(i, tmpParameter.Name)
                parameter = _parameters(parameterKey)
                curve.AddParameter(tmpParameter.Name, parameter.Value)
            Next
            expr.AddCurve(curve)
            ' Adds this subset's number of points to the running total compared against the
            ' parameter count after the fit.
            totalDataItemNumber += xArray.Count
        Next

        'Call Begin Fit
        Try
            ' The two recognised math errors end the fit with a user message. Any other exception
            ' type also returns False, with its own message.
            expr.BeginFit()
        Catch ex As SolratoMathException
            Select Case ex.Type
                Case SolratoMathExceptionType.TooManyParameters
                    message = "There are too many parameters for kinetics evaluation."
                    Return False
                Case SolratoMathExceptionType.TooManyCurves
                    message = "The maximum number of curves for kinetics evaluation is <VAR>." _
                        .Replace("<VAR>", (64).ToString)
                    Return False
                Case Else
                    'If it is a different exceptionmeassage, jus continue and not handle it here
            End Select
        Catch ex As Exception
            message = ex.Message.ToString
            Return False
        End Try

        fitModel.ProgressLabelText = ""

        'Start iterative fit
        Try
            ' Each pass runs one iteration and ends the loop with success either when the library
            ' reports it has stopped or when the user accepts. Accept is checked before abort, so
            ' accept wins if both are set. DoEvents runs only while the fit view is visible, which
            ' lets its buttons be handled. The 100 ms sleep paces the iterations.
            Do
                'Fit done by SolratoMath stops changing the parameters
                stopIteration = expr.DoIteration(maxIt)
                If stopIteration Or fitModel.AcceptFit Then
                    'Fit done by SolratoMath stops
                    _fitSuccessful = True
                    Exit Do
                End If
                If fitModel.AbortFit Then
                    _fitSuccessful = False
                    Exit Do
                End If
                If Not FitControl Is Nothing AndAlso FitControl.IsVisible Then
                    Application.DoEvents()
                End If
                Thread.Sleep(100)
            Loop
        Catch ex As SolratoMathException
            ' A floating-point error ends the fit as unsuccessful with a hint about start values.
            ' Other math exceptions propagate, after EndFit has run in the Finally block.
            If (ex.Type = SolratoMathExceptionType.FloatingPointException) Then
                message = "Calculating fit failed due to a math error." & vbCrLf & _
                    "Please check initial values for parameters."
                _fitSuccessful = False
            Else
                Throw
            End If
        Finally
            expr.EndFit()
        End Try

        ' An aborted fit also lands here, returning False without setting message.
        If Not _fitSuccessful Then
            returnValue = False
        Else
            'Save fitted parameters
            For i = 0 To _curveSet.NoSubsets - 1
                Dim subset As SampleSubSetItem = _curveSet.GetSubset(i)

                ' expr.Parameters(i) holds curve i's fitted parameters. Their values and standard
                ' errors overwrite the matching entries found through GetParameter.
                For Each tmpCurveParameter In expr.Parameters(i)
                    parameter = GetParameter(i, tmpCurveParameter.Name)
                    parameter.Value = tmpCurveParameter.Value
                    parameter.StandardError = tmpCurveParameter.StandardError
                Next
            Next

            ' We use chi2 from Solrato.Math only when the N is big enough, compare to the DDOF.
            ' This is to try to keep consistent with the "ReportShow" ActiveX control.
            If totalDataItemNumber - totalParameterNumber > 0 Then
                ' For example, 3 curves of 5 points each give 15 data points; with 5 free
                ' parameters that leaves 10 > 0, so the library's chi² is used. A single 2-point
                ' curve with 2 local parameters gives 0, so chi² becomes NaN and the report grid
                ' shows "N/A".
                _chi2 = expr.Chi2
            Else
                _chi2 = Double.NaN
            End If
            returnValue = True
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' For each subset, plots the measured points and then, when parameters exist, a model curve.
    ''' The curve is described by a qualifier string of the form "model|variable|name=value|…", such
    ''' as "…|Conc|KD=1E-06|Rmax=50". Str writes numbers with a period and adds a leading space for
    ''' positive values, which is why Trim is applied.
    ''' </summary>
    Public Overridable Sub DisplayChart(ByVal kinChartControl As KinChartControl)
        Dim key As String
        Dim tmpFittedParameter As FittedParameterItem
        Dim tmpStr As String
        Dim xValues() As Double = Nothing
        Dim yValues() As Double = Nothing
        Dim minX As Double
        Dim maxX As Double
        Dim curveColor As System.Drawing.Color

        kinChartControl.BeginUpdate()

        'Clear the old curves
        kinChartControl.Clear()
        For Each tmpSubset As SampleSubSetItem In _curveSet
            'Display Rpt vs C
            If _curveSet.NoSubsets = 1 Then
                ' With a single curve, Color.Empty is passed so the chart uses its default colour.
                ' With several curves, each subset gets its own colour from GetColor.
                curveColor = Color.Empty
            Else
                curveColor = GetColor(tmpSubset.SubsetIndex)
            End If
            tmpSubset.DisplayRptResponseVsMolarConcentration(kinChartControl, curveColor)

            'Display  curve
            tmpStr = _model & "|" & _variable

            ' Typically during design run, it is possible to have model selected without 
            ' fitting parameters
            If _parameters.Count > 0 Then
                'Create the qualifier string
                For Each parameterName As String In GetParameterNames()
                    key = ParameterKey(tmpSubset.SubsetIndex, parameterName)
                    tmpFittedParameter = _parameters(key)
                    tmpStr += "|" & tmpFittedParameter.Name & "=" & Str(tmpFittedParameter.Value).Trim
                Next
            End If

            tmpSubset.GetResponseVsMolarConcentration(xValues, yValues)
            ' Should find the minimum separately as xValues not necessarily ordered
            minX = Double.MaxValue
            maxX = Double.MinValue
            ' The plotting range is taken from yValues, the same array that Fit passes first to
            ' FitCurve and InitParameters passes to CurveCalcChar, so the chart curve spans that
            ' data axis.
            For Each tmpDoubleValue As Double In yValues
                If tmpDoubleValue < minX Then
                    minX = tmpDoubleValue
                End If
                If tmpDoubleValue > maxX Then
                    maxX = tmpDoubleValue
                End If
            Next

            'Avoid plotting errors
            If minX = maxX Then
                ' Gives a non-empty range when every value is equal; for example, all values of 5
                ' give a curve from 0 to 5.
                minX = 0
            End If

            If _curveSet.NoSubsets = 1 Then
                'Do not use the Curve text when there is only one curve
                If _parameters.Count > 0 Then
                    kinChartControl.CreateExpressionCurve("Req vs C", tmpStr, minX, maxX, curveColor)
                End If
            Else
                If _parameters.Count > 0 Then
                    'Create curves
                    kinChartControl.CreateExpressionCurve("Curve " & tmpSubset.SubsetNumber, tmpStr, minX, maxX, curveColor)
                End If
            End If
        Next
        kinChartControl.EndUpdate()
    End Sub

    ''' <summary>
    ''' Draws the chart first and fills the grids only when parameters exist. The export grid comes
    ''' last because its provider is initialised from the already filled parameter and report grids.
    ''' </summary>
    Protected Friend Overrides Sub DisplayResults(ByVal fitControl As IKineticAndAffinityFitView)
        fitControl.ShowQCTabPage = ShowQCTabPage
        fitControl.ShowResidualsTab = ShowResidualsTab

        fitControl.SetChartMode(EnumsAndHelp.KineticsAffinityMode.Affinity)

        DisplayChart(fitControl.Chart)
        If _parameters.Count > 0 Then
            If Not fitControl.ParametersGrid Is Nothing Then
                DisplayParameters(fitControl.ParametersGrid)
            End If
        End If

        If _parameters.Count > 0 Then
            If Not fitControl.ReportGrid Is Nothing Then
                DisplayReportParameters(fitControl.ReportGrid)
            End If
        End If


        If _parameters.Count > 0 Then
            If Not fitControl.ExportDataGrid Is Nothing Then
                DisplayExportDataParameters(fitControl)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Samples the fitted model at 500 evenly spaced points between the smallest and largest data
    ''' value of the subset. The qualifier here is ";"-separated and starts with the variable name,
    ''' while the model text is passed separately. Unlike DisplayChart, it does not check
    ''' _parameters.Count, so every parameter name needs an entry for this subset.
    ''' </summary>
    Public Sub GetCurveFit(ByVal subset As SampleSubSetItem, ByRef outXArray() As Double, ByRef outFitArray() As Double)
        Dim tmpKey As String
        Dim tmpFittedParameter As FittedParameterItem
        Const xNumberOfValues As Integer = 500
        Dim xMin As Double
        Dim xMax As Double

        Dim inXValueArray() As Double = Nothing
        Dim inYValueArray() As Double = Nothing

        ReDim outXArray(xNumberOfValues - 1)
        Dim qualifier As String = _variable

        For Each name As String In GetParameterNames()
            'Fitted Parameters
            tmpKey = ParameterKey(subset.SubsetIndex, name)
            tmpFittedParameter = _parameters(tmpKey)
            qualifier += ";" & tmpFittedParameter.Name & "=" & Str(tmpFittedParameter.Value).Trim
        Next

        'Get the Req or Rmax values
        'Concentration values
        subset.GetResponseVsMolarConcentration(inXValueArray, inYValueArray)

        'Avoid plotting errors
        xMin = Double.MaxValue
        xMax = Double.MinValue
        For Each tmpDoubleValue As Double In inYValueArray
            If tmpDoubleValue < xMin Then
                xMin = tmpDoubleValue
            End If
            If tmpDoubleValue > xMax Then
                xMax = tmpDoubleValue
            End If
        Next

        'Avoid plotting errors
        If xMin = xMax Then
            xMin = 0
        End If


        'Create output array with the a values (X axis values)
        'Smooth kinetic and affinity curves into 500 points
        For i As Integer = 0 To xNumberOfValues - 1
            ' Dividing by 499 makes point 0 equal xMin and point 499 equal xMax. For example, a
            ' range from 0 to 10 gives a step of about 0.02004.
            outXArray(i) = xMin + ((xMax - xMin) * i / (xNumberOfValues - 1))
        Next

        outFitArray = CurveMathUtil.CurveCalculateExpression(_model, qualifier, outXArray)
    End Sub

    ''' <summary>
    ''' The first cell index selects the line: 0 holds headers, 1 holds global values, and each
    ''' curve follows from 2. The second index runs over parameters, and each global or local
    ''' parameter takes one slot for its value plus one for its SE or T statistic. The header loop
    ''' and the value loop must advance yRow the same way, or values land under the wrong names.
    ''' </summary>
    Protected Overrides Sub DisplayParameters(ByVal reportGrid As GridControl)
        Dim yRow As Integer
        Dim numParams As Integer
        Dim numSERParams As Integer
        Dim numConstParams As Integer
        Dim hasParameters As Boolean

        GetNumberOfParameters(numParams, numSERParams, numConstParams)
        hasParameters = numParams > 0

        'Clear the grid
        With reportGrid
            .BeginUpdate()
            .ClearCells(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), True)
            .Selections.Clear()
            .ColCount = 2 * numParams + 2 * numSERParams + numConstParams
            If hasParameters Then
                ' For example, 3 subsets × 2 template parameters give 6 entries, so 6 / 2 = 3
                ' curve lines, plus 1 for the global line.
                .RowCount = 1 + CInt(_parameters.Count / _parametersTemplate.Count)
            Else
                .RowCount = CInt(_parameters.Count / _parametersTemplate.Count)
            End If


            .Item(0, 0).Text = " "
            .Item(1, 0).Text = " "
            yRow = 1
            'write parameter names
            For Each tmpParameter As TemplateParameterItem In _parametersTemplate
                If tmpParameter.Unit = "" Then
                    .Item(0, yRow).Text = tmpParameter.Name
                Else
                    .Item(0, yRow).Text = tmpParameter.Name & " (" & tmpParameter.Unit & ")"
                End If
                ' Stores the parameter's display format in the header cell; the value loop later
                ' reads it back to format each value.
                .Item(0, yRow).Tag = tmpParameter.Format
                ' Fitted parameters get an extra slot for SE or T. If FitStatistics has any other
                ' value, the slot is still taken but left without a label.
                If tmpParameter.IsGlobal Or tmpParameter.IsLocal Then
                    yRow += 1
                    Select Case EvaluationItemBase.FitStatistics
                        Case Global.Solrato.S200.Evaluation.EvaluationManagement.FitStatistics.StandardError
                            .Item(0, yRow).Text = "SE(" & tmpParameter.Name & ")"
                        Case Global.Solrato.S200.Evaluation.EvaluationManagement.FitStatistics.T
                            .Item(0, yRow).Text = "T(" & tmpParameter.Name & ")"
                    End Select
                End If
                yRow += 1
            Next
            'write parameters
            yRow = 1
            Dim xRow As Integer
            Dim parameter As FittedParameterItem
            If hasParameters Then
                xRow = 2
            Else
                xRow = 1
            End If

            .BackColor = Color.LightGray
            For subsetNo As Integer = 0 To _curveSet.NoSubsets - 1
                Dim subset As SampleSubSetItem = _curveSet.GetSubset(subsetNo)
                .Item(xRow, 0).Text = "Curve " & CStr(subsetNo + 1)
                For Each tmpParameter As TemplateParameterItem In _parametersTemplate
                    If tmpParameter.IsGlobal Then
                        If xRow = 2 Then
                            parameter = GetParameter(subsetNo, tmpParameter.Name)
                            .Item(1, yRow).Text = parameter.FormattedValue(CType(.Item(0, yRow).Tag, EnumsAndHelp.PrmFormat))
                            .Item(1, yRow).Tag = parameter.Value
                            .Item(1, yRow).BackColor = Color.White
                            yRow += 1
                            Select Case EvaluationItemBase.FitStatistics
                                Case Global.Solrato.S200.Evaluation.EvaluationManagement.FitStatistics.StandardError
                                    .Item(1, yRow).Text = parameter.FormattedStandardError
                                    .Item(1, yRow).Tag = parameter.StandardError
                                Case Global.Solrato.S200.Evaluation.EvaluationManagement.FitStatistics.T
                                    .Item(1, yRow).Text = parameter.FormattedTValue
                                    .Item(1, yRow).Tag = parameter.TValue
                            End Select
                            .Item(1, yRow).BackColor = Color.White
                        Else
                            yRow += 1
                        End If
                    Else
                        parameter = GetParameter(subsetNo, tmpParameter.Name)
                        If tmpParameter.IsLocal Then
                            .Item(xRow, yRow).Text = parameter.FormattedValue(CType(.Item(0, yRow).Tag, EnumsAndHelp.PrmFormat))
                            .Item(xRow, yRow).Tag = parameter.Value
                            .Item(xRow, yRow).BackColor = Color.White
                            yRow += 1
                            Select Case EvaluationItemBase.FitStatistics
                                Case Global.Solrato.S200.Evaluation.EvaluationManagement.FitStatistics.StandardError
                                    .Item(xRow, yRow).Text = parameter.FormattedStandardError
                                    .Item(xRow, yRow).Tag = parameter.StandardError
                                Case Global.Solrato.S200.Evaluation.EvaluationManagement.FitStatistics.T
                                    .Item(xRow, yRow).Text = parameter.FormattedTValue
                                    .Item(xRow, yRow).Tag = parameter.TValue
                            End Select
                            .Item(xRow, yRow).BackColor = Color.White
                        ElseIf tmpParameter.IsConstant Then
                            .Item(xRow, yRow).Text = parameter.FormattedValue(CType(.Item(0, yRow).Tag, EnumsAndHelp.PrmFormat))
                            .Item(xRow, yRow).Tag = parameter.Value
                            .Item(xRow, yRow).BackColor = Color.White
                        End If
                    End If
                    yRow += 1
                Next
                yRow = 1
                xRow += 1
            Next

            'No need for shared parameters column if we only have one curve
            .HideCols(0) = (_curveSet.NoSubsets = 1)
            .ColWidths.ResizeToFit _
                        (GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), CType(4, GridResizeToFitOptions))

            .EndUpdate()
            .Refresh()
        End With
    End Sub


    Protected Overrides Sub DisplayReportParameters(ByVal reportGrid As GridControl)
        Dim k As Integer
        Dim xRow As Integer
        Dim curveRow As Integer
        Dim isFitted As Boolean
        Dim expr As ExpressionEvaluator = Nothing
        Dim variablesInDefinition As StringCollection = Nothing
        Dim tmpValue As Double
        Dim paramItem As FittedParameterItem
        Dim tmpTemplateParameter As TemplateParameterItem

        ' With no report parameters, the grid is emptied and chi² is not shown either.
        If _reportParameters.Count = 0 Then
            reportGrid.RowCount = 0
            Exit Sub
        End If

        ' Add report parameters that vary over the curves set

        'Calculate number of colums and rows in grid
        'Clear the grid
        With reportGrid
            .BeginUpdate()
            .ClearCells(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), True)
            .Selections.Clear()
            .ColCount = _reportParameters.Count + 1
            .RowCount = 1

            'Scan for parameters fitted (including SR or R0)
            expr = New ExpressionEvaluator
            isFitted = False
            xRow = 1
            For Each parameterItem As ReportParameterItem In _reportParameters
                'Mark the corresponding cell with ParameterFit.Global
                .Item(0, xRow).Tag = ParameterFit.Global
                If Not parameterItem.Name.StartsWith(_SPECIAL_PREFIX, StringComparison.Ordinal) Then
                    ' A definition counts as per-curve when it uses a local or constant parameter.
                    ' Each curve keeps its own FittedParameterItem, so constants can also differ
                    ' between curves.
                    expr.FindUnknownFunctionsAndVariables(parameterItem.Definition, Nothing, variablesInDefinition)
                    For Each variableName As String In variablesInDefinition
                        tmpTemplateParameter = GetTemplateParameter(variableName, True)
                        If tmpTemplateParameter.IsLocal Or tmpTemplateParameter.IsConstant Then
                            isFitted = True
                            'Mark the cell with the correct parameterfit
                            .Item(0, xRow).Tag = ParameterFit.Local
                        End If
                    Next
                End If
                xRow += 1
            Next
            ' Adds one line per curve below the shared line when any definition varies per curve.
            If isFitted Then
                .RowCount = 1 + _curveSet.NoSubsets
            End If


            'Add the parameter texts
            'Top left cell
            .Item(0, 0).Text = " "
            .Item(1, 0).Text = " "
            xRow = 1
            For Each parameterItem As ReportParameterItem In _reportParameters
                ' Remove the prefix, if it exists.
                Dim tmpparameterName = parameterItem.Name
                If tmpparameterName.StartsWith(_SPECIAL_PREFIX, StringComparison.Ordinal) Then
                    tmpparameterName = tmpparameterName.Substring(_SPECIAL_PREFIX.Length)
                End If

                .Item(0, xRow).Text = tmpparameterName
                xRow += 1
            Next

            ' Add Chi2 parameter text.
            .Item(0, xRow).Text = "Chi² (RU²)"

            'Fill grid with the parameter values
            If isFitted Then
                k = 0
                curveRow = 2
                For Each subset As SampleSubSetItem In _curveSet
                    .Item(curveRow, 0).Text = "Curve " & CStr(k + 1)
                    k += 1
                    curveRow += 1
                Next
            End If

            .HideCols(0) = (_curveSet.NoSubsets = 1)

            'Show the normal report parameters
            .BackColor = Color.LightGray
            xRow = 1
            For Each reportParameter As ReportParameterItem In _reportParameters
                If Not (reportParameter.Name.StartsWith(_SPECIAL_PREFIX, StringComparison.Ordinal)) Then
                    'Find parameters and variables in the definition
                    expr.Variables.Clear()
                    ' variablesInDefinition is refreshed only for ordinary parameters;
                    ' tab-prefixed rows never read it.
                    expr.FindUnknownFunctionsAndVariables(reportParameter.Definition, Nothing, variablesInDefinition)
                End If

                'Set variables and parameters to the expression evaluator
                k = 0
                curveRow = 2
                For Each subset As SampleSubSetItem In _curveSet
                    If Not (reportParameter.Name.StartsWith(_SPECIAL_PREFIX, StringComparison.Ordinal)) Then
                        expr.Variables.Clear()
                        For Each variableName As String In variablesInDefinition
                            ' k is the curve's position in the enumeration and is used as the
                            ' subset index. The enumeration order of _curveSet must therefore
                            ' match the indices used when the parameters were created.
                            paramItem = GetParameter(k, variableName)
                            expr.SetVariableValue(variableName, paramItem.Value)
                        Next

                        tmpValue = expr.EvaluateNumber(reportParameter.Definition)
                        If CType(.Item(0, xRow).Tag, ParameterFit) = ParameterFit.Global Then
                            'Constant or SR or R0
                            .Item(1, xRow).Text = reportParameter.FormatValue(tmpValue)
                            .Item(1, xRow).Tag = tmpValue
                            .Item(1, xRow).BackColor = Color.White
                            Exit For
                        Else
                            'Local parameter
                            .Item(curveRow, xRow).Text = reportParameter.FormatValue(tmpValue)
                            .Item(curveRow, xRow).Tag = tmpValue
                            .Item(curveRow, xRow).BackColor = Color.White
                        End If
                    Else
                        .Item(1, xRow).Text = reportParameter.Definition
                        .Item(1, xRow).BackColor = Color.White
                        'A special report parameter. Exit the inner loop.
                        Exit For
                    End If
                    curveRow += 1
                    k += 1
                Next

                xRow += 1
            Next

            ' Add chi2 value.
            If Not Double.IsNaN(_chi2) Then
                ' Shows chi² to _CHI2_DIGITS significant digits, or "N/A" when Fit set it to NaN
                ' because there were too few data points.
                .Item(1, .ColCount).Text = NumberFormatter.FormatToSignificantDigits(_chi2, _CHI2_DIGITS, Nothing)
            Else
                .Item(1, .ColCount).Text = "N/A"
            End If
            .Item(1, .ColCount).Tag = _chi2 ' Unformatted value is saved in the cell tag so that client code can get the raw value.
            .Item(1, xRow).BackColor = Color.White
            'Resize the grid
            .ColWidths.ResizeToFit _
                (GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), CType(4, GridResizeToFitOptions))

            .EndUpdate()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Clears and hides the export grid first. It then initialises the provider from the parameter
    ''' and report grids, applies its column definitions and fills the export grid, which is shown
    ''' only if filling succeeded.
    ''' </summary>
    Protected Sub DisplayExportDataParameters(ByVal fitControl As IKineticAndAffinityFitView)
        Dim dataFromExportProviderSuccess As Boolean

        ClearExportDataGrid(fitControl)

        Me.CustomizeDataForExportProvider.Init(fitControl.ParametersGrid, fitControl.ReportGrid)
        Me.CustomizeDataForExportProvider.ApplyColumnDefinitions()
        dataFromExportProviderSuccess = Me.CustomizeDataForExportProvider.UpdateDataForExportGrid(fitControl.ExportDataGrid, _curveSet, Me.ModelType)

        fitControl.ShowExportDataGrid(dataFromExportProviderSuccess)
    End Sub

    ''' <summary>
    ''' Empties the cells and selections of the export grid inside an update block, then hides the
    ''' grid until it is filled again.
    ''' </summary>
    Private Sub ClearExportDataGrid(ByVal fitControl As IKineticAndAffinityFitView)
        Dim exportDataGrid As GridControl = fitControl.ExportDataGrid

        exportDataGrid.BeginUpdate()
        exportDataGrid.ClearCells(GridRangeInfo.Cells(0, 0, exportDataGrid.RowCount, exportDataGrid.ColCount), True)
        exportDataGrid.Selections.Clear()
        exportDataGrid.EndUpdate()

        exportDataGrid = Nothing
        fitControl.ShowExportDataGrid(False)

    End Sub

    Protected Friend Overrides Function ModelType() As EnumsAndHelp.KineticsAffinityMode
        'Return the model type
        Return EnumsAndHelp.KineticsAffinityMode.Affinity
    End Function

    ''' <summary>
    ''' The name match ignores case and the start expression must be empty. For example, a constant
    ''' "RMAX" with "" returns True, while a constant "Rmax" with "50" returns False and keeps its
    ''' literal start value.
    ''' </summary>
    Private Function IsConstantRmax(ByVal templateParameter As TemplateParameterItem) As Boolean
        Return Not templateParameter Is Nothing AndAlso String.Equals(templateParameter.Name, "Rmax", StringComparison.OrdinalIgnoreCase) AndAlso templateParameter.IsConstant AndAlso String.IsNullOrEmpty(templateParameter.StartValueExpression)
    End Function

    ''' <summary>
    ''' Looks up the Rmax template parameter and applies the same test InitParameters uses to decide
    ''' on substitution.
    ''' </summary>
    Public Overrides ReadOnly Property HasConstRmax() As Boolean
        Get
            Return IsConstantRmax(GetTemplateParameter("Rmax", True))
        End Get
    End Property

    ''' <summary>
    ''' Accepts an empty start value only for a constant Rmax in AffinityScreen mode. InitParameters
    ''' turns such an empty value into NaN unless ConstRmaxExpression is substituted for it.
    ''' </summary>
    Friend Overrides Function AllowEmptyStartValue(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal templateParameter As TemplateParameterItem) As Boolean
        Return mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen AndAlso (Not templateParameter Is Nothing) AndAlso String.Equals(templateParameter.Name, "Rmax", StringComparison.OrdinalIgnoreCase) AndAlso templateParameter.IsConstant
    End Function

    ''' <summary>
    ''' Builds a new list on each call, leaving out the tab-prefixed constant-Rmax rows.
    ''' </summary>
    Public Overrides ReadOnly Property NonSpecialReportParameters() As ReportParameterListItem
        Get
            Return New ReportParameterListItem(_reportParameters.Where( _
                Function(r As ReportParameterItem) Not r.Name.StartsWith(_SPECIAL_PREFIX, StringComparison.Ordinal)))
        End Get
    End Property

    ''' <summary>
    ''' Evaluates the definition once per curve, using that curve's parameter values, and returns
    ''' the value only if every curve gives exactly the same number. For example, {2.0, 2.0, 2.0}
    ''' gives 2.0, while {2.0, 3.1} gives NaN. An empty curve set has no values, so it also gives
    ''' NaN. Distinct compares exactly, so tiny floating-point differences give NaN.
    ''' </summary>
    Protected Friend Overrides Function GetReportParameterValue(ByVal reportParameter As ReportParameterItem) As Double
        Dim expr As New ExpressionEvaluator()
        Dim variablesInDefinition As StringCollection = Nothing

        expr.FindUnknownFunctionsAndVariables(reportParameter.Definition, Nothing, variablesInDefinition)

        Dim values As New List(Of Double)
        For i As Integer = 0 To _curveSet.Count - 1
            expr.Variables.Clear()
            For Each variable As String In variablesInDefinition
                Dim paramItem As FittedParameterItem = GetParameter(i, variable)
                expr.SetVariableValue(variable, paramItem.Value)
            Next

            values.Add(expr.EvaluateNumber(reportParameter.Definition))
        Next

        Dim uniqueValues = values.Distinct.ToList
        If uniqueValues.Count <> 1 Then
            Return Double.NaN
        End If

        Return uniqueValues(0)
    End Function

    ''' <summary>
    ''' When this is Nothing, GetExpressionAndAdjustment keeps the identity adjustment and a
    ''' constant Rmax is never replaced by ConstRmaxExpression.
    ''' </summary>
    Friend Property AdjustmentSettings As IAdjustmentSettings

    ''' <summary>
    ''' Stores the reference as given and always reports success, leaving message unchanged.
    ''' </summary>
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
        _curveSet = curveSet
        Return True
    End Function

End Class
