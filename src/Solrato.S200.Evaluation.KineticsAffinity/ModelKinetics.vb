' Fits kinetic models to sets of sensorgram curves and presents the results. For the RIODE2 type
' it builds a piecewise expression with two segments per injection from `_baseExpression`, and it
' expands injection-dependent parameters into name#0..name#N entries in `_expParametersTemplate`.
' `InitParameters` creates one fitted parameter per subset, cycle and expanded name and seeds it
' from curve data. `Fit` hands these to a `Solrato.Math` model, iterates with live chart and label
' feedback, and writes values and errors back in the same subset/cycle order. The display methods
' read those values to draw fitted and residual curves and to fill the parameter, report and
' export grids. `AddCurveSet` (or `Open`) must set `_curveSet` and `_noInjections` before
' `InitParameters`, `Fit` or `GetRIODEExpression` are used.
Imports Solrato.Math
Imports Solrato.Math.CurveMathUtil
Imports Solrato.Math.ModelFit
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports Syncfusion.Windows.Forms.Grid
Imports System.Xml
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp
Imports Solrato.S200.SharedModules
Imports Solrato.ExceptionManagement
Imports Solrato.XmlManagement

''' <summary>
''' Abstract kinetic model built on `ModelBase`, whose `_model`, `_variable`, `_modelType`,
''' `_curveSet`, `_parameters` and `_parametersTemplate` members it reads and rewrites throughout.
''' </summary>
Public MustInherit Class ModelKinetics
    Inherits ModelBase

#Region " Variables "

    '/// <summary>
    '/// Holds list of components
    '/// </summary>
    '/// <remarks>
    '/// List of components is used in the case when the formula has been created
    '/// as sum of different terms (N-terms).
    '/// </remarks>
    Protected _components As New List(Of String)

    '/// <summary>
    '/// Holds the model expression
    '/// </summary>
    '/// <remarks>
    '/// Internally the derived class can use other variable for the expression.
    '/// This base class will get the expression with this variable.
    '/// </remarks>
    Protected _baseExpression As String = ""

    '/// <summary>
    '/// Holds parameters to be used in evaluation (used for fitting).
    '/// </summary>
    Protected _expParametersTemplate As New TemplateParameterListItem

    '/// <summary>
    '/// The number of injections for the model
    '/// </summary>
    Protected _noInjections As Integer = 0

    ''' <summary>
    ''' U-value shown in the report grid as a percentage. `NaN` means no value, and it is written as
    ''' "N/A". `Save` writes it under the UValue node, and `Open` resets it to `NaN` when that node
    ''' is empty.
    ''' </summary>
    Protected _uValue As Double = Double.NaN
#End Region

#Region " Declare _controlfp "
    ' clear the math module error bits (invalid & inexact operations)
    Private Const _EM_INEXACT As UInt32 = &H1
    ''' <summary>
    ''' Exception bits of the C runtime floating-point control word; setting a bit through
    ''' `_controlfp` masks the corresponding exception.
    ''' </summary>
    Private Const _EM_INVALID As UInt32 = &H10
    ''' <summary>
    ''' `_controlfp` sets the control-word bits chosen by mask to those in newValue.
    ''' `DisplayReportParameters` passes the same bits for both arguments, which masks
    ''' invalid-operation and inexact exceptions before it formats values that may be `NaN`.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("msvcrt.dll", EntryPoint:="_controlfp", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
    Private Shared Function _controlfp(ByVal newValue As UInt32, ByVal mask As UInt32) As UInt32
    End Function
#End Region

#Region " Constants"
    ''' <summary>
    ''' XML node name shared by `Save` and `Open`, so both must use the same constant for the
    ''' U-value to round-trip.
    ''' </summary>
    Private Const _NODE_U_VALUE As String = "UValue"
#End Region


#Region "Constructor"
    ''' <summary>
    ''' Derived models start as RIODE2 with "t" as the independent variable. `InitParameters`
    ''' generates the piecewise expression only when `_modelType` is still RIODE2.
    ''' </summary>
    Protected Sub New()
        _modelType = MathModelType.RIODE2
        _variable = "t"
    End Sub

#End Region

#Region " Open model "
    ''' <summary>
    ''' After the base reader runs, `_model` holds the plain model text. It is kept in
    ''' `_baseExpression` because `GenerateRIODEExpression` later replaces `_model` with generated
    ''' text built from this copy.
    ''' </summary>
    Protected Overrides Sub ReadModelFromXML(ByVal modelSection As XmlSection)
        MyBase.ReadModelFromXML(modelSection)
        ' Must happen before any call to `GenerateRIODEExpression`, otherwise the generated text
        ' would start from an empty base.
        _baseExpression = _model

        'Components
        OpenComponents(modelSection)
    End Sub
#End Region

