' Fits kinetic models (a plain expression, an ODE or an injection-segmented RIODE model) to the
' curves of a curve set, then shows the fitted curves, residuals, a parameter table and derived
' report values. Injection-dependent parameters are expanded per injection:
' GenerateExpandedParametersList turns each one into a name#0 constant plus name#1 to name#n
' copies, and GenerateRIODEExpression writes a matching segmented expression into _model. Both run
' through InitParameters, which must come after AddCurveSet and before Fit. Fitted values are
' stored per subset, cycle name and parameter name, and Fit, the display methods and
' GetRIODEExpression all walk subsets and their sorted cycle names in the same order. Save and
' Open keep the U-value, and Open rebuilds the expanded list from the curve set's largest
' injection count.
Imports System.Text.RegularExpressions
Imports System.Threading

Imports Syncfusion.Windows.Forms.Grid

Imports Solrato.Math
Imports Solrato.Math.ModelFit
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.SharedModules

Public MustInherit Class ModelKinetics
    Inherits ModelBase

    ''' <summary>
    ''' Names read from the Components section of the model XML; DisplayComponents draws a separate
    ''' curve for each base-model equation whose left side matches one of them.
    ''' </summary>
    Protected _components As New List(Of String)
    ''' <summary>
    ''' The model text as read from XML. It is kept because GenerateRIODEExpression overwrites
    ''' _model with a segmented form, so each rebuild starts again from this text.
    ''' </summary>
    Protected _baseExpression As String = ""
    ''' <summary>
    ''' Parameter list in which each injection-dependent template parameter is replaced by name#0
    ''' and name#1 to name#n (n = _noInjections), while Always parameters appear unchanged; fitted
    ''' values are keyed by these names.
    ''' </summary>
    Protected _expParametersTemplate As New TemplateParameterListItem
    ''' <summary>
    ''' Largest injection count of any curve in the set; it sets how many injection segments and
    ''' name#k parameters are generated.
    ''' </summary>
    Protected _noInjections As Integer = 0
    ''' <summary>
    ''' Shown in the report grid multiplied by 100; NaN means no value and is shown as N/A.
    ''' Persisted under the UValue node.
    ''' </summary>
    Protected _uValue As Double = Double.NaN

    'store number of tabs before we display results so we can restore the tabs when the evaluation is reset.
    Protected _numberOfTabsBeforeDisplayResults As Integer
    Protected _selectedTabIndexBeforeDisplayResults As Integer

    Public Sub New()
        ' Default model type is RIODE, and t is the independent variable that
        ' GenerateRIODEExpression writes as the first declared variable.
        _modelType = Solrato.Math.ModelType.Riode
        _variable = "t"
    End Sub

    ''' <summary>
    ''' XML node name under which Save writes _uValue and Open reads it back.
    ''' </summary>
    Private Const _NODE_U_VALUE As String = "UValue"

    Protected Overrides Sub ReadModelFromXML(ByVal modelSection As XmlManagement.XmlSection)
        MyBase.ReadModelFromXML(modelSection)
        ' Keep the unexpanded text, because for RIODE models _model is later replaced by the
        ' segmented expression.
        _baseExpression = _model

        Dim section As XmlManagement.XmlSection
        section = modelSection.GetSection("Components")
        If Not section Is Nothing Then
            Dim cNode As Xml.XmlNode
            ' Each child node's text becomes one component name; the list is appended to and not
            ' cleared, so names from an earlier read stay.
            For Each cNode In section.GetChildNodes()
                _components.Add(cNode.InnerText)
            Next cNode
        End If
    End Sub

    '-------------------------------------------------------------------------------
    ' AddCurveSet
    '-------------------------------------------------------------------------------
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, _
         ByRef message As String) As Boolean
        ' Only stores the set and its largest injection count; parameters are not created until
        ' InitParameters runs. Always reports success and leaves message untouched.
        _curveSet = curveSet
        _noInjections = _curveSet.MaxNoInjections
        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' GenerateRIODEExpression
    '-------------------------------------------------------------------------------
    Private Sub GenerateRIODEExpression()
        ' Builds the RIODE text as sections separated by @: the base expression, the variable list
        ' (t then each template parameter), the initial assignments, then an association and a
        ' dissociation section per injection. Example with base B, ka OnlyAss, kd Always and two
        ' injections: B@t;ka;kd@ka=ka#0;kd=kd;@ka=ka#1;@ka=ka#0;@ka=ka#2;@ka=ka#0;. Always
        ' parameters appear only in the initial section, so they keep one value over the whole
        ' curve.
        Dim expression As String
        Dim p As TemplateParameterItem
        Dim p2 As TemplateParameterItem
        Dim inj As Integer

        ' Starts from the stored base, so repeated calls give the same text instead of nesting
        ' sections.
        expression = _baseExpression

        expression = expression & "@"
        expression = expression & _variable
        For Each p In _parametersTemplate
            expression = expression & ";" & p.Name
        Next p
        expression = expression & "@"
        For Each p In _parametersTemplate
            ' Initial section: Always parameters map to themselves, and injection-dependent ones
            ' start from their #0 value, which GenerateExpandedParametersList makes a zero
            ' constant.
            If p.Injection = EnumsAndHelp.PrmInjection.Always Then
                expression = expression & p.Name & "=" & p.Name & ";"
            Else
                expression = expression & p.Name & "=" & p.Name & "#0" & ";"
            End If
        Next p
        expression = expression & "@"
        ' With _noInjections = 0 no segments are written, and the text ends with the @ added just
        ' above.
        For inj = 1 To _noInjections
            For Each p In _parametersTemplate
                ' Association segment: OnlyAss parameters take this injection's value and OnlyDiss
                ' ones fall back to #0. Parameters of any other injection kind are not written
                ' here.
                Select Case p.Injection
                    Case EnumsAndHelp.PrmInjection.OnlyAss
                        expression = expression & p.Name & "=" & p.Name & "#" _
                            & inj.ToString & ";"
                    Case EnumsAndHelp.PrmInjection.OnlyDiss
                        expression = expression & p.Name & "=" & p.Name & "#0" & ";"
                End Select
            Next p
            expression = expression & "@"
            ' The dissociation segment mirrors the association one: OnlyDiss takes this
            ' injection's value and OnlyAss returns to #0.
            For Each p2 In _parametersTemplate
                Select Case p2.Injection
                    Case EnumsAndHelp.PrmInjection.OnlyAss
                        expression = expression & p2.Name & "=" & p2.Name & "#0" & ";"
                    Case EnumsAndHelp.PrmInjection.OnlyDiss
                        expression = expression & p2.Name & "=" & p2.Name & "#" & inj.ToString & ";"
                End Select
            Next p2
            ' No separator after the last segment, so splitting the assignment part on @ gives the
            ' initial section plus exactly two sections per injection.
            If inj <> _noInjections Then
                expression = expression & "@"
            End If
        Next inj

        ' Replaces the model text that Fit passes to RIODE and that GetRIODEExpression splits.
        _model = expression
    End Sub

    '-------------------------------------------------------------------------------
    ' GenerateExpandedParametersList
    '-------------------------------------------------------------------------------
    Private Sub GenerateExpandedParametersList()
        ' Appends to _expParametersTemplate without clearing it. For an injection-dependent
        ' parameter kd and two injections it adds kd#0 (a constant with start value 0 and
        ' injection Always, so it is never fitted) and kd#1 and kd#2, which are built from kd and
        ' keep its settings. Always parameters are added as the same item.
        Dim p As TemplateParameterItem
        Dim inj As Integer
        For Each p In _parametersTemplate
            If p.Injection = EnumsAndHelp.PrmInjection.Always Then
                _expParametersTemplate.Add(p)
            Else
                ' The #0 entry is marked Always, so InitParameters uses injection index 0 for it
                ' and does not parse its suffix.
                _expParametersTemplate.Add(New TemplateParameterItem( _
                    p.Name & "#0", Solrato.Math.ParameterFit.Constant, False, "0", _
                    EnumsAndHelp.PrmFormat.User, p.Unit, EnumsAndHelp.PrmInjection.Always, False))
                For inj = 1 To _noInjections
                    _expParametersTemplate.Add(New TemplateParameterItem( _
                        p, p.Name & "#" & inj.ToString))
                Next inj
            End If
        Next p
    End Sub

    '-------------------------------------------------------------------------------
    ' InitParameters
    '-------------------------------------------------------------------------------
    Protected Sub InitParameters()
        ' Expands the model and the parameter list, then creates one fitted parameter per subset,
        ' cycle and expanded name and fills in its start value from the curve according to the
        ' template's MapTo setting. It reads _curveSet and _noInjections, so AddCurveSet must run
        ' first.
        Dim key As String
        Dim injNumber As Integer
        Dim sampleSubset As SampleSubSetItem
        Dim rParameter As FittedParameterItem
        Dim curveItem As KinCurveItem

        Dim sIndex As Integer
        Dim cNames() As String
        Dim cName As String
        Dim cIndex As Integer
        Dim p As TemplateParameterItem

        ' Only RIODE models get the segmented expression; Expression and ODE models keep _model as
        ' read.
        If _modelType = Solrato.Math.ModelType.Riode Then GenerateRIODEExpression()
        GenerateExpandedParametersList()

        ' The first pass creates an entry for every included cycle, so that the second pass can
        ' fetch each one by its key.
        For sIndex = 0 To _curveSet.NoSubsets - 1
            sampleSubset = _curveSet.GetSubset(sIndex)
            ' AllIncludedCycleNames is a ;-separated list, and each name gets a full set of
            ' expanded parameters.
            cNames = sampleSubset.AllIncludedCycleNames.Split(";")
            For cIndex = 0 To cNames.Length - 1
                cName = cNames(cIndex)
                For Each p In _expParametersTemplate
                    key = ParameterKey(sIndex, cName, p.Name)
                    _parameters.Add(key, New FittedParameterItem(p.Name))
                Next p
            Next cIndex
        Next sIndex

        ' The second pass walks the sorted cycle names, the same order that Fit and the displays
        ' use.
        For sIndex = 0 To _curveSet.NoSubsets - 1
            sampleSubset = _curveSet.GetSubset(sIndex)
            cNames = sampleSubset.SortedCycleNames
            For cIndex = 0 To cNames.Length - 1
                cName = cNames(cIndex)
                curveItem = sampleSubset.GetCurve(cName)
                For Each p In _expParametersTemplate
                    rParameter = GetParameter(sIndex, cName, p.Name)
                    'If we have an injection specific parameter then we need to get the injection index from the curve.
                    If p.Injection <> EnumsAndHelp.PrmInjection.Always Then
                        ' Only names of the form name#k reach here, because the #0 entries are
                        ' marked Always. Example: "kd#2" gives injNumber 1, a zero-based index
                        ' into the curve's injection times. All characters after the last "#"
                        ' are read.
                        Dim prmName As String = rParameter.Name
                        Dim idx As Integer = prmName.LastIndexOf("#")
                        injNumber = CType( _
                            prmName.Substring(idx + 1), Integer) - 1
                    Else
                        injNumber = 0
                    End If

                    ' MapTo chooses the source of the start value; injNumber selects the
                    ' per-injection data such as start time or molar concentration.
                    Select Case p.MapTo
                        Case EnumsAndHelp.PrmMapTo.InjectionStartTime
                            rParameter.Value = curveItem.InjectionStartTime(injNumber)
                        Case EnumsAndHelp.PrmMapTo.InjectionStopTime
                            rParameter.Value = curveItem.InjectionStopTime(injNumber)
                        Case EnumsAndHelp.PrmMapTo.Flow
                            rParameter.Value = curveItem.GetFlow
                        Case EnumsAndHelp.PrmMapTo.MolarConcentration
                            rParameter.Value = curveItem.GetMolarConcentration(injNumber)
                        Case EnumsAndHelp.PrmMapTo.MolarConcentration2
                            rParameter.Value = curveItem.GetMolarConcentration2
                        Case EnumsAndHelp.PrmMapTo.MW
                            ' Molecular weight is text and is parsed with invariant culture; text
                            ' that cannot be parsed gives NaN instead of an error.
                            If Not Double.TryParse( _
                                curveItem.GetMolecularWeight(), _
                                System.Globalization.NumberStyles.Any, _
                                System.Globalization.NumberFormatInfo.InvariantInfo, _
                                rParameter.Value) _
                            Then
                                rParameter.Value = Double.NaN
                            End If
                        Case EnumsAndHelp.PrmMapTo.MW2
                            If Not Double.TryParse( _
                                curveItem.GetMolecularWeight2(), _
                                System.Globalization.NumberStyles.Any, _
                                System.Globalization.NumberFormatInfo.InvariantInfo, _
                                rParameter.Value) _
                            Then
                                rParameter.Value = Double.NaN
                            End If
                        Case EnumsAndHelp.PrmMapTo.Keyword
                            ' The keyword lookup uses the expanded name, so kd#2 is looked up as
                            ' kd#2 and not as kd.
                            If Not Double.TryParse( _
                                curveItem.GetParameterValueFromKeyword(rParameter.Name), _
                                System.Globalization.NumberStyles.Any, _
                                System.Globalization.NumberFormatInfo.InvariantInfo, _
                                rParameter.Value) _
                            Then
                                rParameter.Value = Double.NaN
                            End If
                        Case EnumsAndHelp.PrmMapTo.Nada
                            ' With no mapping, the start value comes from the template's start
                            ' value expression, evaluated for this curve.
                            rParameter.Value = curveItem.GetValueFromExpression(p.StartValueExpression)
                    End Select
                Next p
            Next cIndex
        Next sIndex
    End Sub

    '-------------------------------------------------------------------------------
    ' Fit
    '-------------------------------------------------------------------------------
    Protected Friend Overrides Function Fit( _
            ByVal fitModel As FitModelControl, ByRef message As String) As Boolean
        ' Builds a fit object for the model type, gives it every curve with its start values and
        ' injection restart points, and iterates until the fit converges, is accepted or is
        ' aborted. It then writes the fitted values and standard errors back. Returns True only on
        ' success; otherwise it returns False, with message set for limit and math errors and left
        ' as it was on abort.
        Dim sampleSubset As SampleSubSetItem
        Dim rParameter As FittedParameterItem
        ' Keeps its last text between iterations, so the label repeats the previous change when
        ' the current largest change is 0.
        Dim maxRUChange As String = ""
        Dim maxChange As Double
        Dim iteration As String
        Dim maxParameter As String = ""
        Dim maxRelChange As Double
        Dim curveItem As KinCurveItem
        Dim injIndex As Integer
        Dim sIndex, cIndex As Integer
        Dim cNames() As String
        Dim cName As String

        Dim fitControl As FitControl
        fitControl = fitModel.FitControl

        Dim mathFit As ModelFit.ModelBase

        Dim xValues As Double() = Nothing

        Dim yValues As Double() = Nothing

        Try
            ' Expression and ODE fits take the model text together with the variable; the RIODE
            ' constructor gets only the segmented text, whose second section already lists the
            ' variable.
            Select Case _modelType
                Case Solrato.Math.ModelType.Expression
                    mathFit = New Expression(Model, _variable)
                Case Solrato.Math.ModelType.Ode
                    mathFit = New ODE(Model, _variable)
                Case Solrato.Math.ModelType.Riode
                    mathFit = New RIODE(Model)
                Case Else
                    mathFit = Nothing
            End Select

            Dim currentCurve As FitCurve

            Dim p As TemplateParameterItem
            ' Parameters are registered once for the whole fit, in expanded-list order, each with
            ' its fit mode and positivity constraint.
            For Each p In _expParametersTemplate
                mathFit.AddParameter(p.Name, p.Fit, p.IsPositive)
            Next p

            ' Curves are added subset by subset in sorted cycle order. The copy of results further
            ' down relies on this order to match mathFit.Parameters(cIx) to the right curve.
            For sIndex = 0 To _curveSet.NoSubsets - 1
                sampleSubset = _curveSet.GetSubset(sIndex)
                cNames = sampleSubset.SortedCycleNames
                For cIndex = 0 To cNames.Length - 1
                    cName = cNames(cIndex)
                    curveItem = sampleSubset.GetCurve(cName)
                    curveItem.GetDoubleArrays(True, xValues, yValues)
                    currentCurve = New FitCurve(xValues, yValues)

                    ' Each curve gets its own start value for every expanded parameter, taken from
                    ' what InitParameters filled in.
                    For Each p In _expParametersTemplate
                        rParameter = GetParameter(sIndex, cName, p.Name)
                        currentCurve.AddParameter(p.Name, rParameter.Value)
                    Next p
                    ' Each injection's start and stop times are passed as restart points, in
                    ' start-then-stop order; a curve with 2 injections gives 4 points.
                    For injIndex = 0 To curveItem.NoInjections - 1
                        currentCurve.AddRestartPoint(curveItem.InjectionStartTime(injIndex))
                        currentCurve.AddRestartPoint(curveItem.InjectionStopTime(injIndex))
                    Next injIndex

                    mathFit.AddCurve(currentCurve)
                Next cIndex
            Next sIndex
            Try
                ' Exceeding the curve or parameter count limit here returns False with a message;
                ' any other exception goes to the outer handler.
                mathFit.BeginFit()
            Catch ex As SolratoMathException When ex.Type = SolratoMathExceptionType.NoOfCurvesExceeded
                ' The limit in this message is a fixed number written into the text; it is not
                ' read from the fit library.
                message = "The maximum number of curves for kinetics evaluation is <VAR>.". _
                    Replace("<VAR>", 64.ToString())
                Exit Function
            Catch ex As SolratoMathException When ex.Type = SolratoMathExceptionType.NoOfParametersExceeded
                message = "There are too many parameters for kinetics evaluation."
                Exit Function
            End Try
            ' Clears earlier progress text before the first iteration is reported.
            fitModel.ProgressLabelText = ""

            ' nIterations is updated by DoIteration, and maxIterations holds the count last
            ' reported, so the chart and the label refresh only when the count has gone up.
            Dim nIterations As Integer
            Dim maxIterations As Integer

            Try
                Try
                    DrawCurvesInChart(fitControl.Chart, mathFit)
                    Do
                        ' Or (not OrElse) evaluates both sides, so DoIteration still runs after
                        ' the user has accepted. A True from either side ends the loop as a
                        ' success, and abort is checked only when both are False.
                        If mathFit.DoIteration(nIterations) _
                                Or fitModel.AcceptFit Then
                            _fitSuccessful = True
                            Exit Do
                        ElseIf fitModel.AbortFit Then
                            _fitSuccessful = False

                            Exit Do
                        End If
                        If nIterations > maxIterations Then
                            maxIterations = nIterations
                            ' Refreshes the fit's parameter values before the chart is redrawn
                            ' from them.
                            mathFit.UpdateParameterValues()
                            DrawCurvesInChart(fitControl.Chart, mathFit)

                            If Not mathFit Is Nothing Then
                                mathFit.MaxRelativeChange(maxParameter, _
                                    maxRelChange, maxChange)
                            End If

                            iteration = "Iteration: " & nIterations.ToString & _
                                vbCrLf & "Chi² = " & mathFit.Chi2.ToString("G3") _
                                & " RU²"
                            ' The change line is added from the second reported iteration on, and
                            ' only when the largest change is non-zero; both numbers show 4
                            ' significant digits.
                            If nIterations > 1 Then
                                If maxChange <> 0 Then
                                    maxRUChange = vbCrLf & _
                                        "Max relative change: " & vbCrLf & _
                                        NumberFormatter.FormatToSignificantDigits(maxChange, 4, Nothing) & _
                                        " (" & maxParameter & "=" & NumberFormatter.FormatToSignificantDigits(maxRelChange, 4, Nothing) & ")"
                                End If
                            End If

                            ' Show iteration and chi²
                            fitModel.ProgressLabelText = iteration & maxRUChange
                        End If

                        ' DoEvents lets the UI handle the clicks that set AcceptFit or AbortFit,
                        ' and the 100 ms pause sets a minimum gap between iterations.
                        System.Windows.Forms.Application.DoEvents()
                        Thread.Sleep(100)
                    Loop
                Catch ex As SolratoMathException When ex.Type = SolratoMathExceptionType.FatalMathError
                    ' A fatal math error during the iterations ends the fit as failed and is not
                    ' rethrown; EndFit still runs in the Finally below.
                    message = "Calculating fit failed due to a math error." & vbCrLf & _
                        "Please check initial values for parameters."
                    _fitSuccessful = False
                End Try
            Finally
                ' EndFit runs after every outcome of the iteration loop, including abort and math
                ' errors.
                mathFit.EndFit()
            End Try

            If Not _fitSuccessful Then
                Exit Function
            End If

            ' cIx counts curves in the same subset and sorted cycle order used when they were
            ' added, so Parameters(cIx) belongs to this cycle.
            Dim cIx As Integer = 0
            For sIndex = 0 To _curveSet.NoSubsets - 1
                sampleSubset = _curveSet.GetSubset(sIndex)
                cNames = sampleSubset.SortedCycleNames
                For cIndex = 0 To cNames.Length - 1
                    cName = cNames(cIndex)
                    ' The fit returns the expanded parameter names, so each one finds the entry
                    ' that InitParameters created.
                    For Each current As ModelFit.FitCurveParameter In mathFit.Parameters(cIx)
                        rParameter = GetParameter(sIndex, cName, current.Name)

                        rParameter.Value = current.Value
                        rParameter.StandardError = current.StandardError
                    Next current
                    cIx += 1
                Next cIndex
            Next sIndex
            ' Chi² is stored only after a successful fit and is shown in the report grid.
            _chi2 = mathFit.Chi2

            Return True

        Catch ex As Exception

            ' Any other error is shown to the user. AutoRedraw is switched back on because
            ' DrawCurvesInChart may have stopped after switching it off.
            ExceptionManager.Instance.ShowDialog(fitControl.FindForm(), ex)
            fitControl.Chart.AutoRedraw = True
            _fitSuccessful = False
            Exit Function
        Finally
            ' Removes the temporary progress curves in every case, including the early exits for
            ' count limits.
            fitControl.Chart.ClearTemporary()
        End Try
    End Function

    Private Sub DrawCurvesInChart( _
            ByVal chart As KinChartControl, _
            ByVal mathFit As Math.ModelFit.ModelBase)
        ' Redraws the fit's current curves as temporary chart curves. Redraw stays off while they
        ' are replaced, so the chart is not repainted once per curve.
        chart.AutoRedraw = False
        chart.ClearTemporary()
        For idx As Integer = 0 To mathFit.NoCurves - 1
            Select Case _modelType
                Case Solrato.Math.ModelType.Expression
                    chart.CreateExpressionCurve( _
                        "", mathFit.BChart5Expression(idx), _
                        mathFit.GetCurveStartTime(idx), mathFit.GetCurveEndTime(idx), Color.Black)
                Case Solrato.Math.ModelType.Ode
                    ' ODE curves also need that curve's parameter list, read through the ODE type.
                    chart.CreateODECurve( _
                        mathFit.BChart5Expression(idx), _
                        CType(mathFit, ODE).BChart5ParameterList(idx), _
                        mathFit.GetCurveStartTime(idx), mathFit.GetCurveEndTime(idx), _
                        Color.Black)
                Case Solrato.Math.ModelType.Riode
                    chart.CreateRIODECurve( _
                        "", mathFit.BChart5Expression(idx), _
                        mathFit.GetCurveStartTime(idx), mathFit.GetCurveEndTime(idx), _
                        Color.Black, False)
            End Select
        Next idx
        chart.AutoRedraw = True
    End Sub
    Protected Friend Overrides Sub DisplayResults(ByVal fitControl As FitControl)
        ' Saved before tabs are shown or hidden below, so a later reset can restore the original
        ' tabs and the selection.
        _numberOfTabsBeforeDisplayResults = fitControl.TabControl.TabCount
        _selectedTabIndexBeforeDisplayResults = fitControl.TabControl.SelectedIndex
        ' Kinetics results show the residuals tab and hide the QC tab.
        fitControl.ShowQCTabPage = False
        fitControl.ShowResidualsTab = True

        DisplayCurvesFitsAndResiduals(fitControl)

        ' Place parameter table and results on results (first) tab
        DisplayParameters(fitControl)

        DisplayReportParameters(fitControl.ReportGrid)
    End Sub
    Private Sub DisplayCurvesFitsAndResiduals(ByVal fitControl As FitControl)
        Dim curveItem As KinCurveItem
        Dim curveName As String
        Dim startTime, finishTime As Double
        Dim curveNumber As Integer
        Dim curveColor As Color
        Dim parameters As String
        Dim expression As String = ""

        Dim xValues As Double() = Nothing
        Dim yValues As Double() = Nothing
        Dim fYValues As Double() = Nothing

        With fitControl
            ' Draws every curve with its fitted curve, then the residuals (measured minus fitted)
            ' on the residuals chart. Both charts are cleared first and stay in update mode while
            ' curves are added, so old results do not remain.
            .Chart.BeginUpdate()
            .ResidualsChart.BeginUpdate()
            .ClearChart()
            .ClearResidualsChart()

            .SetChartMode(EnumsAndHelp.KineticsAffinityMode.Kinetics)

            Dim sampleSubset As SampleSubSetItem

            For Each sampleSubset In _curveSet
                ' With one subset each curve keeps its own color (Color.Empty); with several
                ' subsets, all curves of a subset share the subset's color.
                If _curveSet.NoSubsets = 1 Then
                    curveColor = Color.Empty
                Else
                    curveColor = KineticsAffinity.GetColor(sampleSubset.SubsetIndex)
                End If
                Dim cNames() As String = sampleSubset.SortedCycleNames
                For cIdx As Integer = 0 To cNames.Length - 1
                    Dim cName As String = cNames(cIdx)
                    curveItem = sampleSubset.GetCurve(cName)
                    If _curveSet.NoSubsets = 1 Then
                        curveName = curveItem.ToolTip
                    Else
                        ' With several subsets the name gets an Rmax_ prefix and the subset
                        ' number, so curve names stay distinct.
                        curveName = "Rmax_" & sampleSubset.SubsetNumber & " " & curveItem.ToolTip
                    End If

                    ' Add curve to chart
                    curveNumber = curveItem.DisplayInChart(.Chart, curveName, curveColor, False)

                    ' The fitted curve covers the same time range as the measured data.
                    curveItem.GetXMinMax(startTime, finishTime)
                    curveItem.GetDoubleArrays(True, xValues, yValues)

                    Select Case _modelType
                        Case Solrato.Math.ModelType.Expression
                            ' The Expression branch builds two texts from the unexpanded template:
                            ' model|t|k=0.1|... for the chart and t;k=0.1;... for the calculation.
                            ' Values use invariant culture, so the decimal point is the same in
                            ' any locale.
                            expression = _model & "|" & _variable
                            parameters = _variable
                            For Each p As TemplateParameterItem In ParametersTemplate
                                Dim rParameter As FittedParameterItem = _
                                    GetParameter(sampleSubset.SubsetIndex, cName, p.Name)
                                parameters &= ";" & rParameter.Name & "=" _
                                    & rParameter.Value.ToString( _
                                        System.Globalization.NumberFormatInfo.InvariantInfo)
                                expression &= "|" & rParameter.Name & "=" _
                                    & rParameter.Value.ToString( _
                                        System.Globalization.NumberFormatInfo.InvariantInfo)
                            Next p
                            .Chart.CreateExpressionCurve("Fitted " & curveName, _
                                expression, startTime, finishTime, Color.Black)
                            fYValues = CurveMathUtil.CurveCalculateExpression( _
                                _model, parameters, xValues)
                        Case Solrato.Math.ModelType.Riode
                            ' The expression carries the full fitted values, so the fitted curve
                            ' and the residuals are computed from the fit itself.
                            expression = _
                                GetRIODEExpression(sampleSubset.SubsetIndex, cName)
                            ' The RIODE fitted curve is created with the measured curve's number
                            ' as its first argument, and its text already holds this cycle's
                            ' fitted values and restart times.
                            .Chart.CreateRIODECurve(curveNumber, _
                                 "Fitted " & curveName, expression, _
                                 startTime, finishTime, Color.Black)
                            fYValues = CurveMathUtil.CurveCalculateRIODE( _
                                expression, xValues)
                    End Select

                    ' Calculate residuals
                    For idx As Integer = 0 To xValues.Length - 1
                        ' Overwrites the fitted values in place with measured minus fitted; both
                        ' arrays are based on the same xValues, so their indices match.
                        fYValues(idx) = yValues(idx) - fYValues(idx)
                    Next idx

                    ' Add curve to residual chart
                    If curveColor = Color.Empty Then
                        .ResidualsChart.CreateResidualCurve("Residuals " & curveName, _
                        xValues, fYValues, curveItem.Color)
                    Else
                        .ResidualsChart.CreateResidualCurve("Residuals " & curveName, _
                                                xValues, fYValues, curveColor)
                    End If
                Next cIdx
            Next sampleSubset

        End With
        ' A fixed line at zero on the residuals chart marks where a perfect fit would lie.
        fitControl.ResidualsChart.CreateFixedHorizontalCursor(0, Color.Black)
        fitControl.Chart.EndUpdate()
        fitControl.ResidualsChart.EndUpdate()

    End Sub

    Private Sub GetExpressionCurveParameters(ByVal subsetIndex As Integer, _
            ByVal cycleName As String, ByRef parameters As String, _
            ByRef parameterValues As Double(), ByRef expression As String)

        ' Returns, for one curve and from the unexpanded template, the parameter list t;p1;p2...,
        ' the values in the same order and the chart expression model|t|p1=v1|.... parameterValues
        ' is resized to the template count, so cIdx follows the template order.
        ReDim parameterValues(ParametersTemplate.Count - 1)
        parameters = _variable
        Dim cIdx As Integer = 0
        expression = _model & "|" & _variable
        Dim rParameter As FittedParameterItem
        For Each p As TemplateParameterItem In ParametersTemplate
            parameters &= ";" & p.Name
            rParameter = GetParameter(subsetIndex, cycleName, p.Name)
            parameterValues(cIdx) = rParameter.Value
            expression &= "|" & rParameter.NameEqualsValue
            cIdx += 1
        Next p
    End Sub

    Protected Function GetRIODEExpression( _
            ByVal subsetIndex As Integer, _
            ByVal cycleName As String) As String
        ' Create value expressions for each time segment
        Dim exp As String
        Dim expression As String
        Dim head As String
        Dim tail As String
        ' Builds one curve's RIODE text: fitted values replace the parameter references in the
        ' assignment sections, and each section after the initial one is prefixed with that
        ' curve's restart time. The base and variable sections are kept unchanged.
        exp = Me.Model
        Dim i As Integer

        ' The second @ ends the variable list. head keeps the base and the variables, and tail
        ' holds the initial and per-injection assignments; the @ dropped here is added back in the
        ' loop below.
        i = exp.IndexOf("@")
        i = exp.IndexOf("@", i + 1)
        head = exp.Substring(0, i)
        tail = exp.Substring(i + 1)

        expression = head

        For Each tp As TemplateParameterItem In Me._expParametersTemplate
            Dim rParameter As FittedParameterItem = _
                GetParameter(subsetIndex, cycleName, tp.Name)
            ' Each expanded name is replaced on its own, for example =kd#1; with kd#1's value.
            ' =kd; cannot match inside =kd#1; because the ; must follow the name directly. The R
            ' format keeps the full double value.
            tail = tail.Replace( _
                "=" & rParameter.Name & ";", _
                "=" & rParameter.Value.ToString( _
                    "R", _
                    System.Globalization.NumberFormatInfo.InvariantInfo _
                ) & ";" _
            )
        Next tp

        ' This curve's restart times supply the start time of each segment.
        Dim restartTimes As List(Of Double) = _
            _curveSet _
            .GetSubset(subsetIndex) _
            .GetCurve(cycleName) _
            .RestartTimes()

        ' inj = -1 marks the initial-value section, which gets no time prefix; later sections get
        ' restartTimes(inj) with one decimal. Example with restart times 30 and 150: the initial
        ' section, then 30.0;section1, then 150.0;section2, and the loop stops once inj reaches 2,
        ' leaving out any further sections.
        Dim inj As Integer = -1
        For Each section As String In tail.Split("@")
            If inj = -1 Then
                expression &= "@" & section
            Else
                expression &= "@" _
                    & restartTimes(inj).ToString( _
                        "F1", _
                        System.Globalization.NumberFormatInfo.InvariantInfo) & ";" _
                    & section
            End If
            inj += 1
            If inj = restartTimes.Count() Then
                Exit For
            End If
        Next section
        Return expression
    End Function

    ''' <summary>
    ''' Fills the parameter grid with a header row, an optional row of global values, then one row
    ''' per injection of each curve. Globals and locals take two columns (the value, and either the
    ''' standard error or the t-value as FitStatistics selects), and constants take one.
    ''' </summary>
    Private Sub DisplayParameters(ByVal fitControl As FitControl)
        With fitControl.ParametersGrid
            ' Get parameter constraints (order is always: global, local, constant)
            Dim nGlobals, nLocals, nConstants As Integer
            GetNumberOfParameters(nGlobals, nLocals, nConstants)

            ' Are we having a global scaling factor?
            Dim rowOffset As Integer = IIf(nGlobals > 0, 1, 0)

            'reset row and column count and formats
            .BeginUpdate()
            .ClearCells(GridRangeInfo.Cells( _
                0, 0, .RowCount, .ColCount), True)
            .Selections.Clear()
            .BackColor = Color.LightGray

            ' Set new dimensions for parameters table
            .ColCount = nGlobals * 2 + nLocals * 2 + nConstants
            Dim maxInjections As Integer = 0
            Dim noOfDataRows As Integer = 0
            ' Each curve takes as many rows as it has injections; maxInjections decides below
            ' whether injection-dependent globals can go in the single global row.
            For Each curveItem As KinCurveItem In _curveSet.Curves
                noOfDataRows += curveItem.NoInjections
                maxInjections = System.Math.Max(maxInjections, curveItem.NoInjections)
            Next
            rowOffset = IIf(nGlobals > 0, 1, 0)
            .RowCount = noOfDataRows + rowOffset

            'add the table column headers
            .Item(0, 0).Text = "Curve"
            .Item(1, 0).Text = " "
            Dim colIdx As Integer = 1

            Dim p As TemplateParameterItem
            For Each p In _parametersTemplate
                If p.Unit = "" Then
                    .Item(0, colIdx).Text = p.Name
                Else
                    .Item(0, colIdx).Text = p.Name & " (" & p.Unit & ")"
                End If
                ' The Tag keeps the display format, which value cells later pass to the
                ' parameter's default indexer to format the value.
                .Item(0, colIdx).Tag = p.Format
                If p.IsGlobal Or p.IsLocal Then
                    colIdx += 1
                    Select Case EvaluationItemBase.FitStatistics
                        Case FitStatistics.StandardError
                            .Item(0, colIdx).Text = "SE(" & p.Name & ")"
                        Case FitStatistics.TValue
                            .Item(0, colIdx).Text = "T(" & p.Name & ")"
                    End Select
                End If
                colIdx += 1
            Next p
            colIdx = 1
            Dim rowIdx As Integer = 1 'init row count to 1, first row as headings

            Dim rParameter As FittedParameterItem
            ' put global in row index 1
            If rowOffset > 0 Then
                ' Global values are read from the first sorted cycle of subset 0.
                Dim firstCurveName As String = _
                    _curveSet.GetSubset(0).SortedCycleNames()(0)
                For Each p In _parametersTemplate
                    If p.IsGlobal Then
                        ' A global in the global row must have a single value: either it does not
                        ' depend on injections, or no curve has more than one injection, in which
                        ' case its #1 value is shown.
                        If p.Injection = EnumsAndHelp.PrmInjection.Always _
                                    OrElse maxInjections = 1 Then
                            If p.Injection = EnumsAndHelp.PrmInjection.Always Then
                                rParameter = GetParameter(0, firstCurveName, p.Name)
                            Else
                                rParameter = GetParameter(0, firstCurveName, p.Name & "#1")
                            End If
                            .Item(1, colIdx).Text = _
                                rParameter(.Item(0, colIdx).Tag)
                            Select Case EvaluationItemBase.FitStatistics
                                Case FitStatistics.StandardError
                                    .Item(1, colIdx + 1).Text = rParameter.FormattedStandardError
                                Case FitStatistics.TValue
                                    .Item(1, colIdx + 1).Text = rParameter.FormattedTValue
                            End Select
                        End If
                    End If
                    ' This column walk must stay in step with the header walk: two columns for
                    ' globals and locals, one for constants.
                    If p.IsGlobal Or p.IsLocal Then
                        colIdx += 2
                    ElseIf p.IsConstant Then
                        colIdx += 1
                    End If
                Next p
                rowIdx += 1
            End If
            Dim multipleSubsets As Boolean = _curveSet.NoSubsets > 1
            For sIndex As Integer = 0 To _curveSet.NoSubsets - 1
                Dim sampleSubset As SampleSubSetItem = _curveSet.GetSubset(sIndex)
                Dim cNames() As String = sampleSubset.SortedCycleNames
                For cIndex As Integer = 0 To cNames.Length - 1
                    Dim curveItem As KinCurveItem = sampleSubset.GetCurve(cNames(cIndex))
                    .Item(rowIdx, 0).Text = _
                        curveItem.Name(multipleSubsets, sIndex + 1, sampleSubset.CurveName)
                    .Item(rowIdx, 0).WrapText = False
                    ' The name cell is merged down over all rows of a curve that has several
                    ' injections.
                    If curveItem.NoInjections > 1 Then
                        .CoveredRanges.Add(GridRangeInfo.Cells( _
                            rowIdx, 0, rowIdx + curveItem.NoInjections - 1, 0))
                    End If

                    colIdx = 1
                    For Each p In _parametersTemplate
                        ' Curve rows show locals, constants, and also injection-dependent globals
                        ' when some curve has several injections, because those globals cannot go
                        ' in the single global row.
                        If p.IsLocal OrElse p.IsConstant _
                                OrElse (p.IsGlobal AndAlso p.Injection <> EnumsAndHelp.PrmInjection.Always _
                                        AndAlso maxInjections > 1) Then
                            Dim pnames As New List(Of String)
                            ' An injection-dependent parameter becomes one name per injection of
                            ' this curve, each written one row lower; 3 injections put kd#1 to
                            ' kd#3 in rows rowIdx to rowIdx+2.
                            If p.Injection <> EnumsAndHelp.PrmInjection.Always Then
                                For i As Integer = 1 To curveItem.NoInjections
                                    pnames.Add(p.Name & "#" & i.ToString)
                                Next
                            Else
                                pnames.Add(p.Name)
                            End If

                            Dim inj = 0
                            For Each name As String In pnames
                                rParameter = _
                                    GetParameter(sIndex, cNames(cIndex), name)

                                .Item(rowIdx + inj, colIdx).Text &= _
                                    rParameter(.Item(0, colIdx).Tag)
                                ' Constants get no statistics column.
                                If p.IsLocal OrElse p.IsGlobal Then
                                    Select Case EvaluationItemBase.FitStatistics
                                        Case FitStatistics.StandardError
                                            .Item(rowIdx + inj, colIdx + 1).Text &= _
                                                rParameter.FormattedStandardError
                                        Case FitStatistics.TValue
                                            .Item(rowIdx + inj, colIdx + 1).Text &= _
                                                rParameter.FormattedTValue
                                    End Select
                                End If
                                inj += 1
                            Next
                        End If
                        If p.IsGlobal Or p.IsLocal Then
                            colIdx += 2
                        ElseIf p.IsConstant Then
                            colIdx += 1
                        End If
                    Next p
                    ' Moving down by the curve's injection count reaches the next curve's first
                    ' row.
                    rowIdx += curveItem.NoInjections
                Next cIndex
            Next sIndex

            ' Resize columns
            For i As Integer = 1 To .RowCount
                ' Only filled cells turn white, so empty cells keep the light gray background.
                For j As Integer = 1 To .ColCount
                    If .Item(i, j).Text.Length > 0 Then
                        .Item(i, j).BackColor = Color.White
                    End If
                Next j
            Next i
            .ColWidths.ResizeToFit( _
                GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), _
                GridResizeToFitOptions.IncludeHeaders)

            .EndUpdate()
            .Refresh()
        End With
    End Sub
    Protected Overrides Sub DisplayReportParameters(ByVal reportGrid As GridControl)
        ' Fills the report grid with derived values. Row 1 holds results computed from global,
        ' injection-independent parameters, plus Chi² and the U-value; rows from 2 on hold
        ' per-curve or per-injection results. With no report parameters the grid is emptied.
        If (_reportParameters.Count = 0) Then
            reportGrid.HideRows(0) = True
            reportGrid.RowCount = 0
            Return
        End If

        Dim evaluator As New Math.ExpressionEvaluator.ExpressionEvaluator()

        With reportGrid
            .BeginUpdate()
            Try
                'reset row and column count and formats
                .ClearCells(GridRangeInfo.Cells( _
                    0, 0, .RowCount, .ColCount), True)
                .Selections.Clear()
                .BackColor = Color.LightGray

                ' check if we have any local parameters
                Dim curveParameters As Boolean = False
                Dim injectionParameters As Boolean = False
                Dim colIdx = 1
                Dim rowOffset As Integer = 0
                Dim p As TemplateParameterItem
                Dim rParameter As FittedParameterItem
                ' This pass only classifies the inputs: any injection-dependent input needs one
                ' row per injection; otherwise, local or constant inputs need one row per curve.
                For Each item As ReportParameterItem In _reportParameters
                    For Each paramName As String In item.ParameterNames
                        p = GetTemplateParameter(paramName, True)
                        If p.Injection <> EnumsAndHelp.PrmInjection.Always Then
                            injectionParameters = True
                        ElseIf p.IsLocal Or p.IsConstant Then
                            curveParameters = True
                        End If
                    Next paramName
                    colIdx += 1
                Next item

                ' One column per report parameter plus Chi² and U-value, after column 0 for curve
                ' names.
                .ColCount = _reportParameters.Count + 1 + 1
                rowOffset = 1
                ' Row count example: curves with 1, 2 and 3 injections give 1 + 6 = 7 rows if any
                ' input depends on injections; with only curve inputs and 3 curves it is 1 + 3 =
                ' 4.
                If injectionParameters Then
                    Dim curveItem As KinCurveItem
                    For Each curveItem In _curveSet.Curves()
                        rowOffset += curveItem.NoInjections
                    Next curveItem
                ElseIf curveParameters Then
                    rowOffset += _curveSet.NoCurves
                End If
                .RowCount = rowOffset
                .Item(0, 0).Text = "Curve"
                .Item(1, 0).Text = " "
                colIdx = 1

                Dim reportParameter As ReportParameterItem
                For Each reportParameter In _reportParameters
                    .Item(0, colIdx).Text = reportParameter.Name
                    colIdx += 1
                Next reportParameter
                .Item(0, colIdx).Text = "Chi² (RU²)"
                .Item(0, colIdx + 1).Text = "U-value"

                'display the parameter values
                colIdx = 1
                Dim supported As Boolean
                For Each reportParameter In _reportParameters
                    evaluator.Variables.Clear()
                    supported = True

                    ' Row 1 is filled only when every input is global and injection-independent,
                    ' and GetAnyParameter supplies the value. If any input is not, the cell stays
                    ' empty.
                    For Each paramName As String In reportParameter.ParameterNames
                        p = GetTemplateParameter(paramName, True)
                        If p.IsGlobal AndAlso p.Injection = EnumsAndHelp.PrmInjection.Always Then
                            rParameter = GetAnyParameter(paramName)
                            evaluator.SetVariableValue(paramName, rParameter.Value)
                        Else
                            supported = False
                            Exit For
                        End If
                    Next paramName
                    If supported Then
                        Dim value As Double = _
                            evaluator.EvaluateNumber(reportParameter.Definition)
                        .Item(1, colIdx).Text = reportParameter(value)
                        .Item(1, colIdx).Tag = value
                    End If
                    colIdx += 1
                Next reportParameter

                ' Chi² goes in the second-to-last column, and its Tag keeps the unformatted
                ' number.
                .Item(1, .ColCount - 1).Text = _
                    NumberFormatter.FormatToSignificantDigits(_chi2, _CHI2_DIGITS, Nothing)
                .Item(1, .ColCount - 1).Tag = _chi2

                Try
                    ' The U-value is shown multiplied by 100 with no decimals, so 0.123 shows 12.
                    If Double.IsNaN(_uValue) Then
                        .Item(1, .ColCount).Text = "N/A"
                    Else
                        .Item(1, .ColCount).Text = _
                            NumberFormatter.FormatDecimals(100 * _uValue, 0, Nothing)
                        .Item(1, .ColCount).Tag = 100 * _uValue
                    End If
                Catch ex As Exception
                    ' The match is on the exact type name, so only ArithmeticException itself
                    ' shows N/A; a derived type or any other exception is thrown again.
                    If ex.GetType().Name = "ArithmeticException" Then
                        .Item(1, .ColCount).Text = "N/A"
                    Else
                        Throw ex
                    End If
                End Try

                ' With only the summary row there are no per-curve results; the Finally block
                ' still ends the update.
                If .RowCount = 1 Then
                    .RowStyles(1).BackColor = Color.White
                    .ColWidths.ResizeToFit( _
                        GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), _
                        GridResizeToFitOptions.IncludeHeaders)
                    Return
                End If

                Dim multipleSubsets As Boolean = _curveSet.NoSubsets > 1

                ' Fill in values for global, constant, rest injection specific parameters
                ' and calculated Expression
                Dim currentInjectionParameters As New List(Of String)
                Dim currentGlobalParameters As New List(Of String)
                Dim currentCurveParameters As New List(Of String)

                ' Per-curve rows start at 2, after the header row and the summary row.
                rowOffset = 2
                For Each sampleSubset As SampleSubSetItem In _curveSet
                    For Each curveItem As KinCurveItem In sampleSubset
                        .Item(rowOffset, 0).Text = _
                            curveItem.Name(multipleSubsets, sampleSubset. _
                                                     SubsetNumber, sampleSubset.CurveName)
                        .Item(rowOffset, 0).WrapText = False
                        colIdx = 1
                        Dim maxInjections As Integer = 0
                        For Each item As ReportParameterItem In _reportParameters
                            currentInjectionParameters.Clear()
                            currentGlobalParameters.Clear()
                            currentCurveParameters.Clear()
                            ' Inputs are split into injection-dependent, curve (local or constant)
                            ' and global groups; global values are looked up per curve like the
                            ' others.
                            For Each paramName As String In item.ParameterNames
                                p = GetTemplateParameter(paramName, True)
                                If p.Injection <> EnumsAndHelp.PrmInjection.Always Then
                                    currentInjectionParameters.Add(paramName)
                                ElseIf p.IsLocal Or p.IsConstant Then
                                    currentCurveParameters.Add(paramName)
                                ElseIf p.IsGlobal Then
                                    currentGlobalParameters.Add(paramName)
                                End If
                            Next paramName

                            ' Variables are cleared for each report item, so values set for
                            ' another item cannot carry over.
                            evaluator.Variables.Clear()
                            For Each paramName As String In currentGlobalParameters
                                rParameter = _
                                    GetParameter( _
                                        sampleSubset.SubsetIndex, _
                                        curveItem.CycleName, _
                                        paramName _
                                    )
                                evaluator.SetVariableValue(paramName, rParameter.Value)
                            Next paramName

                            For Each paramName As String In currentCurveParameters
                                rParameter = _
                                    GetParameter( _
                                        sampleSubset.SubsetIndex, _
                                        curveItem.CycleName, paramName _
                                    )
                                evaluator.SetVariableValue(paramName, rParameter.Value)
                            Next paramName

                            ' With injection-dependent inputs the definition is evaluated once per
                            ' injection: those inputs are set from injection i and the result goes
                            ' to row rowOffset + i - 1. Curve and global values stay set across
                            ' the injections.
                            If currentInjectionParameters.Count >= 1 Then
                                For i As Integer = 1 To curveItem.NoInjections
                                    For Each paramName As String In currentInjectionParameters
                                        rParameter = _
                                            GetParameter( _
                                                sampleSubset.SubsetIndex, _
                                                curveItem.CycleName, _
                                                paramName, _
                                                i _
                                            )
                                        evaluator.SetVariableValue(paramName, rParameter.Value)
                                    Next paramName
                                    Dim value As Double = _
                                        evaluator.EvaluateNumber(item.Definition)
                                    .Item(rowOffset + i - 1, colIdx).Text = item(value)
                                    .Item(rowOffset + i - 1, colIdx).Tag = value
                                Next i
                                maxInjections = System.Math.Max(maxInjections, curveItem.NoInjections)
                            ElseIf currentCurveParameters.Count >= 1 Then
                                Dim value As Double = evaluator.EvaluateNumber(item.Definition)
                                .Item(rowOffset, colIdx).Text = item(value)
                                .Item(rowOffset, colIdx).Tag = value
                                maxInjections = System.Math.Max(maxInjections, 1)
                            End If
                            colIdx += 1
                        Next item
                        ' maxInjections is the most rows any item used for this curve. It sets how
                        ' far the name cell is merged and how many rows the next curve skips;
                        ' items with only global inputs add nothing here.
                        If maxInjections > 1 Then
                            .CoveredRanges.Add(GridRangeInfo.Cells( _
                                rowOffset, 0, rowOffset + maxInjections - 1, 0))
                        End If
                        rowOffset += maxInjections
                    Next
                Next sampleSubset

                ' Resize columns
                For i As Integer = 1 To .RowCount
                    For j As Integer = 1 To .ColCount
                        If .Item(i, j).Text.Length > 0 Then
                            .Item(i, j).BackColor = Color.White
                        End If
                    Next j
                Next i
                .ColWidths.ResizeToFit( _
                    GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), _
                    GridResizeToFitOptions.IncludeHeaders)
            Finally
                .EndUpdate()
                .Refresh()
            End Try
        End With
    End Sub

    Friend Overrides Function ModelType() As EnumsAndHelp.KineticsAffinityMode
        ' Tells the evaluation that this model belongs to the kinetics mode.
        Return EnumsAndHelp.KineticsAffinityMode.Kinetics
    End Function

    Public Overrides ReadOnly Property ParametersTemplate() As TemplateParameterListItem
        Get
            ' Returns the unexpanded template; the per-injection names are in
            ' ExpParametersTemplate.
            Return _parametersTemplate
        End Get
    End Property

    Protected Overloads Sub Clone(ByVal target As ModelKinetics)
        ' Copies the kinetics state onto target, with the expanded list cloned, and then lets the
        ' base class copy its own state.
        target._baseExpression = _baseExpression
        target._expParametersTemplate = _expParametersTemplate.Clone
        target._noInjections = _noInjections
        target._uValue = _uValue

        MyBase.Clone(target)
    End Sub

    Friend Sub DisplayComponents( _
            ByVal chart As KinChartControl, _
            ByVal subsetIndex As Integer, ByVal fileNumber As Integer, _
            ByVal cycleNumber As Integer)
        ' Draws one cycle's total RIODE curve at 200 points, one curve for each listed component,
        ' and a Bulk+Drift curve holding what the components leave over.
        Dim startTime, endTime, timeSpan As Double
        _curveSet.GetSubset(subsetIndex) _
            .GetCurve(fileNumber, cycleNumber).GetXMinMax(startTime, endTime)
        ' Example: start 0 and end 200 give a step of 1, so the points run from 0 to 199 and the
        ' last is then set to 200, which makes the final step twice the others.
        timeSpan = (endTime - startTime) / 200

        Dim xValues(199) As Double
        xValues(0) = startTime
        For time As Integer = 1 To 199
            xValues(time) = xValues(time - 1) + timeSpan
        Next
        xValues(199) = endTime
        Dim expression As String
        ' The cycle name is built as fileNumber-cycleNumber, for example 3-2.
        expression = GetRIODEExpression( _
            subsetIndex, _
            fileNumber & "-" & cycleNumber _
        )
        Dim yValues As Double() = Nothing
        Dim comps As List(Of Double()) = Nothing
        ' Fills yValues with the total curve and comps with component arrays, which the loop below
        ' indexes by equation position.
        CurveMathUtil.CurveCalculateRIODEComp( _
            expression, xValues, yValues, comps)

        chart.CreateCurve("Total", xValues, yValues, Color.Black)

        ' drift starts as a copy of the total, and each drawn component is subtracted from it,
        ' leaving the remainder.
        Dim drift(yValues.Length - 1) As Double
        Array.Copy(yValues, drift, yValues.Length)

        Dim comp As Double() = Nothing

        ' The text before the first @ is the base model, whose ;-separated tokens are scanned for
        ' equations.
        Dim modelPart As String = expression.Substring(0, expression.IndexOf("@"))

        Dim compIdx As Integer

        For Each name As String In _components
            compIdx = 0
            ' compIdx counts only tokens that look like name= assignments, so the variable and
            ' other tokens do not shift the index into comps.
            For Each t As String In modelPart.Split(";")
                'is test to see if t is an expression and not the variable
                If Regex.IsMatch( _
                        t, _
                        "\A\s*[a-zA-Z][a-zA-Z0-9]*=", _
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase _
                ) Then
                    ' This left-side comparison is case-sensitive after trimming, even though the
                    ' pattern test ignores case.
                    If t.Trim.StartsWith(name & "=") Then
                        comp = comps.Item(compIdx)
                        chart.CreateCurve(name, xValues, comp, KineticsAffinity.GetColor( _
                            compIdx))
                        For idx As Integer = 0 To xValues.Length - 1
                            drift(idx) -= comp(idx)
                        Next idx
                    End If
                    compIdx += 1
                End If
            Next t
        Next name


        ' After the loops compIdx equals the number of equations found, or stays 0 when
        ' _components is empty, and the remainder is colored with the next index after it.
        chart.CreateCurve("Bulk+Drift", xValues, drift, KineticsAffinity.GetColor(compIdx + 1))
    End Sub

    Friend ReadOnly Property ExpParametersTemplate() As TemplateParameterListItem
        Get
            ' The expanded list filled by GenerateExpandedParametersList.
            Return _expParametersTemplate
        End Get
    End Property

    Protected Friend Overridable Function HasQC() As Boolean
        ' Kinetics models report no QC unless a subclass overrides this.
        Return False
    End Function

    Protected Friend Overrides Sub Save(ByVal modelSection As XmlManagement.XmlSection)
        MyBase.Save(modelSection)
        ' The U-value is added under the UValue node after the base class content.
        modelSection.AddChildNode(_NODE_U_VALUE, _uValue)
    End Sub

    Protected Friend Overrides Sub Open( _
            ByVal modelSection As XmlManagement.XmlSection, ByVal curveSet As CurveSetItem)
        MyBase.Open(modelSection, curveSet)
        ' A missing or empty UValue node leaves the U-value as NaN.
        If String.IsNullOrEmpty(modelSection.GetString(_NODE_U_VALUE)) Then
            _uValue = Double.NaN
        Else
            _uValue = modelSection.GetDouble(_NODE_U_VALUE)
        End If

        ' The expanded list is rebuilt from the template and the curve set's current largest
        ' injection count, because fitted parameters are keyed by expanded names.
        _noInjections = _curveSet.MaxNoInjections
        GenerateExpandedParametersList()
    End Sub
End Class
