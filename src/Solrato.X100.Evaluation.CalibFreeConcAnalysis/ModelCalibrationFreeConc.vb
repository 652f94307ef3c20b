' Fits concentration curves for each sample series with a Math.ModelFit engine (expression, ODE or
' RIODE) in which every non-Always parameter is split into one copy per injection. InitParameters
' must run after AddCurveSet or Open has set _noInjections: it builds the RIODE model string and
' the expanded template, creates one fitted parameter per series, curve and expanded name, and
' seeds start values. Fit hands those values and each included curve to the engine, iterates while
' the UI can accept or abort, and writes results back. DisplayInChart and DisplayInGrid then read
' the same parameter store to draw fitted curves and fill result rows.
Imports Solrato.X100.Evaluation.CalibFreeConcAnalysis.EnumsAndHelp
Imports Solrato.X100.SharedModules
Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports Solrato.UserDataManagement
Imports Solrato.XmlManagement
Imports System.Text

Public MustInherit Class ModelCalibrationFreeConc
	Inherits ModelBase

#Region "Members"
	''' <summary>
	''' Model text as read from XML; GenerateRIODEExpression starts from it and writes its expanded
	''' form into _model, so the original survives expansion.
	''' </summary>
	Protected _baseExpression As String
	''' <summary>
	''' Expanded parameter list: Always parameters appear once, every other parameter as name#0
	''' (fixed at zero) plus name#1 to name#n for n injections; Fit, InitParameters and
	''' GetRIODEExpression all iterate it.
	''' </summary>
	Protected _expParametersTemplate As TemplateParameterListItem
	''' <summary>
	''' Taken from the curve set's MaxNoInjections; sets how many name#k copies and RIODE injection
	''' segments are generated.
	''' </summary>
	Protected _noInjections As Integer
#End Region
	Friend ReadOnly Property ExpParametersTemplate() As TemplateParameterListItem
		Get
			Return Me._expParametersTemplate
		End Get
	End Property

#Region "Constructors"
	''' <summary>
	''' Defaults to the RIODE model type, with an empty base expression and an empty expanded
	''' template that InitParameters or Open fill later.
	''' </summary>
	Protected Sub New()
		Me._modelType = Math.ModelType.RIODE
		Me._baseExpression = ""
		Me._expParametersTemplate = New TemplateParameterListItem
	End Sub
#End Region

#Region "Methods input/output"
	Protected Overrides Sub ReadModelFromXML(ByVal modelSection As XmlSection)
		MyBase.ReadModelFromXML(modelSection)
		' Keeps the unexpanded model text, because GenerateRIODEExpression later overwrites
		' _model.
		Me._baseExpression = Me._model
	End Sub
#End Region

#Region "Methods - ModelBase overrides"
	Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, _
		ByRef message As String) As Boolean
		' _noInjections must be recorded here, before InitParameters expands the parameters; the
		' method always returns True and leaves message untouched.
		Me._curveSet = curveSet
		Me._noInjections = Me._curveSet.MaxNoInjections
		Return True
	End Function


	Protected Friend Overrides Sub DisplayInChart(ByVal fitControl As ConcentrationFitControl, _
		  ByVal seriesIndex As Integer)
		Me.DisplayCurvesFits(fitControl, seriesIndex)
	End Sub

	Protected Friend Overrides Sub DisplayInGrid(ByVal fitControl As ConcentrationFitControl, _
		ByVal seriesIndex As Integer)
		' Any included curve after the cut supplies the cycle number for the row; if the series
		' has none, no row is added.
		Dim cCurveItemX As ConcCurveItem = Nothing
		If Me._curveSet.GetSeries(seriesIndex).GetAnyInlcudedCurveAfterCut(cCurveItemX) Then
			Me.AddResultRow( _
				fitControl, _
				seriesIndex, _
				cCurveItemX.CycleNumber, _
				Me._index)
		End If
	End Sub

	''' <summary>
	''' Returns the unexpanded template; the per-injection copies are exposed by
	''' ExpParametersTemplate.
	''' </summary>
	Public Overrides ReadOnly Property ParametersTemplate() As TemplateParameterListItem
		Get
			Return Me._parametersTemplate
		End Get
	End Property

	''' <summary>
	''' Returns True whenever at least one curve reached the engine, whatever the final status;
	''' callers read FitStatus. False comes from BeginFit rejections, an empty curve list, or the
	''' outer exception handler, which sets no return value.
	''' </summary>
	Protected Friend Overrides Function Fit(ByVal fitControl As ConcentrationFitControl, _
		ByVal seriesIndex As Integer, ByVal fitIndex As Integer, _
		ByRef message As String, ByVal silent As Boolean) As Boolean
		Dim conOnRate As Double, stdError As Double
		Dim cyclenr As Integer
		Dim maxRelChangeParam As String = ""
		Dim progressInfo As String
		Dim progressInfoEx As String = ""
		Dim progressInfoComplete As String
		Dim sampleSeries As SampleSeriesItem
		Dim param As FittedParameterItem
		Dim curveItem As ConcCurveItem
		Dim includedCurvesList As ArrayList
		Dim tempIndex As Integer
		Dim iterationNumber As Integer
		Dim lastIteration As Integer
		Dim x() As Double = Nothing
		Dim y() As Double = Nothing
		Dim fitModel As Math.ModelFit.ModelBase = Nothing


		Try
			sampleSeries = Me._curveSet.GetSeries(seriesIndex)

			Select Case Me._modelType
				Case Math.ModelType.Expression
					fitModel = New Math.ModelFit.Expression(Me.Model, Me._variable)
				Case Math.ModelType.ODE
					fitModel = New Math.ModelFit.ODE(Me.Model, Me._variable)
				Case Math.ModelType.RIODE
					' The RIODE engine gets no variable argument because GenerateRIODEExpression
					' already embeds it between the first two "@" separators.
					fitModel = New Math.ModelFit.RIODE(Me.Model)
				Case Else
					fitModel = Nothing
			End Select
			' Loop through all rows in parameter grid.
			For Each templateParam As TemplateParameterItem In Me._expParametersTemplate
				' The engine receives the expanded names, so each injection copy is fitted or
				' fixed on its own.
				fitModel.AddParameter(templateParam.Name, templateParam.Fit, templateParam.IsPositive)
			Next

			' Loop through all titration Injectionss in the series.
			includedCurvesList = sampleSeries.GetCurvesAfterCut
			' tempIndex numbers the included curves from 0 in list order; excluded curves get
			' CurveIndex -1. The write-back loop below repeats this order to pair curves with
			' fitModel.Parameters.
			tempIndex = 0
			For Each curveItem In includedCurvesList
				If curveItem.Included Then
					curveItem.CurveIndex = tempIndex
					Dim curveItemTitr As ModelFit.FitCurve
					curveItem.GetDoubleArraysForFit(True, x, y)

					' A curve whose arrays come back as Nothing is not added to the engine, though
					' tempIndex still advances for it.
					If Not (x Is Nothing Or y Is Nothing) Then
						curveItemTitr = New ModelFit.FitCurve(x, y)
						For Each templateParam As TemplateParameterItem In Me._expParametersTemplate
							' Loop through the parameter data table until the parameters for the current Injections are found.
							param = Me.GetParameter(sampleSeries.IncludedIndex, curveItem.CycleNumber.ToString(), templateParam.Name)
							curveItemTitr.AddParameter(templateParam.Name, param.Value)
						Next
						' curveItem(0) is the first injection start time, the same value
						' InitParameters maps to InjectionStartTime; with the first injection stop
						' time it gives the engine its restart points.
						curveItemTitr.AddRestartPoint(curveItem(0))
						curveItemTitr.AddRestartPoint(curveItem.InjectionStopTime(0))
						fitModel.AddCurve(curveItemTitr)
					End If
					tempIndex = tempIndex + 1
				Else
					curveItem.CurveIndex = -1
				End If
			Next

			If fitModel.NoCurves > 0 Then
				' Perform the fit.
				sampleSeries.AddFit(fitModel)
				If Not fitControl.AbortFit Then
					iterationNumber = 0
					lastIteration = 0

					' Redraw is suspended while the fit runs; DrawCurvesInChart and the error
					' paths switch it back on.
					fitControl.Chart.AutoRedraw = False
					If Not silent Then
						fitControl.DisplaySeriesInChart(seriesIndex)
					End If
					fitModel = sampleSeries.Fit

					' Make initial calculations before starting iterations
					Try
						fitModel.BeginFit()
					Catch ex As Math.SolratoMathException
						fitControl.Chart.AutoRedraw = True
						Select Case ex.Type
							Case Math.SolratoMathExceptionType.TooManyParameters
								message = My.Resources.MESSAGE_TOO_MANY_PARAMETERS & " " & (64).ToString() & "."
								Return False
							Case Math.SolratoMathExceptionType.TooManyCurves
								message = My.Resources.MESSAGE_TOO_MANY_PARAMETERS
								Return False
							Case Else
								Throw
						End Select
					End Try

					Try
						Me.DrawCurvesInChart(fitControl.Chart, fitModel)
						' Each pass checks exit conditions in order: convergence gives Completed,
						' AcceptFit gives Accepted and is reset, AbortFit gives Aborted and stays
						' set so later fits skip at the AbortFit check above, and AbortCurrentFit
						' gives Aborted and clears both flags so only this fit stops.
						Do
							If fitModel.DoIteration(iterationNumber) Then
								Me._fitStatus = EnumsAndHelp.FitResultStatus.Completed
								Exit Do
							End If
							If fitControl.AcceptFit Then
								Me._fitStatus = EnumsAndHelp.FitResultStatus.Accepted
								fitControl.AcceptFit = False
								Exit Do
							End If
							If fitControl.AbortFit Then
								Me._fitStatus = EnumsAndHelp.FitResultStatus.Aborted
								Exit Do
							End If
							If fitControl.AbortCurrentFit Then
								Me._fitStatus = EnumsAndHelp.FitResultStatus.Aborted
								fitControl.AcceptFit = False
								fitControl.AbortCurrentFit = False
								Exit Do
							End If
							' The UI is refreshed only once iterationNumber has moved past the
							' last value shown.
							If iterationNumber > lastIteration Then
								' Update the UI every time a new iteration step has been done.
								' Note tat this update is invoked even if the progress event fires with
								' the same value as the previous time.
								lastIteration = iterationNumber
								fitModel.UpdateParameterValues()
								If Not silent Then
									Me.DrawCurvesInChart( _
										fitControl.Chart, fitModel)
								End If

								' The three arguments are then shown in the progress text:
								' conOnRate as the maximum relative change, followed by
								' maxRelChangeParam and stdError in parentheses.
								fitModel.MaxRelativeChange(maxRelChangeParam, stdError, conOnRate)

								progressInfo = String.Concat( _
									My.Resources.LABEL_PROGRESS_INFO_PROCESSING, _
									" ", _
									(seriesIndex + 1).ToString(), _
									" of ", _
									CStr(Me._curveSet.NumberOfSeries), _
									vbCrLf, _
									My.Resources.LABEL_PROGRESS_INFO_ITERATION, _
									": ", _
									iterationNumber.ToString(), _
									vbCrLf, _
									My.Resources.HEADER_COL_CHI_SQUARE, _
									" = ", _
									fitModel.Chi2.ToString("G3"), _
									" ", _
									My.Resources.UNIT_CHI_SQUARE _
								)

								' The extra line starts at iteration 2, and only when conOnRate is
								' nonzero. progressInfoEx is never cleared, so a pass with zero
								' change repeats the previous text.
								If iterationNumber > 1 Then
									If conOnRate <> 0 Then
										progressInfoEx = String.Concat( _
											vbCrLf & " ", _
											My.Resources.LABEL_PROGRESS_INFO_MAX_REL_CHANGE, _
											": " & vbCrLf, _
											NumberFormatter.FormatToSignificantDigits(conOnRate, 4, Nothing), _
											" (", maxRelChangeParam, "=", _
											NumberFormatter.FormatToSignificantDigits(stdError, 4, Nothing), ")")
									End If
								End If

								progressInfoComplete = String.Concat(progressInfo, progressInfoEx)
								fitControl.ProgressLabelText = progressInfoComplete
							End If

							' Give aborts, errors and new events a chance to act
							System.Windows.Forms.Application.DoEvents()
							' DoEvents lets button clicks set the accept or abort flags between
							' passes; the 100 ms sleep limits the loop to about ten passes per
							' second.
							Threading.Thread.Sleep(100)
						Loop
					Catch ex As Math.SolratoMathException
						' A floating-point error ends this fit as Aborted with a message; any
						' other math exception goes to the outer handler. EndFit runs in every
						' case once BeginFit has succeeded.
						If ex.Type = Math.SolratoMathExceptionType.FloatingPointException Then
							message = My.Resources.MESSAGE_FLOATING_POINT_ERROR
							Me._fitStatus = EnumsAndHelp.FitResultStatus.Aborted
						Else
							Throw
						End If
					Finally
						fitModel.EndFit()
					End Try
				Else
					Me._fitStatus = EnumsAndHelp.FitResultStatus.Aborted
				End If
				' Aborted or failed fits only remove the temporary fit curves; stored parameter
				' values keep their start values.
				If Me._fitStatus = EnumsAndHelp.FitResultStatus.Aborted Or Me._fitStatus = EnumsAndHelp.FitResultStatus.Failed Then
					' Remove temporary curves.
					fitControl.Chart.ClearTemporary()
				Else
					' This loop must skip excluded curves exactly like the build loop, so that the
					' k-th included curve reads fitModel.Parameters(k). cyclenr ends as the last
					' included curve's cycle number, which AddResultRow uses.
					tempIndex = 0
					includedCurvesList = sampleSeries.GetCurvesAfterCut
					For Each curveItem In includedCurvesList
						If curveItem.Included Then
							For Each fitparameter As Math.ModelFit.FitCurveParameter In fitModel.Parameters(tempIndex)
								' Loop through the parameter rows until the parameters for the current titration point are found.
								param = Me.GetParameter(sampleSeries.IncludedIndex, curveItem.CycleNumber.ToString(), fitparameter.Name)
								param.Value = fitparameter.Value
								param.StandardError = fitparameter.StandardError
								cyclenr = curveItem.CycleNumber
							Next
							tempIndex = tempIndex + 1
						End If
					Next
					Me._chi2 = fitModel.Chi2

				End If

				' The initial rate and QC ratio are recalculated even when the fit was aborted.
				sampleSeries.CalculatefinalInitalRate(fitModel)
				sampleSeries.CalculateQCRatio()
				If Not silent Then
					Me.AddResultRow( _
					   fitControl, _
					   seriesIndex, _
					   cyclenr, _
					   fitIndex)
				End If

				Return True
			Else
				' No curve reached the engine, for example because every curve was excluded or
				' returned no arrays.
				Me.FitStatus = EnumsAndHelp.FitResultStatus.Failed
				fitControl.ClearChart()
				message = My.Resources.MESSAGE_ENTIRE_FIT_RANGES_REMOVED
				Return False
			End If
		Catch exc As Exception
			' Shows the error, restores chart redraw and marks the fit Aborted; the function then
			' returns the default False.
			ExceptionManager.Instance.ShowDialog(fitControl.FindForm(), exc)
			fitControl.Chart.AutoRedraw = True
			Me._fitStatus = EnumsAndHelp.FitResultStatus.Aborted
		End Try
	End Function