#Region " AddIData "

    ''' <summary>
    ''' Stores the curve set and the largest injection count found among its curves. That count
    ''' fixes how many injection segments and name#i parameters are generated, so this must run
    ''' before `InitParameters`. It returns `True` and leaves message untouched.
    ''' </summary>
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean
        _curveSet = curveSet
        ' A curve with fewer injections than this maximum still gets parameters up to name#N, but
        ' `GetRIODEExpression` uses only as many segments as that curve has restart times.
        _noInjections = _curveSet.MaxNoInjections

        Return True
    End Function
#End Region

#Region "GenerateRIODEExpression()"

    '/// <summary>
    '/// Generates the RIODE expression
    '/// </summary>
    Private Sub GenerateRIODEExpression()
        ' Builds the text from the base expression, so calling it again does not nest earlier
        ' output. Example: base E, variable t, ka (Always), km (OnlyAss), kd (OnlyDiss) and two
        ' injections gives
        ' "E@t;ka;km;kd@ka=ka;km=km#0;kd=kd#0;@km=km#1;kd=kd#0;@km=km#0;kd=kd#1;@km=km#2;kd=kd#0;@km=km#0;kd=kd#2;".
        ' The text holds base, header and initial segments, then an association and a dissociation
        ' segment per injection.
        Dim expression As New StringBuilder(_baseExpression)
        'Only one expression
        expression.Append("@")
        ' The header lists the independent variable followed by every template parameter name in
        ' template order, separated by semicolons.
        expression.Append(_variable)
        For Each p As TemplateParameterItem In _parametersTemplate
            'Add all parameters
            expression.Append(";"c)
            expression.Append(p.Name)
        Next

        'Initializations
        expression.Append("@")
        ' The initial segment keeps Always parameters at their own value and starts every other
        ' parameter from its name#0 entry. `GenerateExpandedParametersList` creates that entry as
        ' a non-fitted parameter with start value "0".
        For Each p As TemplateParameterItem In _parametersTemplate
            'if parameter depends on injection expression will be <par>#0
            If p.Injection = PrmInjection.Always Then
                'Add injection initialization
                expression.Append(p.Name)
                expression.Append("=")
                expression.Append(p.Name)
                expression.Append(";"c)
            Else
                'Add injection initialization only for injection 0
                expression.Append(p.Name)
                expression.Append("=")
                expression.Append(p.Name)
                expression.Append("#0")
                expression.Append(";"c)
            End If
        Next

        'Add one expression segment for each injection.
        expression.Append("@")
        ' With `_noInjections` = 0 the loop body never runs, and the text ends with the "@"
        ' appended just above, after the initial segment. Within the loop, the closing "@" after
        ' the last dissociation segment is skipped so no empty segment follows.
        Dim i As Integer
        ' For injection i, two segments are written: the association phase, where OnlyAss
        ' parameters switch to #i, and then the dissociation phase, where OnlyDiss parameters
        ' switch to #i. Parameters of any other injection type are not reassigned inside these
        ' segments.
        For i = 1 To _noInjections
            'Add an expression for each of the injections that the parameter should
            'be used for. This includes all injection-dependent parameters.
            For Each p As TemplateParameterItem In _parametersTemplate
                'if pInjection is 0, it's either all injections, or only in dissociation phase.
                'Variables are named par#i
                Select Case p.Injection
                    ' Association segment: the association-only parameter takes this injection's
                    ' value, e.g. km=km#2 for i = 2.
                    Case PrmInjection.OnlyAss
                        expression.Append(p.Name)
                        expression.Append("=")
                        expression.Append(p.Name)
                        expression.Append("#")
                        expression.Append(i.ToString)
                        expression.Append(";"c)
                    ' During association a dissociation-only parameter is held at its #0 entry.
                    Case PrmInjection.OnlyDiss
                        expression.Append(p.Name)
                        expression.Append("=")
                        expression.Append(p.Name)
                        expression.Append("#0")
                        expression.Append(";"c)
                End Select
            Next
            'End of expression for this injection
            expression.Append("@")

            'Next add all injection depending parameters for the remaining injections
            'e.g. if the variable depnds on injection #2, the assignment should be
            'added for injection # 1 and 3.
            For Each p As TemplateParameterItem In _parametersTemplate
                ' Dissociation segment mirrors the association segment: association-only
                ' parameters fall back to #0 and dissociation-only parameters take #i.
                Select Case p.Injection
                    Case PrmInjection.OnlyAss
                        'Add all parameters that are concentration depended.
                        expression.Append(p.Name)
                        expression.Append("=")
                        expression.Append(p.Name)
                        expression.Append("#0")
                        expression.Append(";"c)
                    Case PrmInjection.OnlyDiss
                        'Add all parameters that are concentration depended.
                        expression.Append(p.Name)
                        expression.Append("=")
                        expression.Append(p.Name)
                        expression.Append("#")
                        expression.Append(i.ToString)
                        expression.Append(";"c)
                End Select
            Next
            'End of expression for this injection
            If i <> _noInjections Then expression.Append("@"c)
        Next

        ' `_model` now holds the generated text. `GetRIODEExpression` expects this exact layout,
        ' with at least two "@" separators before the initial segment.
        _model = expression.ToString
    End Sub
#End Region

#Region " GenerateExpandedParametersList()"

    ''' <summary>
    ''' Rebuilds `_expParametersTemplate` from `_parametersTemplate` in template order. Example: ka
    ''' (Always) and km (injection dependent) with `_noInjections` = 2 give ka, km#0, km#1, km#2.
    ''' `InitParameters`, `Fit`, `GetRIODEExpression` and `Open` all rely on this list, so it must
    ''' be regenerated whenever `_noInjections` or the template changes.
    ''' </summary>
    Private Sub GenerateExpandedParametersList()
        'Create list of parameters where the concentration depended parameters are extended,
        'E.g. km#1, km#2, ...
        _expParametersTemplate.Clear()
        For Each par As TemplateParameterItem In _parametersTemplate

            ' Always parameters are added as the same template object rather than a copy.
            If par.Injection = PrmInjection.Always Then
                'Just add the parameter
                _expParametersTemplate.Add(par)
            Else
                'Add the extensions to the name. E.g. km#1. Extended parameters are created with the 
                'standard paramater values. The initial value of km#1 is the same as for the Kinetics parameter ka.

                'First add the parameter element without injection
                _expParametersTemplate.Add(New TemplateParameterItem(par.Name + "#0", ParameterFit.NoFit, False, "0", PrmFormat.User, par.Unit, PrmInjection.Always, False)) 'extended paramatrs are for internal use only

                'First add the parameter element for injection 1
                For i As Integer = 1 To _noInjections

                    'Add the standard item as base (Name, fit-status and isPositive)
                    _expParametersTemplate.Add(New TemplateParameterItem(par, par.Name + "#" + i.ToString))
                Next
            End If
        Next
    End Sub
#End Region

#Region " InitParameters()"

    ''' <summary>
    ''' Order matters. It first generates the expression (RIODE2 only) and the expanded list, then
    ''' registers one `FittedParameterItem` per subset, cycle and expanded name. A second pass sets
    ''' start values from the cycle's curve data according to each template item's `MapTo`.
    ''' Parameters whose `MapTo` matches no case keep their initial value.
    ''' </summary>
    Protected Sub InitParameters()
        'Create the final expression based on the parameter injection dependence
        If _modelType = MathModelType.RIODE2 Then GenerateRIODEExpression()

        'Create part of _expParametersTemplate where the concentration depended parameters are extended,
        'E.g. km#1, km#2...
        GenerateExpandedParametersList()

        Dim ParameterKey As String
        Dim subset As SampleSubSetItem
        Dim par As FittedParameterItem

        ' First pass: keys are built by `ParameterKey` from subset index, cycle name and expanded
        ' parameter name. The seeding pass and `Fit` look parameters up with the same three
        ' values.
        For s As Integer = 0 To _curveSet.NoSubsets - 1
            subset = _curveSet.GetSubset(s)

            'Get includes cycles
            Dim cycles() As String = subset.AllIncludedCycleNames.Split(";"c)

            For Each cycle As String In cycles
                'Add the parameters based on the expanded parameter list.
                For Each p As TemplateParameterItem In _expParametersTemplate
                    ParameterKey = Me.ParameterKey(s, cycle, p.Name)

                    _parameters.Add(ParameterKey, New FittedParameterItem(p.Name))
                Next
            Next
        Next

        Dim cycleItem As KinCurveItem
        Dim injection As Integer

        'Init of start values.
        For s As Integer = 0 To _curveSet.NoSubsets - 1
            subset = _curveSet.GetSubset(s)
            ' The seeding pass iterates the sorted cycle names, which must be the same set as the
            ' split string above for `GetParameter` to find the keys created there.
            Dim cycles() As String = subset.SortedIncludedCycleNames

            For Each cycle As String In cycles
                cycleItem = subset.GetCurve(cycle)


                For Each p As TemplateParameterItem In _expParametersTemplate
                    par = GetParameter(s, cycle, p.Name)
                    If p.Injection <> PrmInjection.Always Then
                        'The index is inte Model name - e.g. Km#3 --> 2
                        Dim indexPos As Integer = par.Name.LastIndexOf("#")
                        ' All characters after the last "#" are read and turned into a
                        ' zero-based index, e.g. km#3 gives 2.
                        injection = Integer.Parse(par.Name.Substring(indexPos + 1)) - 1
                    Else
                        ' Always parameters, including the #0 entries, are seeded from the first
                        ' injection (index 0). Example: km#0 and km#1 both read injection index 0.
                        injection = 0
                    End If
                    'Set to default starting point to fit - e.g. restart time or Km

                    Select Case p.MapTo
                        Case PrmMapTo.InjectionStartTime
                            ' The curve's default indexer is the injection start time. `Fit` uses
                            ' the same indexer when adding restart points.
                            par.Value = cycleItem(injection)
                        Case PrmMapTo.InjectionStopTime
                            par.Value = cycleItem.InjectionStopTime(injection)
                        Case PrmMapTo.Flow
                            par.Value = cycleItem.GetFlow()
                        Case PrmMapTo.MolarConcentration
                            par.Value = cycleItem.GetMolarConcentration(injection)
                        Case PrmMapTo.MolarConcentration2
                            par.Value = cycleItem.GetMolarConcentration2(injection)
                        Case PrmMapTo.MW
                            ' Molecular weight is stored as text and parsed with invariant
                            ' culture, so "150000.5" parses with a dot decimal on any machine.
                            ' Text that does not parse gives `NaN` instead of the 0 that a failed
                            ' `TryParse` leaves.
                            If Not Double.TryParse(cycleItem.GetMolecularWeight, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, par.Value) Then
                                par.Value = Double.NaN
                            End If
                        Case PrmMapTo.MW2
                            If Not Double.TryParse(cycleItem.GetMolecularWeight2, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, par.Value) Then
                                par.Value = Double.NaN
                            End If
                        Case PrmMapTo.Keyword
                            ' The parameter's own expanded name, e.g. km#2, is used as the keyword
                            ' to look up on the curve.
                            If Not Double.TryParse(cycleItem.GetParameterValueFromKeyword(par.Name), Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, par.Value) Then
                                par.Value = Double.NaN
                            End If
                        Case PrmMapTo.Nada
                            ' Nada means no data mapping, so the template's start-value expression
                            ' is evaluated against this curve.
                            par.Value = cycleItem.GetValueFromExpression(p.StartValueExpression)
                    End Select
                Next
            Next
        Next
    End Sub
#End Region

#Region " Fit()"
    ''' <summary>
    ''' Creates a math model of the current type, registers the expanded parameters, and adds one
    ''' `FitCurve` per included cycle in subset order and sorted cycle order. It then iterates until
    ''' convergence, user acceptance or abort. On success it copies values and standard errors back
    ''' in that same order, stores chi² and returns `True`. Handled failures set message and return
    ''' `False`. `ClearTemporary` runs on every exit through the outer `Finally`.
    ''' </summary>
    Protected Friend Overrides Function Fit(ByVal fitModel As IFitModelView, ByRef message As String) As Boolean
        Dim mathModel As Solrato.Math.ModelFit.ModelBase = Nothing
        Dim subset As SampleSubSetItem
        Dim fitPar As FittedParameterItem
        Dim curveItem As KinCurveItem
        ' cl may be `Nothing`; the `DoEvents` call and the exception handler check for that before
        ' using it.
        Dim cl As IFitView = fitModel.FitControl

        Try
            Dim iterationInfo As String
            Dim maxRelativeChangeInfo As String = ""
            Dim fittedCurveData() As Double = Nothing
            Dim fittedCurveXValues() As Double = Nothing

            'Init the fit
            'Math
            Select Case _modelType
                Case MathModelType.Expression
                    ' Expression and ODE models get the variable name separately, while RIODE
                    ' reads it from the header segment of the generated text.
                    mathModel = New Expression(Me.Model, _variable)
                Case MathModelType.ODESimplex
                    mathModel = New ODE(Me.Model, _variable)
                Case MathModelType.RIODE2
                    mathModel = New RIODE(Me.Model)
            End Select

            'Add fit parameters
            Dim fitPara As TemplateParameterItem
            ' Names, fit flags and positivity come from the expanded list, so each name#i becomes
            ' its own fit parameter. The per-curve loop below adds values in the same order.
            For Each fitPara In _expParametersTemplate
                mathModel.AddParameter(fitPara.Name, fitPara.Fit, fitPara.IsPositive)
            Next

            'Add curves
            For s As Integer = 0 To _curveSet.NoSubsets - 1
                subset = _curveSet.GetSubset(s)

                Dim cycles() As String = subset.SortedIncludedCycleNames
                For Each cycle As String In cycles
                    'Init cycle specific parameters. Independent variable and curve

                    curveItem = subset.GetCurve(cycle)
                    'Get curve data as x array and y array and add nm any none valid values
                    curveItem.GetDoubleArrays(True, fittedCurveData, fittedCurveXValues)
                    Dim cycleCurve As New FitCurve(fittedCurveData, fittedCurveXValues)

                    'Init fit parameters
                    For Each fitPara In _expParametersTemplate
                        ' Start values come from `_parameters`, which `InitParameters` (or a
                        ' previous fit) filled. A missing key here means `InitParameters` was not
                        ' run for this subset and cycle.
                        fitPar = GetParameter(s, cycle, fitPara.Name)
                        cycleCurve.AddParameter(fitPara.Name, fitPar.Value)
                    Next
                    'Add restart points. Note: both curve and parameters must exist before adding restart points
                    For i As Integer = 0 To curveItem.NoInjections - 1
                        cycleCurve.AddRestartPoint(curveItem(i))
                        cycleCurve.AddRestartPoint(curveItem.InjectionStopTime(i))
                    Next

                    'Add curve to kinetics fit
                    mathModel.AddCurve(cycleCurve)
                Next
            Next

            Try
                ' Only too-many-parameters and too-many-curves are turned into messages. Any other
                ' math exception is rethrown to the outer handler.
                mathModel.BeginFit()
            Catch ex As SolratoMathException
                Select Case ex.Type
                    Case SolratoMathExceptionType.TooManyParameters
                        message = "There are too many parameters for kinetics evaluation."
                        Return False
                    Case SolratoMathExceptionType.TooManyCurves
                        ' The limit is substituted into the placeholder of the message text.
                        message = "The maximum number of curves for kinetics evaluation is <VAR>.".Replace("<VAR>", "64")
                        Return False
                    Case Else
                        'Not possible to handle
                        Throw
                End Select
            End Try

            fitModel.ProgressLabelText = ""
            Try
                Try

                    ' Draws the curves for the start values before the first iteration, so the
                    ' user sees the initial guess.
                    DrawCurvesInChart(cl.Chart, mathModel)

                    Dim curItr As Integer
                    ' maxItr holds the highest iteration number already displayed. Progress is
                    ' redrawn only when `DoIteration` reports a higher number, so a repeated or
                    ' reset count does not trigger a redraw.
                    Dim maxItr As Integer = 0
                    Dim maxRelativeChangeParameter As String = ""
                    Dim maxRelativeChange As Double
                    Dim MaxRelativeChangeValue As Double
                    Do
                        ' `Or` evaluates both sides, so `DoIteration` still runs once more in the
                        ' pass where the user accepts the fit.
                        If mathModel.DoIteration(curItr) Or fitModel.AcceptFit Then
                            'Fit is done
                            _fitSuccessful = True
                            Exit Do
                        ElseIf fitModel.AbortFit Then
                            message = "Fit aborted."
                            _fitSuccessful = False
                            Exit Do
                        Else
                            If curItr > maxItr Then
                                'Acive new iteration step.
                                'For max number is used to acctept even a reset of iteration when last i closer to real fit

                                maxItr = curItr
                                'Update parameter values and redraw progress chart
                                mathModel.UpdateParameterValues()
                                ' Parameter values are pushed back into the model before
                                ' redrawing, so the chart shows the current iteration's curves.
                                DrawCurvesInChart(cl.Chart, mathModel)
                                mathModel.MaxRelativeChange(maxRelativeChangeParameter, MaxRelativeChangeValue, maxRelativeChange)
                                ' Chi² uses three significant digits, e.g. 0.0123456 is shown as
                                ' 0.0123.
                                iterationInfo = "Iteration: " + curItr.ToString + ControlChars.NewLine + "Chi² = " + mathModel.Chi2.ToString("G3") + " RU²"
                                '..and show it i progress text
                                If curItr > 1 AndAlso maxRelativeChange <> 0 Then
                                    ' The change line is built only from iteration 2 on and when
                                    ' the change is nonzero. Otherwise the text from an earlier
                                    ' iteration is kept, because the variable lives outside the
                                    ' loop.
                                    maxRelativeChangeInfo = ControlChars.NewLine + "Max relative change: " + ControlChars.NewLine + NumberFormatter.FormatToSignificantDigits(maxRelativeChange, 4) + " (" + maxRelativeChangeParameter + "=" + NumberFormatter.FormatToSignificantDigits(MaxRelativeChangeValue, 4) + ")"
                                End If
                                fitModel.ProgressLabelText = iterationInfo + maxRelativeChangeInfo
                            End If
                        End If
                        'Allow empty event pipeline to clear (aborting fit, setting messages etc)
                        If cl IsNot Nothing AndAlso cl.IsVisible Then
                            ' Processing pending window messages is what lets the accept and abort
                            ' flags change while this loop runs.
                            Application.DoEvents()
                        End If

                        ' Each pass waits 100 ms, which limits how often the loop polls and
                        ' redraws.
                        System.Threading.Thread.Sleep(100)
                    Loop
                Catch bmex As SolratoMathException
                    ' A floating-point error inside the iterations becomes a user message that
                    ' points at the start values. Other math errors are rethrown.
                    If bmex.Type = SolratoMathExceptionType.FloatingPointException Then
                        message = "Calculating fit failed due to a math error." + ControlChars.NewLine + "Please check initial values for parameters."
                        _fitSuccessful = False
                    Else
                        Throw
                    End If
                End Try
            Finally
                ' Runs after every iteration outcome, including abort and exceptions, once
                ' `BeginFit` has succeeded.
                mathModel.EndFit()
            End Try

            If Not _fitSuccessful Then
                Return False
            End If


            'transfer fit parameters to data set
            'Fit Kinetic parameters
            Dim c As Integer = 0
            ' c counts curves in the same subset/sorted-cycle order used when they were added, so
            ' `mathModel.Parameters(c)` belongs to this cycle. Changing either loop order would
            ' assign results to the wrong curves.
            For s As Integer = 0 To _curveSet.NoSubsets - 1
                subset = _curveSet.GetSubset(s)

                Dim cycles() As String = subset.SortedIncludedCycleNames
                For Each cycle As String In cycles
                    For Each par As FitCurveParameter In mathModel.Parameters(c)
                        ' Results are written by expanded name, so name#0 entries and fixed
                        ' parameters are written back too.
                        fitPar = GetParameter(s, cycle, par.Name)
                        fitPar.Value = par.Value
                        fitPar.StandardError = par.StandardError
                    Next

                    c = c + 1
                Next
            Next

            ' Chi² is kept for the report grid, which shows "N/A" when it is negative.
            _chi2 = mathModel.Chi2

            Return True

        Catch ex As Exception
            ' With a visible control the error is shown and the function falls through to return
            ' `False`. Without one, for example when no fit control is shown, the exception is
            ' rethrown to the caller.
            If cl IsNot Nothing AndAlso cl.IsVisible Then
                ExceptionManager.Instance.ShowDialog(cl.FindParentForm(), ex)
                cl.Chart.AutoRedraw = True
                _fitSuccessful = False
            Else
                Throw
            End If
        Finally
            ' Removes temporary chart elements even after handled errors and early returns.
            ClearTemporary(fitModel)
        End Try
    End Function
#End Region


#Region "ClearTemporary(ByVal fitModel As IFitModelView)"
    ''' <summary>
    ''' Removes temporary chart items such as restart markers and progress curves, while the fitted
    ''' curves stay. Nothing is done when the fit control has no chart.
    ''' </summary>
    Protected Overridable Sub ClearTemporary(ByVal fitModel As IFitModelView)
        'Clear temporary graphical elements - restart times etc, but keep the fitted curves.
        If fitModel.FitControl.Chart IsNot Nothing Then fitModel.FitControl.Chart.ClearTemporary()
    End Sub
#End Region


#Region " DrawCurvesInChart()"
    ''' <summary>
    ''' Replaces the progress curves with one black curve per math-model curve, drawn from its
    ''' current expression between that curve's start and end times. Automatic redraw is off while
    ''' curves are rebuilt and switched back on at the end.
    ''' </summary>
    Private Sub DrawCurvesInChart(ByVal chart As KinChartControl, ByVal mathModel As Solrato.Math.ModelFit.ModelBase)

        'For the OnLine fit podel there is not chart in the fit control
        If chart Is Nothing Then Return

        chart.AutoRedraw = False

        ' Clearing temporaries first means each call replaces the previous iteration's curves
        ' instead of stacking them.
        chart.ClearTemporary()

        For i As Integer = 0 To mathModel.NoCurves - 1

            Select Case Me._modelType
                Case MathModelType.Expression

                    chart.CreateExpressionCurve("", mathModel.BChart5Expression(i), mathModel.GetCurveStartTime(i), mathModel.GetCurveEndTime(i), Color.Black)

                Case MathModelType.ODESimplex
                    ' ODE curves also need the per-curve parameter list, which only the ODE model
                    ' type provides.
                    chart.CreateODECurve(mathModel.BChart5Expression(i), CType(mathModel, ODE).BChart5ParameterList(i), mathModel.GetCurveStartTime(i), mathModel.GetCurveEndTime(i), Color.Black)

                Case MathModelType.RIODE2
                    chart.CreateRIODECurve("", mathModel.BChart5Expression(i), mathModel.GetCurveStartTime(i), mathModel.GetCurveEndTime(i), Color.Black, False)

            End Select
        Next
        chart.AutoRedraw = True
    End Sub
#End Region

#Region "Properties"
    Protected Overrides ReadOnly Property ShowResidualsTab() As Boolean
        Get
            ' Kinetic models always show the residuals tab.
            Return True
        End Get
    End Property
#End Region

#Region "Display results"
    ''' <summary>
    ''' Drawing curves and residuals comes first. The grids are filled only when parameters exist,
    ''' parameters before report, and the export grid last.
    ''' </summary>
    Protected Friend Overrides Sub DisplayResults(ByVal fitControl As IKineticAndAffinityFitView)
        fitControl.ShowQCTabPage = ShowQCTabPage
        fitControl.ShowResidualsTab = ShowResidualsTab

        DisplayCurvesFitsAndResiduals(fitControl)
        'If there are not parameters (e.g. no fit - evaluation) do not show any paramaters and don't try to create report values 
        If _parameters.Count > 0 Then
            DisplayParameters(fitControl.ParametersGrid)
            DisplayReportParameters(fitControl.ReportGrid)
            ' Reads the parameter and report grids just filled, so it must stay after them.
            DisplayExportDataParameters(fitControl)
        End If

    End Sub
#End Region

#Region "GetCurveFit(ByVal curve As KinCurveItem, ByVal subsetIndex As Integer, ByVal cycleName As String) As Double()"

    ''' <summary>
    ''' Returns the model values at the curve's own x points for one subset and cycle, using the
    ''' fitted parameter values. For Expression and ODE types the values are passed as
    ''' "t;ka=0.001;kd=0.0005", formatted with invariant culture so decimals use a dot. These types
    ''' look parameters up by their unexpanded names. RIODE2 uses the fully substituted text from
    ''' `GetRIODEExpression`. Any other model type returns `Nothing`.
    ''' </summary>
    Public Function GetCurveFit(ByVal curve As KinCurveItem, ByVal subsetIndex As Integer, ByVal cycleName As String) As Double()
        Dim par As FittedParameterItem
        'Evaluate residuals.
        Dim start, [end] As Double
        Dim xArray As Double() = Nothing, yArray As Double() = Nothing
        'Get curve data as x array and y array and add nm any none valid values
        curve.GetXMinMax(start, [end])
        ' Only the x array is used to evaluate the model.
        curve.GetDoubleArrays(True, xArray, yArray)

        Select Case Me._modelType
            Case MathModelType.Expression
                Dim expr As New StringBuilder(_model)
                expr.Append("|")
                expr.Append(_variable)
                Dim para As New StringBuilder(_variable)

                For Each templatePar As TemplateParameterItem In Me.ParametersTemplate
                    par = GetParameter(subsetIndex, cycleName, templatePar.Name)
                    With para
                        ' Create parameter string for formula calculation
                        .Append(";")
                        .Append(par.Name)
                        .Append("=")
                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                    End With

                    With expr
                        ' Create parameter string for BChart5Expression()
                        .Append("|")
                        .Append(par.Name)
                        .Append("=")
                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                    End With
                Next

                Return CurveCalculateExpression(_model, para.ToString, xArray)

            Case MathModelType.RIODE2
                Dim RIODEExpression As String = GetRIODEExpression(subsetIndex, cycleName)
                ' The substituted RIODE text already carries values and restart times, so no
                ' parameter string is needed.
                Return CurveCalculateRIODE(RIODEExpression, xArray)

            Case MathModelType.ODESimplex
                Dim expr As New StringBuilder(_model)
                expr.Append("|")
                expr.Append(_variable)
                Dim para As New StringBuilder(_variable)

                For Each templatePar As TemplateParameterItem In Me.ParametersTemplate
                    par = GetParameter(subsetIndex, cycleName, templatePar.Name)
                    With para
                        ' Create parameter string for formula calculation
                        .Append(";")
                        .Append(par.Name)
                        .Append("=")
                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                    End With

                    With expr
                        ' Create parameter string for BChart5Expression()
                        .Append("|")
                        .Append(par.Name)
                        .Append("=")
                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                    End With
                Next

                Return CurveCalculateODE(_model, para.ToString, xArray)

            Case Else
                ' `GenerateCurve` reads the result's length, so callers must only use the three
                ' handled model types.
                Return Nothing
        End Select
    End Function