#End Region

#Region "Methods"
	Private Sub GenerateRIODEExpression()
		Dim expression As New StringBuilder(Me._baseExpression)
		Dim param As TemplateParameterItem
		Dim noCycles As Integer
		Dim tempIndex As Integer

		' Build derivative formula string.
		expression.Append("@")
		expression.Append(Me._variable)
		For Each param In Me._parametersTemplate
			expression.Append(";"c)
			expression.Append(param.Name)
		Next
		expression.Append("@")
		For Each param In Me._parametersTemplate
			' Before any injection, Always parameters take their own value and every other
			' parameter takes its fixed-zero #0 copy.
			If param.Injection = PrmInjection.Always Then
				expression.Append(param.Name)
				expression.Append("=")
				expression.Append(param.Name)
				expression.Append(";"c)
			Else
				expression.Append(param.Name)
				expression.Append("=")
				expression.Append(param.Name)
				expression.Append("#0")
				expression.Append(";"c)
			End If
		Next
		expression.Append("@")

		noCycles = Me._noInjections
		' For injection k, the first segment gives OnlyAss parameters copy #k and OnlyDiss
		' parameters #0; the second segment swaps them. Always parameters are not reassigned here.
		For tempIndex = 1 To noCycles
			For Each param In Me._parametersTemplate
				Select Case param.Injection
					Case PrmInjection.OnlyAss
						expression.Append(param.Name)
						expression.Append("=")
						expression.Append(param.Name)
						expression.Append("#")
						expression.Append(tempIndex.ToString)
						expression.Append(";"c)
					Case PrmInjection.OnlyDiss
						expression.Append(param.Name)
						expression.Append("=")
						expression.Append(param.Name)
						expression.Append("#0")
						expression.Append(";"c)
				End Select
			Next
			expression.Append("@")
			For Each param In Me._parametersTemplate
				Select Case param.Injection
					Case PrmInjection.OnlyAss
						expression.Append(param.Name)
						expression.Append("=")
						expression.Append(param.Name)
						expression.Append("#0")
						expression.Append(";"c)
					Case PrmInjection.OnlyDiss
						expression.Append(param.Name)
						expression.Append("=")
						expression.Append(param.Name)
						expression.Append("#")
						expression.Append(tempIndex.ToString)
						expression.Append(";"c)
				End Select
			Next
			' No "@" follows the last injection's second segment, so GetRIODEExpression's split
			' yields no empty trailing part.
			If tempIndex <> noCycles Then
				expression.Append("@")
			End If
		Next
		Me._model = expression.ToString
		expression = Nothing
	End Sub

	''' <summary>
	''' For example, an Always parameter A stays as A, while C with two injections becomes C#0
	''' (fixed, start "0", marked Always), C#1 and C#2, the last two copied from C.
	''' </summary>
	Private Sub GenerateExpandedParametersList()
		For Each param As TemplateParameterItem In Me._parametersTemplate
			If param.Injection = PrmInjection.Always Then
				Me._expParametersTemplate.Add(param)
			Else
				Me._expParametersTemplate.Add( _
							 New TemplateParameterItem( _
							   param.Name & "#0", _
							   ParameterFit.Fixed, _
							   False, _
							   "0", _
							   PrmFormat.User, _
							   param.Unit, _
							   PrmInjection.Always, _
							   False))

				For tempIndex As Integer = 1 To Me._noInjections
					Me._expParametersTemplate.Add( _
							   New TemplateParameterItem( _
							   param, _
								param.Name & "#" & tempIndex.ToString))
				Next
			End If

		Next
	End Sub

	''' <summary>
	''' Replaces the temporary curves with one black curve per engine curve; it ends with AutoRedraw
	''' True, which re-enables drawing after Fit suspended it.
	''' </summary>
	Private Sub DrawCurvesInChart(ByVal chart As ConcChartControl, ByVal fit As Math.ModelFit.ModelBase)
		chart.AutoRedraw = False
		chart.ClearTemporary()

		Dim i As Integer
		For i = 0 To fit.NoCurves - 1
			Select Case Me._modelType
				Case Math.ModelType.Expression
					chart.CreateExpressionCurve("", fit.BChart5Expression(i), fit.GetCurveStartTime(i), fit.GetCurveEndTime(i), Color.Black)
				Case Math.ModelType.ODE
					chart.CreateODECurve(fit.BChart5Expression(i), CType(fit, Math.ModelFit.ODE).BChart5ParameterList(i), fit.GetCurveStartTime(i), fit.GetCurveEndTime(i), Color.Black)
				Case Math.ModelType.RIODE
					chart.CreateRIODECurve("", fit.BChart5Expression(i), fit.GetCurveStartTime(i), fit.GetCurveEndTime(i), Color.Black, False)
			End Select
		Next

		chart.AutoRedraw = True
	End Sub

	''' <summary>
	''' Draws each included curve after the cut, plus its fitted curve when the status is Completed
	''' or Accepted. The colour index i also counts excluded curves, so a curve keeps its colour
	''' when others are excluded.
	''' </summary>
	Private Sub DisplayCurvesFits(ByVal fitControl As ConcentrationFitControl, ByVal seriesIndex As Integer)
		Dim i As Integer
		Dim includedCurvesList As ArrayList
		Dim curveItem As ConcCurveItem
		Dim tooltiptext As String
		Dim startX As Double, stopX As Double
		Dim colorConc As Color
		Dim x() As Double = Nothing
		Dim y() As Double = Nothing
		Dim fittedY() As Double = Nothing
		Dim tempRIODEexpression As String = ""
		Dim param As FittedParameterItem
		Dim cycle As Integer
		Dim sampleSeries As SampleSeriesItem = Me._curveSet.GetSeries(seriesIndex)


		If sampleSeries.Included Then
			fitControl.Chart.BeginUpdate()
			'if all the curves are excluded there is nothing to draw - the chart is cleared.
			fitControl.Chart.ClearTemporary()
			'Retrieves the graph that corresponds to the series. Since the series object in the gui will not
			'be included in the graph property if it does not contain included curves after the cut adjustments
			' this property can be Nothing. This is checked for below.
			fitControl.ClearChart()

			fitControl.Chart.Title = sampleSeries.SampleSeriesInfo.Sample & "    " & sampleSeries.SampleSeriesInfo.Curve
			includedCurvesList = sampleSeries.GetCurvesAfterCut

			i = 0
			For Each curveItem In includedCurvesList

				If curveItem.Included Then
					colorConc = CalibrationFreeConc.GetColor(i)
					Dim pointSpacing As Integer
					pointSpacing = curveItem.DisplayInChart(fitControl.Chart, curveItem.ToolTip, colorConc)

					If Me._fitStatus = EnumsAndHelp.FitResultStatus.Completed _
					Or Me._fitStatus = EnumsAndHelp.FitResultStatus.Accepted _
					Then
						' Fitted curves span only the curve's fit range, from startX to stopX.
						curveItem.GetXMinMaxForFit(startX, stopX)

						curveItem.GetDoubleArrays(True, x, y)
						Dim chartexpression As StringBuilder
						Dim chartExpressionJustVariables As StringBuilder
						tooltiptext = curveItem.ToolTip

						Select Case Me._modelType
							Case Math.ModelType.Expression
								' The chart string is "model|variable|name=value|...", while the
								' calculation string is "variable;name=value;...". Both use
								' unexpanded names, so they look up per-cycle values without a "#"
								' suffix.
								chartexpression = New StringBuilder(Me._model)
								chartexpression.Append("|")
								chartexpression.Append(Me._variable)

								chartExpressionJustVariables = New StringBuilder(Me._variable)
								For Each sinParam As TemplateParameterItem In ParametersTemplate
									param = GetParameter(sampleSeries.IncludedIndex, curveItem.CycleNumber.ToString(), sinParam.Name)
									chartExpressionJustVariables.Append(";")
									chartExpressionJustVariables.Append(param.Name)
									chartExpressionJustVariables.Append("=")
									' Invariant formatting keeps "." as the decimal separator
									' whatever the user's locale.
									chartExpressionJustVariables.Append(param.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
									chartexpression.Append("|")
									chartexpression.Append(param.Name)
									chartexpression.Append("=")
									chartexpression.Append(param.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
								Next
								fitControl.Chart.CreateExpressionCurve(My.Resources.TOOLTIP_FITTED & " " & tooltiptext, chartexpression.ToString(), startX, stopX, Color.Black)
								fittedY = Math.CurveMathUtil.CurveCalculateExpression(Me._model, chartExpressionJustVariables.ToString(), x)

							Case Math.ModelType.RIODE
								' GetRIODEExpression substitutes the fitted values and restart
								' times for this cycle into the RIODE string.
								tempRIODEexpression = Me.GetRIODEExpression(seriesIndex, curveItem.CycleNumber.ToString())
								fitControl.Chart.CreateRIODECurve(My.Resources.TOOLTIP_FITTED & " " & tooltiptext, tempRIODEexpression, startX, stopX, Color.Black)
								fittedY = Math.CurveMathUtil.CurveCalculateRIODE(tempRIODEexpression, x)
							Case Math.ModelType.ODE
								chartexpression = New StringBuilder(Me._model)
								chartexpression.Append("|")
								chartexpression.Append(Me._variable)

								chartExpressionJustVariables = New StringBuilder(Me._variable)
								For Each sinParam As TemplateParameterItem In ParametersTemplate
									param = GetParameter(sampleSeries.IncludedIndex, curveItem.CycleNumber.ToString(), sinParam.Name)
									chartExpressionJustVariables.Append(";")
									chartExpressionJustVariables.Append(param.Name)
									chartExpressionJustVariables.Append("=")
									chartExpressionJustVariables.Append(param.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
									chartexpression.Append("|")
									chartexpression.Append(param.Name)
									chartexpression.Append("=")
									chartexpression.Append(param.Value.ToString(Globalization.NumberFormatInfo.InvariantInfo))
								Next
								fitControl.Chart.CreateODECurve(pointSpacing, My.Resources.TOOLTIP_FITTED & " " & tooltiptext, Me._model, chartExpressionJustVariables.ToString(), startX, stopX, Color.Black)
								fittedY = Math.CurveMathUtil.CurveCalculateODE(Me._model, chartExpressionJustVariables.ToString(), x)


						End Select
						' Overwrites fittedY in place with measured minus fitted values at the
						' same x points.
						cycle = x.Length - 1
						For nPtCnt As Integer = 0 To cycle
							fittedY(nPtCnt) = y(nPtCnt) - fittedY(nPtCnt)
						Next
					End If
				End If
				i = i + 1
			Next
			fitControl.Chart.EndUpdate()
		End If
	End Sub

	''' <summary>
	''' Reports the Conc#1 parameter, the first-injection copy, for the given fit index and cycle.
	''' Value, error and t-value stay at -1 unless the fit Completed or was Accepted; Chi2 is passed
	''' in every case.
	''' </summary>
	Friend Sub AddResultRow(ByVal fitControl As ConcentrationFitControl, ByVal seriesIndex As Integer, ByVal cycleNr As Integer, ByVal fitIndex As Integer)
		Dim conOnRate As Double = -1, onStdError As Double = -1, onTValue As Double = -1


		If Me._fitStatus = EnumsAndHelp.FitResultStatus.Completed _
		Or Me._fitStatus = EnumsAndHelp.FitResultStatus.Accepted _
		Then

			conOnRate = Me.GetParameter(fitIndex, cycleNr.ToString(), "Conc#1").Value
			onStdError = Me.GetParameter(fitIndex, cycleNr.ToString(), "Conc#1").StandardError
			onTValue = Me.GetParameter(fitIndex, cycleNr.ToString(), "Conc#1").TValue
		End If
		fitControl.AddGridRow(seriesIndex, conOnRate, CDbl(Me.Chi2), onTValue, onStdError, Me._fitStatus)
	End Sub
	Protected Sub InitParameters()
		Dim key As String
		Dim includedCurvesList As ArrayList
		Dim seriesIndex As Integer
		Dim param As FittedParameterItem
		Dim curveItem As ConcCurveItem
		Dim sampleSeries As SampleSeriesItem
		Dim injectionNumber As Integer
		' The RIODE string and the expanded template must both exist first, because the loops
		' below key and seed parameters by expanded names.
		If _modelType = Math.ModelType.RIODE Then
			Me.GenerateRIODEExpression()
		End If

		' generate Expanded ParameterTemplate
		Me.GenerateExpandedParametersList()

		' generate Expanded ParameterList
		For seriesIndex = 0 To _curveSet.NumberOfSeries - 1
			sampleSeries = _curveSet.GetSeries(seriesIndex)
			If sampleSeries.Included Then
				includedCurvesList = sampleSeries.GetCurvesAfterCut
				For Each curveItem In includedCurvesList
					If curveItem.Included Then
						' One FittedParameterItem per included series, included curve and expanded
						' name, keyed by series included index, cycle number and name.
						For Each espParam As TemplateParameterItem In Me._expParametersTemplate
							key = ModelBase.ParameterKey(sampleSeries.IncludedIndex, curveItem.CycleNumber.ToString(), espParam.Name)
							Me._parameters.Add(key, New FittedParameterItem(espParam.Name))
						Next
					End If
				Next
			End If
		Next

		For seriesIndex = 0 To _curveSet.NumberOfSeries - 1
			sampleSeries = _curveSet.GetSeries(seriesIndex)
			If sampleSeries.Included Then
				includedCurvesList = sampleSeries.GetCurvesAfterCut
				For Each curveItem In includedCurvesList
					If curveItem.Included Then
						For Each templPar As TemplateParameterItem In Me._expParametersTemplate

							param = Me.GetParameter(sampleSeries.IncludedIndex, curveItem.CycleNumber.ToString(), templPar.Name)
							' The #0 copies are marked Always, so they read injection index 0
							' without parsing their names.
							If templPar.Injection <> PrmInjection.Always Then
								Dim pos As Integer = param.Name.LastIndexOf("#")
								' All characters after the last "#" are read, and made
								' zero-based. For example, "Conc#2" gives injection index 1.
								injectionNumber = Integer.Parse(param.Name.Substring(pos + 1)) - 1
							Else
								injectionNumber = 0
							End If

							' Seeds the start values. Start and stop times come from the injection
							' given by the name suffix. MW and Keyword values are parsed in
							' invariant culture, and unparseable text gives NaN. Calculate sets a
							' value only for "tc", so any other name keeps its initial value.
							Select Case templPar.MapTo
								Case PrmMapTo.InjectionStartTime
									param.Value = curveItem(injectionNumber)
								Case PrmMapTo.InjectionStopTime
									param.Value = curveItem.InjectionStopTime(injectionNumber)
								Case PrmMapTo.Flow
									param.Value = curveItem.GetFlowSI
								Case PrmMapTo.MolarConcentration
									param.Value = curveItem.GetValueFromExpression(templPar.StartValueExpression)
								Case PrmMapTo.Calculate
									If templPar.Name = "tc" Then
										ParameterCalculation.CalculateSeriesParameter(seriesIndex, _
										    Me._curveSet, "tc", param.Value)
									End If
								Case PrmMapTo.MW
									If Not Double.TryParse(curveItem.GetMolecularWeight, _
												   Globalization.NumberStyles.Float, _
												   Globalization.NumberFormatInfo.InvariantInfo, param.Value) Then
										param.Value = Double.NaN
									End If
								Case PrmMapTo.Keyword
									' The lookup uses the expanded name, so a copy such as Conc#2
									' is found by that exact keyword.
									If Not Double.TryParse(curveItem.GetParameterValueFromKeyword(param.Name), _
												   Globalization.NumberStyles.Float, _
												   Globalization.NumberFormatInfo.InvariantInfo, param.Value) Then
										param.Value = Double.NaN
									End If
								Case PrmMapTo.Nada
									param.Value = curveItem.GetValueFromExpression(templPar.StartValueExpression)

							End Select
						Next

					End If
				Next
			End If
		Next
	End Sub

	Protected Function GetRIODEExpression(ByVal SeriesIndex As Integer, ByVal cycle As String) As String
		Dim currExpression As String = Me.Model
		Dim RIODEexpression As StringBuilder
		Dim leftExpression As String
		Dim rightExpression As String
		Dim index As Integer
		Dim currentIndex As Integer
		Dim param As FittedParameterItem
		Dim sampleSeries As SampleSeriesItem = Me._curveSet.GetSeries(SeriesIndex)
		Dim listTimes As List(Of Double)
		' The split point is the second "@": the left part keeps the base expression and the
		' variable and name list, and the right part holds the assignment segments.
		index = currExpression.IndexOf("@")

		index = currExpression.IndexOf("@", index + 1)

		leftExpression = currExpression.Substring(0, index)
		rightExpression = currExpression.Substring(index + 1)

		RIODEexpression = New StringBuilder(leftExpression)

		' Longer names are replaced first so that "=C#10" is not hit by "=C#1", nor "=C#0" by
		' "=C". Otherwise only a prefix would be replaced and the value text would be corrupted.
		For Each tempPar As TemplateParameterItem In Me._expParametersTemplate.Cast(Of TemplateParameterItem)().OrderByDescending(Function(p) p.Name.Length)
			param = GetParameter(sampleSeries.IncludedIndex, cycle, tempPar.Name)
			' Round-trip format with invariant culture, so the substituted values are the full
			' fitted values.
			rightExpression = rightExpression.Replace("=" & param.Name, "=" & param.Value.ToString("R", Globalization.NumberFormatInfo.InvariantInfo))
		Next
		listTimes = sampleSeries.GetCurveRestartTimes(cycle)
		currentIndex = -1

		With RIODEexpression
			For Each ExpPart As String In rightExpression.Split("@"c)
				If currentIndex = -1 Then
					.Append("@")
					.Append(ExpPart)
				Else
					.Append("@")
					.Append(listTimes(currentIndex).ToString("F1", Globalization.NumberFormatInfo.InvariantInfo))
					.Append(";")
					.Append(ExpPart)
				End If
				currentIndex = currentIndex + 1
				If currentIndex = listTimes.Count Then
					Exit For
				End If
			Next
		End With
		Return RIODEexpression.ToString()
	End Function

	''' <summary>
	''' Copies this class's three fields into clone, then lets the base class copy the rest.
	''' </summary>
	Protected Overloads Sub Clone(ByVal clone As ModelCalibrationFreeConc)
		clone._baseExpression = Me._baseExpression
		clone._expParametersTemplate = Me._expParametersTemplate.Clone()
		clone._noInjections = Me._noInjections
		MyBase.Clone(clone)
	End Sub
#End Region

#Region "Methods - Input Output"
	Protected Friend Overrides Sub Save(ByVal modelSection As XmlSection)
		' Only the base data is written; Open rebuilds the injection count and expanded template
		' from the curve set.
		MyBase.Save(modelSection)
	End Sub

	Protected Friend Overrides Sub Open(ByVal modelSection As XmlSection, ByVal curveSet As CurveSetItem)
		MyBase.Open(modelSection, curveSet)
		' The injection count must be set before the expanded template is rebuilt, because it sets
		' the number of name#k copies.
		Me._noInjections = Me._curveSet.MaxNoInjections
		Me.GenerateExpandedParametersList()
	End Sub
#End Region
End Class