#End Region


#Region " GenerateFittedCurve()"

    ''' <summary>
    ''' Replaces the curve's data with the model values at its x points.
    ''' </summary>
    Friend Sub GenerateFittedCurve(ByVal curve As KinCurveItem, ByVal subsetIndex As Integer, ByVal cycleName As String)
        GenerateCurve(False, curve, subsetIndex, cycleName)
    End Sub
#End Region

#Region " GenerateResidualCurve()"

    ''' <summary>
    ''' Subtracts the model values from the curve's data in place, leaving residuals.
    ''' </summary>
    Friend Sub GenerateResidualCurve(ByVal curve As KinCurveItem, ByVal subsetIndex As Integer, ByVal cycleName As String)
        GenerateCurve(True, curve, subsetIndex, cycleName)
    End Sub
#End Region

#Region "GenerateCurve(residual As Boolean, curve As KinCurveItem, subsetIndex As Integer, cycleName as string)"

    '''<summary>
    '''Generates a fitted curve for the given curve, subset and cycle. If residual is false, it
    ''' stores the actual fit values. If residual is true, the residuals are calculated and stored
    ''' in the curve data item. 
    '''</summary>
    ''' <param name="residual">True to calculate and store residuals. False to store fitted values.</param>
    ''' <param name="curve">The curve to calculate fit for.</param>
    ''' <param name="subsetIndex">The index of the subset.</param>
    ''' <param name="cycleName">The name of the cycle.</param>
    Private Sub GenerateCurve(ByVal residual As Boolean, ByRef curve As KinCurveItem, ByVal subsetIndex As Integer, ByVal cycleName As String)

        Dim fittedData() As Double   'the fitted curve data
        Dim fitCopy() As Single = Nothing  'a copy of the fitted curve data in single precision

        ' Model values are computed at the curve's x points, so the result has one value per data
        ' point.
        fittedData = GetCurveFit(curve, subsetIndex, cycleName)

        ' The curve stores single precision, so model values are narrowed. Digits beyond about
        ' seven significant figures are lost.
        fitCopy = New Single(fittedData.Length - 1) {}

        For i As Integer = 0 To fittedData.Length - 1
            fitCopy(i) = CType(fittedData(i), Single)
        Next

        If residual Then
            ' Residual mode changes the curve's existing values instead of replacing them, so the
            ' curve must still hold measured data.
            curve.Subtract(fitCopy)
        Else
            curve.SetArray(fitCopy)
        End If

    End Sub
#End Region

#Region " DisplayCurvesFitsAndResiduals()"
    ''' <summary>
    ''' Clears both charts and redraws every included cycle. For included curves, and only when
    ''' fitted parameters exist, it adds a black fitted curve and a residual curve (measured minus
    ''' model), then a zero line. Multiple subsets get a per-subset color and a label prefix such as
    ''' "Rmax_2 ". A single subset uses `Color.Empty`, so residuals take the curve's own color.
    ''' </summary>
    Private Sub DisplayCurvesFitsAndResiduals(ByVal fitControl As IKineticAndAffinityFitView)
        Dim par As FittedParameterItem
        Dim curveItem As KinCurveItem
        Dim label As String
        Dim subsetColor As Color

        Dim xmin, xmax As Double
        Dim nMin As Integer

        Dim expressionBuilder As StringBuilder
        Dim para As StringBuilder
        Dim rIODEExpression As String = ""

        Dim xArray As Double() = Nothing, yArray As Double() = Nothing
        'Arrays needed to calculate residuals
        Dim yResidualArray As Double() = Nothing

        ' Both charts are held in update mode until the end, so the many curve additions are
        ' redrawn once.
        fitControl.Chart.BeginUpdate()
        fitControl.ResidualsChart.BeginUpdate()

        'Clear charts
        fitControl.Chart.Clear()
        fitControl.ResidualsChart.Clear()

        fitControl.SetChartMode(KineticsAffinityMode.Kinetics)

        For Each subset As SampleSubSetItem In _curveSet
            'Used for different color for each subset
            If _curveSet.NoSubsets = 1 Then
                'If only one subset the color is only specified for parameterFit
                subsetColor = Color.Empty
            Else
                subsetColor = KineticsAffinity.GetColor(subset.SubsetIndex)
            End If

            Dim cycles() As String = subset.SortedIncludedCycleNames
            For Each cycle As String In cycles
                curveItem = subset.GetCurve(cycle)
                'Add label
                If _curveSet.NoSubsets = 1 Then
                    label = curveItem.ToolTip
                Else
                    label = "Rmax_" & subset.SubsetNumber & " " & curveItem.ToolTip
                End If

                ' The value returned by `DisplayInChart` is passed to the RIODE and ODE
                ' fitted-curve calls.
                nMin = curveItem.DisplayInChart(fitControl.Chart, label, subsetColor, False)

                If curveItem.Included Then
                    'xmin and xmax will be used to draw then fitted line
                    curveItem.GetXMinMax(xmin, xmax)

                    ' Residuals are computed at the measured points, so the x and y arrays here
                    ' must line up one-to-one.
                    curveItem.GetDoubleArrays(True, xArray, yArray)

                    'Evaluate residuals just for curves that are fitted 
                    If _parameters.Count > 0 Then
                        Select Case Me._modelType
                            Case MathModelType.Expression
                                ' Create expression string for BChart5Expression()
                                expressionBuilder = New StringBuilder(_model)
                                expressionBuilder.Append("|")
                                expressionBuilder.Append(_variable)
                                para = New StringBuilder(_variable)

                                For Each templatePar As TemplateParameterItem In Me.ParametersTemplate
                                    par = GetParameter(subset.SubsetIndex, cycle, templatePar.Name)
                                    With para
                                        ' Create parameter string for formula calculation
                                        .Append(";")
                                        .Append(par.Name)
                                        .Append("=")
                                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                                    End With

                                    With expressionBuilder
                                        ' Create parameter string for BChart5Expression()
                                        .Append("|")
                                        .Append(par.Name)
                                        .Append("=")
                                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                                    End With
                                Next

                                ' The chart receives pipe-separated text such as
                                ' "model|t|ka=0.001|kd=0.0005", while the residual calculation
                                ' receives the semicolon form "t;ka=0.001;kd=0.0005".
                                fitControl.Chart.CreateExpressionCurve("Fitted " + label, expressionBuilder.ToString, xmin, xmax, Color.Black)
                                yResidualArray = CurveCalculateExpression(_model, para.ToString, xArray)

                            Case MathModelType.RIODE2
                                ' One substituted RIODE text serves both the drawn curve and the
                                ' residuals, so they agree.
                                rIODEExpression = GetRIODEExpression(subset.SubsetIndex, cycle)
                                fitControl.Chart.CreateRIODECurve(nMin, "Fitted " + label, rIODEExpression, xmin, xmax, Color.Black)
                                yResidualArray = CurveCalculateRIODE(rIODEExpression, xArray)

                            Case MathModelType.ODESimplex
                                ' Create expression string for BChart5Expression()
                                expressionBuilder = New StringBuilder(_model)
                                expressionBuilder.Append("|")
                                expressionBuilder.Append(_variable)
                                para = New StringBuilder(_variable)

                                For Each templatePar As TemplateParameterItem In Me.ParametersTemplate
                                    par = GetParameter(subset.SubsetIndex, cycle, templatePar.Name)
                                    With para
                                        ' Create parameter string for formula calculation
                                        .Append(";")
                                        .Append(par.Name)
                                        .Append("=")
                                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                                    End With

                                    With expressionBuilder
                                        ' Create parameter string for BChart5Expression()
                                        .Append("|")
                                        .Append(par.Name)
                                        .Append("=")
                                        .Append(par.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                                    End With
                                Next

                                ' The ODE chart curve takes the model and the semicolon parameter
                                ' string separately.
                                fitControl.Chart.CreateODECurve(nMin, "Fitted " + label, Me._model, para.ToString, xmin, xmax, Color.Black)
                                yResidualArray = CurveCalculateODE(Me._model, para.ToString, xArray)
                        End Select

                        Dim i As Integer
                        'Calculate residual
                        For i = 0 To xArray.Length - 1
                            yResidualArray(i) = yArray(i) - yResidualArray(i)
                        Next

                        If subsetColor = Color.Empty Then
                            fitControl.ResidualsChart.CreateResidualCurve("Residuals " + label, xArray, yResidualArray, curveItem.Color)
                        Else
                            fitControl.ResidualsChart.CreateResidualCurve("Residuals " + label, xArray, yResidualArray, subsetColor)
                        End If
                    End If
                End If
            Next
        Next
        ' Horizontal cursor at zero so residual scatter around the baseline is easy to judge.
        fitControl.ResidualsChart.CreateFixedHorizontalCursor(0, Color.Black)
        fitControl.Chart.EndUpdate()
        fitControl.ResidualsChart.EndUpdate()
    End Sub
#End Region

#Region "GetRIODEExpression(subsetIndex As Integer, cycleName As String) As String"

    Protected Function GetRIODEExpression(ByVal subsetIndex As Integer, ByVal cycleName As String) As String
        Dim modelText As String = Me.Model
        ' `Model` must contain at least two "@" separators, as written by
        ' `GenerateRIODEExpression`. The base and header segments are kept as they are.
        Dim startPos As Integer = modelText.IndexOf("@") ' skip first element
        startPos = modelText.IndexOf("@", startPos + 1)
        Dim baseModel As String = modelText.Substring(0, startPos)
        Dim expression As String = modelText.Substring(startPos + 1)

        Dim riodeExpression As New StringBuilder(baseModel)

        Dim index As Integer

        'Change local parameter list into active values
        Dim par As FittedParameterItem
        For Each tp As TemplateParameterItem In _expParametersTemplate
            par = GetParameter(subsetIndex, cycleName, tp.Name)
            ' Each "=name;" on a right-hand side is replaced with the fitted value in round-trip
            ' invariant format, e.g. "km=km#1" becomes "km=0.0025". Drawn and residual curves
            ' therefore use the full fitted values.
            expression = expression.Replace("=" + par.Name + ";", "=" + par.Value.ToString("R", Globalization.NumberFormatInfo.InvariantInfo) + ";")
        Next

        ' Restart times come from the curve itself, so curves with fewer injections than the
        ' curve-set maximum stop early.
        Dim injectionTimes As List(Of Double) = Me._curveSet.GetSubset(subsetIndex).GetCurve(cycleName).RestartTimes()

        index = -1
        With riodeExpression
            For Each segment As String In expression.Split("@"c)
                ' The first piece is the initial-values segment and has no restart time before it.
                If index = -1 Then
                    .Append("@")
                    .Append(segment)
                Else
                    .Append("@")
                    ' Segment k (from 0) after the initial one is prefixed with restart time k.
                    ' Association segments get injection start times and dissociation segments get
                    ' stop times.
                    .Append(injectionTimes(index).ToString("F1", Globalization.NumberFormatInfo.InvariantInfo))
                    .Append(";")
                    .Append(segment)
                End If
                index = index + 1
                ' Stops once all restart times are used. With no restart times, only the initial
                ' segment is kept.
                If index = injectionTimes.Count Then Exit For
            Next
        End With

        Return riodeExpression.ToString
    End Function

#End Region

#Region "GetBaseExpression(ByVal modelText As String)"
    ''' <summary>
    ''' Returns the text before the first "@", or the whole text when there is none. Example:
    ''' "E@t;ka@ka=ka;" gives "E". `Open` and `OpenFromMethod` use it to recover the base expression
    ''' from stored generated text.
    ''' </summary>
    Private Shared Function GetBaseExpression(ByVal modelText As String) As String
        'Call open with default values. 
        Dim expression As String = modelText
        Dim indexStart As Integer = modelText.IndexOf("@")
        If indexStart > -1 Then
            expression = expression.Substring(0, indexStart)
        End If

        Return expression
    End Function
#End Region

#Region "DisplayParameters(ByVal ReportGrid As GridControl)"
    ''' <summary>
    ''' Fills the parameter grid. Row 0 holds headers, and row 1 holds global values when at least
    ''' one global parameter exists. Then each included curve gets one row per injection. Each
    ''' template parameter has a value column; global and local ones also get an SE or T column,
    ''' depending on the chosen fit statistic.
    ''' </summary>
    Protected Overrides Sub DisplayParameters(ByVal reportGrid As Syncfusion.Windows.Forms.Grid.GridControl)

        Dim par As FittedParameterItem
        Dim t As TemplateParameterItem
        Dim curveItem As KinCurveItem
        Dim noGlobal As Integer
        Dim noLocal As Integer
        Dim noConstants As Integer

        GetNumberOfParameters(noGlobal, noLocal, noConstants)
        ' Despite its name, this flag depends only on the global count.
        Dim globalLocalOrConstantExists As Boolean = noGlobal > 0
        Dim col As Integer
        Dim row As Integer
        Dim curRow As Integer
        Dim injections, maxInjections As Integer

        'Process of adding curves to chart is in Update method 
        'which can take a lot of time.
        With reportGrid
            .BeginUpdate()
            .ClearCells(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), True)
            .Selections.Clear()
            .BackColor = Color.LightGray
            ' Columns: two per global or local parameter and one per constant. Example: 2 global,
            ' 1 local and 1 constant give 7.
            .ColCount = noGlobal * 2 + noLocal * 2 + noConstants

            ' Rows are needed for every injection of every included curve, and the largest
            ' injection count decides how globals are shown.
            For Each curveItem In _curveSet.IncludedCurves
                injections += curveItem.NoInjections
                maxInjections = System.Math.Max(maxInjections, curveItem.NoInjections)
            Next

            If globalLocalOrConstantExists Then injections += 1
            .RowCount = injections

            .Item(0, 0).Text = "Curve"
            .Item(1, 0).Text = " "
            col = 1
            ' Header text is "name (unit)" when a unit exists, e.g. "ka (1/Ms)". The template item
            ' is stored in the tag so later rows can format values with its format.
            For Each t In _parametersTemplate
                If t.Unit = "" Then
                    .Item(0, col).Text = t.Name
                Else
                    .Item(0, col).Text = t.Name + " (" + t.Unit + ")"
                End If
                .Item(0, col).Tag = t
                If t.IsGlobal Or t.IsLocal Then
                    col += 1
                    Select Case EvaluationItemBase.FitStatistics
                        Case FitStatistics.StdError
                            .Item(0, col).Text = "SE(" + t.Name + ")"
                        Case FitStatistics.T
                            .Item(0, col).Text = "T(" + t.Name + ")"
                    End Select

                End If
                col += 1
            Next

            'Global values from subset 1. Actually, make sure they are the same, but it's hard to do
            'a sensitive comparison ...
            col = 1
            row = 1
            If globalLocalOrConstantExists Then
                ' Global values are read from the first subset that has any included cycle, using
                ' that subset's first sorted cycle.
                Dim selectedSubset As Integer = 0
                Dim selectedCycle As String = Nothing
                For s As Integer = 0 To _curveSet.NoSubsets - 1
                    Dim cycles() As String = _curveSet.GetSubset(s).SortedIncludedCycleNames

                    If cycles.Count > 0 Then
                        selectedSubset = s
                        selectedCycle = cycles(0)
                        Exit For
                    End If
                Next

                For Each t In _parametersTemplate
                    If t.IsGlobal Then
                        ' A global injection-dependent parameter appears in the global row only
                        ' when no curve has more than one injection. It is then read from its #1
                        ' entry.
                        If t.Injection = PrmInjection.Always OrElse maxInjections = 1 Then
                            If t.Injection = PrmInjection.Always Then
                                par = GetParameter(selectedSubset, selectedCycle, t.Name)
                            Else
                                'This case is fot the global injection dependent parameter
                                par = GetParameter(selectedSubset, selectedCycle, t.Name + "#1")
                            End If

                            Dim templateParameter As TemplateParameterItem = CType(.Item(0, col).Tag, TemplateParameterItem)

                            .Item(1, col).Text = par.FormattedValue(templateParameter.Format)
                            .Item(1, col).Tag = par.Value

                            Select Case EvaluationItemBase.FitStatistics
                                Case FitStatistics.StdError
                                    .Item(1, col + 1).Text = par.FormattedStandardError
                                    .Item(1, col + 1).Tag = par.StandardError
                                Case FitStatistics.T
                                    .Item(1, col + 1).Text = par.FormattedTValue
                                    .Item(1, col + 1).Tag = par.TValue
                            End Select
                        End If
                    End If
                    ' Column advance must match the header layout: two columns for global or local
                    ' parameters and one for constants.
                    If t.IsGlobal Or t.IsLocal Then
                        col = col + 2
                    ElseIf t.IsConstant Then
                        col += 1
                    End If
                Next
                row += 1
            End If

            ' With several subsets, curve names carry their subset number so rows can be told
            ' apart.
            Dim append As Boolean = _curveSet.NoSubsets > 1

            For s As Integer = 0 To _curveSet.NoSubsets - 1
                Dim subset As SampleSubSetItem = _curveSet.GetSubset(s)
                Dim cycles() As String = subset.SortedIncludedCycleNames

                For Each cycle As String In cycles
                    curveItem = subset.GetCurve(cycle)

                    .Item(row, 0).Text = curveItem.Name(append, s + 1, subset.CurveName)
                    .Item(row, 0).WrapText = False

                    'Cover the cells for the different injections
                    If curveItem.NoInjections > 1 Then .CoveredRanges.Add(GridRangeInfo.Cells(row, 0, row + curveItem.NoInjections - 1, 0))

                    col = 1
                    For Each t In _parametersTemplate
                        ' `AndAlso` binds tighter than `OrElse`, so this reads: local, or
                        ' constant, or (global and injection dependent and some curve has more
                        ' than one injection).
                        If t.IsLocal OrElse t.IsConstant OrElse t.IsGlobal AndAlso t.Injection <> PrmInjection.Always AndAlso maxInjections > 1 Then
                            Dim paraNames As New List(Of String)
                            ' Injection-dependent parameters expand to name#1..name#NoInjections
                            ' for this curve, one row each. Example: three injections put
                            ' km#1..km#3 in row, row+1 and row+2.
                            If t.Injection <> PrmInjection.Always Then
                                'Injection dependent local parameter
                                For i As Integer = 1 To curveItem.NoInjections
                                    paraNames.Add(t.Name + "#" + i.ToString)
                                Next
                            Else
                                paraNames.Add(t.Name)
                            End If

                            injections = 0
                            For Each paraName As String In paraNames
                                'Parameter has actually values.
                                par = GetParameter(s, cycle, paraName)
                                Dim templateParameter As TemplateParameterItem = CType(.Item(0, col).Tag, TemplateParameterItem)
                                ' Text is appended to the cell, which `ClearCells` emptied above.
                                .Item(row + injections, col).Text += par.FormattedValue(templateParameter.Format)
                                .Item(row + injections, col).Tag = par.Value
                                If t.IsLocal OrElse t.IsGlobal Then
                                    Select Case EvaluationItemBase.FitStatistics
                                        Case FitStatistics.StdError
                                            .Item(row + injections, col + 1).Text += par.FormattedStandardError
                                            .Item(row + injections, col + 1).Tag = par.StandardError
                                        Case FitStatistics.T
                                            .Item(row + injections, col + 1).Text += par.FormattedTValue
                                            .Item(row + injections, col + 1).Tag = par.TValue
                                    End Select
                                End If
                                injections += 1
                            Next
                        End If
                        If t.IsGlobal Or t.IsLocal Then
                            col = col + 2
                        ElseIf t.IsConstant Then
                            col += 1
                        End If
                    Next
                    ' Each curve occupies as many rows as it has injections, matching the covered
                    ' name cell.
                    row += curveItem.NoInjections
                Next
            Next

            ' Cells with content turn white; empty cells keep the light gray background as a
            ' visual cue.
            For curRow = 1 To .RowCount
                For col = 1 To .ColCount
                    If .Item(curRow, col).Text.Length > 0 Then
                        .Item(curRow, col).BackColor = Color.White
                    End If
                Next
            Next
            .ColWidths.ResizeToFit(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), GridResizeToFitOptions.IncludeHeaders)
            .EndUpdate()
            .Refresh()
        End With
    End Sub
#End Region

#Region "DisplayReportParameters(ByVal ReportGrid As GridControl)"
    ''' <summary>
    ''' Fills the report grid. Column 0 holds curve names, then one column per report parameter,
    ''' then Chi² and U-value. Row 1 holds reports that use only global, injection-independent
    ''' parameters, plus chi² and U-value. Later rows hold per-curve and per-injection values. With
    ''' no report parameters, the grid is emptied and its header row hidden.
    ''' </summary>
    Protected Overrides Sub DisplayReportParameters(ByVal reportGrid As Syncfusion.Windows.Forms.Grid.GridControl)
        Dim par As FittedParameterItem
        Dim t As TemplateParameterItem
        Dim value As Double
        Dim parameterName As String
        Dim injections As Integer

        If _reportParameters.Count() = 0 Then
            reportGrid.HideRows(0) = True
            reportGrid.RowCount = 0
            Return
        End If

        Dim expressionEval As New Math.ExpressionEvaluator.ExpressionEvaluator
        Dim localKineticOrConstant As Boolean
        Dim localIsInjectionDependent As Boolean
        Dim col As Integer
        Dim row As Integer
        Dim curRow As Integer

        With reportGrid
            .BeginUpdate()
            Try
                .ClearCells(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), True)
                .Selections.Clear()
                .BackColor = Color.LightGray

                localKineticOrConstant = False
                localIsInjectionDependent = False
                col = 1

                ' First scan: an injection-dependent parameter anywhere makes rows per injection.
                ' Otherwise a local or constant parameter makes one row per curve.
                For Each report As ReportParameterItem In _reportParameters
                    For Each parameterName In report.ParameterNames
                        t = GetTemplateParameter(parameterName, True)

                        If t.Injection <> PrmInjection.Always Then
                            localIsInjectionDependent = True
                        ElseIf t.IsLocal Or t.IsConstant Then
                            localKineticOrConstant = True
                        End If
                    Next
                    col = col + 1
                Next
                ' Example: three report parameters give 5 columns. Columns 1–3 are reports, 4 is
                ' Chi² and 5 is U-value, with the name column 0 not counted.
                .ColCount = _reportParameters.Count() + 1 + 1
                'First count number of rows
                row = 1
                ' The row count starts at 1 for the global row. Injection dependence takes
                ' precedence over local or constant parameters when counting.
                If localIsInjectionDependent Then
                    For Each c As KinCurveItem In _curveSet.IncludedCurves
                        row = row + c.NoInjections
                    Next
                ElseIf localKineticOrConstant Then
                    row = row + _curveSet.NoIncludedCurves
                End If
                .RowCount = row

                .Item(0, 0).Text = "Curve"
                .Item(1, 0).Text = " "

                col = 1
                For Each report As ReportParameterItem In _reportParameters
                    .Item(0, col).Text = report.Name
                    .Item(0, col).Tag = report
                    col = col + 1
                Next
                .Item(0, col).Text = "Chi² (RU²)"
                .Item(0, col + 1).Text = "U-value"
                col = 1
                'Global values from subset 1. Actually, make sure they are the same, but it's hard to a sensitive comparison ...
                For Each report As ReportParameterItem In _reportParameters
                    ' Variables are cleared per report so values from a previous report cannot
                    ' leak into this evaluation.
                    expressionEval.Variables.Clear()
                    Dim add As Boolean = True
                    For Each parameterName In report.ParameterNames
                        t = GetTemplateParameter(parameterName, True)
                        If t.IsGlobal AndAlso t.Injection = PrmInjection.Always Then
                            ' Global, injection-independent parameters are taken from any stored
                            ' fit. The same value is used no matter which curve it comes from.
                            par = GetAnyParameter(parameterName)
                            expressionEval.SetVariableValue(parameterName, par.Value)
                        Else
                            add = False
                            Exit For
                        End If
                    Next
                    If add Then
                        value = expressionEval.EvaluateNumber(report.Definition)
                        .Item(1, col).Text = report.FormatValue(value)
                        .Item(1, col).Tag = value
                    End If
                    col = col + 1
                Next
                ' A negative chi² marks "no fit" and is shown as "N/A" with a `NaN` tag.
                .Item(1, .ColCount - 1).Text = If(_chi2 >= 0, NumberFormatter.FormatToSignificantDigits(_chi2, _CHI2_DIGITS), "N/A")
                .Item(1, .ColCount - 1).Tag = If(_chi2 >= 0, _chi2, Double.NaN)

                ' Masks invalid and inexact floating-point exceptions before the U-value is tested
                ' and multiplied.
                _controlfp(_EM_INEXACT Or _EM_INVALID, _EM_INEXACT Or _EM_INVALID)
                If [Double].IsNaN(_uValue) Then
                    .Item(1, .ColCount).Text = "N/A"
                Else
                    ' The U-value is stored as a fraction and shown as a whole percent, e.g. 0.034
                    ' is shown as 3.
                    .Item(1, .ColCount).Text = NumberFormatter.FormatDecimals(_uValue * 100.0, 0)
                    .Item(1, .ColCount).Tag = _uValue * 100.0
                End If

                'Only global fit parameters have been calcuated. If there are no local/kinetic parameters stop here
                If .RowCount = 1 Then
                    ' Only the global row exists, so the grid is finished here. The `Finally`
                    ' block still ends the update and refreshes.
                    .RowStyles(1).BackColor = Color.White
                    .ColWidths.ResizeToFit(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), GridResizeToFitOptions.IncludeHeaders)
                    Return
                End If

                'Add curve based results 
                Dim append As Boolean = _curveSet.NoSubsets > 1
                'Re-initializing the lists for bundle operation
                Dim s_list As List(Of String) = New List(Of String)()
                Dim g_list As List(Of String) = New List(Of String)()
                Dim l_list As List(Of String) = New List(Of String)()

                ' Curve rows start at 2, below the global row. Curves are listed in subset order
                ' and then in the subset's own curve order, not in sorted cycle order.
                row = 2
                For Each subset As SampleSubSetItem In _curveSet
                    For Each c As KinCurveItem In From curve As KinCurveItem In subset Where curve.Included
                        .Item(row, 0).Text = c.Name(append, subset.SubsetNumber, subset.CurveName)

                        .Item(row, 0).WrapText = False
                        'Loop through the report parameters
                        col = 1
                        injections = 0
                        ' injections records the largest number of rows any report needed for this
                        ' curve, so the next curve starts below all of them.
                        For Each report As ReportParameterItem In _reportParameters

                            'Re-initializing the lists for each report parameter to clear all previous items
                            s_list.Clear()
                            g_list.Clear()
                            l_list.Clear()

                            ' Get the injection based  list of the parameters like SRU(inj) for report parameter
                            For Each parameterName In report.ParameterNames
                                t = GetTemplateParameter(parameterName, True)
                                If t.Injection <> PrmInjection.Always Then
                                    ' Parameter names are sorted into three lists: injection
                                    ' dependent, local or constant, and global. Each list is
                                    ' filled in from a different source below.
                                    s_list.Add(parameterName)

                                    ' Get the local(concentration/MolarConcentration2/Flow) or constant(RInf/Ymin..) list of the parameters for report parameter
                                ElseIf t.IsLocal Or t.IsConstant Then
                                    l_list.Add(parameterName)
                                    ' Get the Global (like Rmax..) Parameters list for respective report parameter
                                ElseIf t.IsGlobal Then
                                    g_list.Add(parameterName)
                                End If
                            Next

                            ' Initialize the expressionEval
                            expressionEval.Variables.Clear()

                            'set the Global parameter list variable values
                            For Each parameterName In g_list
                                par = GetParameter(subset.SubsetIndex, c.CycleName, parameterName)
                                expressionEval.SetVariableValue(parameterName, par.Value)
                            Next

                            'set the local and constant parameters list variable values
                            For Each parameterName In l_list
                                par = GetParameter(subset.SubsetIndex, c.CycleName, parameterName)
                                expressionEval.SetVariableValue(parameterName, par.Value)
                            Next


                            ' Injection-dependent reports are evaluated once per injection,
                            ' fetching the value for that injection number. Example: three
                            ' injections fill row, row+1 and row+2 of this column.
                            If (s_list.Count >= 1) Then
                                For injection = 1 To c.NoInjections
                                    'Setting the injection values to the parameter if any  in Report parameter
                                    For Each parameterName In s_list
                                        par = GetParameter(subset.SubsetIndex, c.CycleName, parameterName, injection)
                                        expressionEval.SetVariableValue(parameterName, par.Value)
                                    Next
                                    value = expressionEval.EvaluateNumber(report.Definition)
                                    .Item(row + injection - 1, col).Text = report.FormatValue(value)
                                    .Item(row + injection - 1, col).Tag = value
                                Next
                                injections = System.Math.Max(injections, c.NoInjections)
                            ElseIf l_list.Count >= 1 Then
                                ' Without injection dependence but with local or constant inputs,
                                ' one value per curve is written in the curve's first row. Reports
                                ' using only globals leave curve rows empty, because row 1 already
                                ' shows them.
                                value = expressionEval.EvaluateNumber(report.Definition)
                                .Item(row, col).Text = report.FormatValue(value)
                                .Item(row, col).Tag = value
                                injections = System.Math.Max(injections, 1)
                            End If
                            col = col + 1
                        Next
                        'Cover the cells for the different injections and set start column always to 0
                        If injections > 1 Then .CoveredRanges.Add(GridRangeInfo.Cells(row, 0, row + injections - 1, 0))
                        row = row + injections
                    Next
                Next
                'Init the read only color
                For curRow = 1 To .RowCount
                    For col = 1 To .ColCount
                        If .Item(curRow, col).Text.Length > 0 Then
                            .Item(curRow, col).BackColor = Color.White
                        End If
                    Next
                Next
                .ColWidths.ResizeToFit(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), GridResizeToFitOptions.IncludeHeaders)
            Finally
                ' Grid updates are closed even if an evaluation throws part way through.
                .EndUpdate()
                .Refresh()
            End Try

        End With
    End Sub
#End Region

#Region "DisplayExportDataParameters(ByVal fitControl As IKineticAndAffinityFitView)"
    ''' <summary>
    ''' Export columns are derived from the parameter and report grids, so both must be filled
    ''' first. The provider's result decides whether the export grid is shown.
    ''' </summary>
    Protected Sub DisplayExportDataParameters(ByVal fitControl As IKineticAndAffinityFitView)
        Dim _incParParam As Boolean

        ClearExportDataGrid(fitControl)

        CustomizeDataForExportProvider.Init(fitControl.ParametersGrid, fitControl.ReportGrid)

        'Applying the formatting for Export data Grid controls depends upon the default exportdata.xml.
        CustomizeDataForExportProvider.ApplyColumnDefinitions()
        _incParParam = CustomizeDataForExportProvider.UpdateDataForExportGrid(fitControl.ExportDataGrid, _curveSet, Me.ModelType)

        fitControl.ShowExportDataGrid(_incParParam)
    End Sub

#End Region
#Region "ClearExportDataGrid(ByVal fitControl As IKineticAndAffinityFitView)"
    ''' <summary>
    ''' Empties the export grid and hides it, so stale values are not shown if filling fails.
    ''' </summary>
    Private Sub ClearExportDataGrid(ByVal fitControl As IKineticAndAffinityFitView)

        With fitControl.ExportDataGrid
            .BeginUpdate()

            .ClearCells(GridRangeInfo.Cells(0, 0, .RowCount, .ColCount), True)
            .Selections.Clear()
            .EndUpdate()

        End With
        fitControl.ShowExportDataGrid(False)
    End Sub

#End Region

#Region "ModelType() As EnumsAndHelp.AffinityOrKineticsMode"
    Protected Friend Overrides Function ModelType() As EnumsAndHelp.KineticsAffinityMode
        Return EnumsAndHelp.KineticsAffinityMode.Kinetics
    End Function
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property ParametersTemplate() As TemplateParameterListItem
        Get
            ' Returns the unexpanded template; the name#i list is exposed through
            ' `ExpParametersTemplate`.
            Return _parametersTemplate
        End Get
    End Property
#End Region

#Region "Clone"

    ''' <summary>
    ''' Copies this instance's kinetic state into the argument named source and then lets the base
    ''' class copy its own state. The components list is copied with `ToList`, so the two objects do
    ''' not share one list.
    ''' </summary>
    Protected Overloads Sub Clone(ByVal source As ModelKinetics)
        source._baseExpression = _baseExpression
        source._expParametersTemplate = _expParametersTemplate.Clone
        source._noInjections = _noInjections
        source._uValue = _uValue

        'Kinetics specific
        source._components = _components.ToList()

        MyBase.Clone(source)
    End Sub
#End Region

#Region "Display of Components"

    ''' <summary>
    ''' Plots total, per-component and remaining "Bulk+Drift" curves for one cycle over 200 evenly
    ''' spaced points. The cycle key is built as "file-cycle", e.g. "3-7".
    ''' </summary>
    Friend Sub DisplayComponents(ByVal chart As KinChartControl, ByVal subsetIndex As Integer, ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
        Dim rIODEExpression As String
        Dim tData As Double() = Nothing
        Dim yData As Double() = Nothing
        Dim yDataBulk As Double() = Nothing
        Dim comp As List(Of Double()) = Nothing

        Dim start, [end], dt As Double
        Dim x(199) As Double

        _curveSet.GetSubset(subsetIndex).GetCurve(fileNumber, cycleNumber).GetXMinMax(start, [end])

        ' Dividing by 200 for 200 points leaves x(199) one step short of the end, so it is set
        ' explicitly. Example: a range of 0–400 gives dt = 2, points 0, 2, … 396, then the last
        ' point is set to 400.
        dt = ([end] - start) / 200.0

        'Calculate X array
        x(0) = start
        For i As Integer = 1 To 199
            x(i) = x(i - 1) + dt
        Next
        x(199) = [end]

        rIODEExpression = GetRIODEExpression(subsetIndex, CStr(fileNumber) & "-" & CStr(cycleNumber))
        ' Returns the total curve and one array per component, in the order of the assignments in
        ' the base part of the expression.
        CurveCalculateRIODEComp(rIODEExpression, x, tData, comp)
        chart.CreateCurve("Total", x, tData, Color.Black)

        ' Add Bulk and Drift
        yDataBulk = New Double(tData.Length - 1) {}
        ' Starts from the total; each matched component is subtracted, so what remains is
        ' attributed to bulk and drift.
        Array.Copy(tData, yDataBulk, tData.Length)
        'Create curves for the individual components
        Dim modelPart As String = rIODEExpression.Substring(0, rIODEExpression.IndexOf("@"))
        Dim index As Integer
        For Each c As String In _components
            index = 0

            For Each parameterSetting As String In modelPart.Split(";"c)
                'Look for a parameter assignment. Must start with a valid name.
                If System.Text.RegularExpressions.Regex.IsMatch(parameterSetting, "\A\s*[a-zA-Z][a-zA-Z0-9]*=", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    If parameterSetting.Trim.StartsWith(c + "=") Then
                        'Match - get values to be used for comp/bulkDrift plus add component to bulk/drift calc
                        yData = comp(index)
                        chart.CreateCurve(c, x, yData, KineticsAffinity.GetColor(index))
                        For i As Integer = 0 To x.Length - 1 ' Add to bulk and drift 
                            yDataBulk(i) = yDataBulk(i) - yData(i)
                        Next
                    End If
                    index += 1
                End If
            Next
        Next
        ' The color index continues after the last assignment counted, so it differs from the
        ' component colors.
        chart.CreateCurve("Bulk+Drift", x, yDataBulk, KineticsAffinity.GetColor(index + 1))
    End Sub
#End Region

    Friend ReadOnly Property ExpParametersTemplate() As TemplateParameterListItem
        Get
            ' Expanded list with name#0..name#N entries, as built by
            ' `GenerateExpandedParametersList`.
            Return _expParametersTemplate
        End Get
    End Property

    Protected Friend Overridable Function HasQC() As Boolean
        ' Kinetic models report no QC by default; derived models may override this.
        Return False
    End Function

#Region "GetReportParameterValue(ByVal reportParameter As ReportParameterItem) As Double "
    ' returns the averaged value of the reportParameter. If the resulting values after average are different
    ' NaN will be returned
    Protected Friend Overrides Function GetReportParameterValue(ByVal reportParameter As ReportParameterItem) As Double
        Dim expressionEval As New Math.ExpressionEvaluator.ExpressionEvaluator
        Dim add As Boolean = True
        For Each parameterName In reportParameter.ParameterNames
            Dim t = GetTemplateParameter(parameterName, True), fp As FittedParameterItem
            If t.IsGlobal AndAlso t.Injection = PrmInjection.Always Then
                fp = GetAnyParameter(parameterName)
                expressionEval.SetVariableValue(parameterName, fp.Value)
            Else
                add = False
                Exit For
            End If
        Next
        If add Then
            Return expressionEval.EvaluateNumber(reportParameter.Definition)
        Else

            Dim values As New List(Of Double)

            ' Re-initializing the lists for bundle operation
            Dim injParList As New List(Of String)
            Dim globalParList As New List(Of String)
            Dim constParList As New List(Of String)

            For Each subset As SampleSubSetItem In _curveSet
                For Each c As KinCurveItem In From curve In subset Where curve.Included

                    ' Re-initializing the lists for each report parameter to clear all previous items
                    injParList.Clear()
                    globalParList.Clear()
                    constParList.Clear()

                    ' Get the injection based  list of the parameters like SRU(inj) for report parameter
                    For Each parameterName In reportParameter.ParameterNames
                        Dim t = GetTemplateParameter(parameterName, True)
                        If t.Injection <> PrmInjection.Always Then
                            injParList.Add(parameterName)

                            ' Get the local(concentration/MolarConcentration2/Flow) or constant(RInf/Ymin..) list of the parameters for report parameter
                        ElseIf t.IsLocal OrElse t.IsConstant Then
                            constParList.Add(parameterName)
                            ' Get the Global (like Rmax..) Parameters list for respective report parameter
                        ElseIf t.IsGlobal Then
                            globalParList.Add(parameterName)
                        End If
                    Next


                    expressionEval.Variables.Clear()
                    Dim fp As FittedParameterItem
                    ' Globals, locals and constants are set per curve before the
                    ' injection-dependent values are filled in.
                    For Each parameterName In globalParList.Concat(constParList)
                        fp = GetParameter(subset.SubsetIndex, c.CycleName, parameterName)
                        expressionEval.SetVariableValue(parameterName, fp.Value)
                    Next

                    If injParList.Count > 0 Then
                        ' Each injection adds its own value, so values from different injections
                        ' must also match for a non-`NaN` result.
                        For injection = 1 To c.NoInjections
                            'Use injection for all injection based pExpressions like SRU(1)
                            For Each parameterName In injParList
                                fp = GetParameter(subset.SubsetIndex, c.CycleName, parameterName, injection)
                                expressionEval.SetVariableValue(parameterName, fp.Value)
                            Next
                            values.Add(expressionEval.EvaluateNumber(reportParameter.Definition))

                        Next
                    ElseIf constParList.Count > 0 Then
                        values.Add(expressionEval.EvaluateNumber(reportParameter.Definition))
                    End If
                Next
            Next

            Dim distinctValues = values.Distinct.ToList()

            Return If(distinctValues.Count = 1, distinctValues(0), Double.NaN)

        End If
    End Function
#End Region

#Region "Open, save"

    Protected Friend Overrides Sub Save(ByVal modelSection As XmlSection)
        MyBase.Save(modelSection)

        ' The U-value is written after the base data, and `Open` reads it back under the same node
        ' name.
        modelSection.AddChildNode(_NODE_U_VALUE, _uValue)
        SaveComponents(modelSection)
    End Sub

    ''' <summary>
    ''' A method stores the plain base expression in place of the generated RIODE text, so it can be
    ''' regenerated for other curve sets.
    ''' </summary>
    Friend Overrides Sub SaveToMethod(ByVal modelSection As XmlSection)
        MyBase.SaveToMethod(modelSection)
        modelSection.UpdateNodeValue("Expression", _baseExpression)
        SaveComponents(modelSection)
    End Sub


    ''' <summary>
    ''' The order is required: base data first, then the U-value (`NaN` when missing), then the
    ''' injection count from the curve set. The expanded list is rebuilt for `Fit` and
    ''' `GetRIODEExpression`, and the base expression is cut from the saved generated text. `_model`
    ''' itself keeps the saved text.
    ''' </summary>
    Protected Friend Overrides Sub Open(ByVal modelSection As XmlSection, ByVal curveSet As CurveSetItem)
        MyBase.Open(modelSection, curveSet)

        If String.IsNullOrEmpty((modelSection.GetString(_NODE_U_VALUE))) Then
            Me._uValue = Double.NaN
        Else
            _uValue = modelSection.GetDouble(_NODE_U_VALUE)
        End If

        Me._noInjections = _curveSet.MaxNoInjections

        GenerateExpandedParametersList()

        _baseExpression = GetBaseExpression(_model)

        'Components
        OpenComponents(modelSection)
    End Sub

    ''' <summary>
    ''' The method's expression may be plain or generated; cutting at the first "@" yields the base
    ''' either way.
    ''' </summary>
    Protected Friend Overrides Sub OpenFromMethod(ByVal modelSection As XmlSection)
        MyBase.OpenFromMethod(modelSection)
        _baseExpression = GetBaseExpression(_model)
        'Components
        OpenComponents(modelSection)
    End Sub

#Region " Components "
    ''' <summary>
    ''' Nothing is written when there are no components, so an empty Components section is never
    ''' created. Each component is saved as CDATA so formula characters are kept intact.
    ''' </summary>
    Private Sub SaveComponents(ByVal modelSection As XmlSection)
        If _components.Count = 0 Then
            Return
        End If

        Dim componentsSection = Util.CreateSection("Components", modelSection.Document)

        For Each component As String In _components
            componentsSection.AddChildNode("Component", component, XmlManagement.XmlSectionValueNodeType.valueCDATA)
        Next

        modelSection.AddChildSection(componentsSection)
    End Sub

    ''' <summary>
    ''' The list is replaced rather than merged, and a missing Components section leaves it empty.
    ''' Every child node's inner text is taken as one component.
    ''' </summary>
    Private Sub OpenComponents(ByVal modelSection As XmlSection)
        _components.Clear()

        Dim componentsSection As XmlSection = modelSection.GetSection("Components")

        If componentsSection IsNot Nothing Then
            For Each component As XmlNode In componentsSection.GetChildNodes
                _components.Add(component.InnerText)
            Next
        End If
    End Sub
#End Region

#End Region

End Class
