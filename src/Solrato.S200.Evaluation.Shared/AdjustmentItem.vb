' Groups the curves measured for one file curve key and separates the control samples from the
' data samples. It fits a chosen positive control and an optional negative control, then rescales
' responses so that the negative level maps to 0 and the positive level maps to 100. Callers feed
' every curve through AddCurveComponent first, then call Fit, which checks the control names, fits
' both controls and collects the usable cycles. LoadAdjustmentResults then writes the adjusted
' values, and the two chart methods draw them. The curve tables, the cycle range, the valid-cycle
' list and the validity flag are shared across these steps.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Globalization
Imports System.Collections.Generic

Imports Solrato.Math.Expression

Imports BchartLib
Imports AxBchartLib
Imports Solrato.S200.SharedModules

Public Class AdjustmentItem
#Region "const"
	Private Const _POSITIVE_LEGEND_TEXT As String = "Positive control"
	Private Const _NEGATIVE_LEGEND_TEXT As String = "Negative control"
	''' <summary>
	''' Placeholder value for the positive control name when none is picked; Fit reports this case
	''' with its own message.
	''' </summary>
	Private Const _EMPTY_TEXT As String = "[None]"
#End Region

#Region "member"
	Private _posControlName As String
	Private _negControlName As String
	''' <summary>
	''' Response used as the zero level in place of a negative control curve when no negative
	''' control name is given.
	''' </summary>
	Private _response0WhenNoNegControlIsSelected As Single
	''' <summary>
	''' The cycle range starts inverted so that the first added curve sets both ends; with no curves
	''' added, the cycle loops in VerifyControlCurves run zero times.
	''' </summary>
	Private _firstCycle As Integer
	Private _lastCycle As Integer
	Private _validAdjustment As Boolean
	''' <summary>
	''' Cycles where the positive response exceeds the negative level; rebuilt by each
	''' VerifyControlCurves call and left Nothing until the first one.
	''' </summary>
	Private _validCycles As ArrayList ' ArrayList(Integer)
	''' <summary>
	''' Holds non-control curves and also control-sample curves whose cycle is not included.
	''' </summary>
	Private _dataCurves As New Collection ' Collection(AFCCurveItem)
	''' <summary>
	''' Keyed by sample name; each entry collects all components of that control sample.
	''' </summary>
	Private _controlCurvesTable As New Dictionary(Of String, ControlCurve)
	Private _negativeColor As Color = Color.Blue
	Private _sampleColor As Color = Color.Black
	Private _fileCurveKey As FileCurveKey
#End Region 'member

#Region "Construction"
	Public Sub New(ByVal fileCurveKey As FileCurveKey)
		_fileCurveKey = fileCurveKey
		_firstCycle = Integer.MaxValue
		_lastCycle = Integer.MinValue
	End Sub
#End Region

#Region "Property"
	''' <summary>
	''' checks if the result was ok
	''' </summary>
	Friend ReadOnly Property ValidAdjustment() As Boolean
		Get
			Return _validAdjustment
		End Get
	End Property

	Friend ReadOnly Property FileCurveKey() As FileCurveKey
		Get
			Return _fileCurveKey
		End Get
	End Property

	Friend ReadOnly Property FirstCycle() As Integer
		Get
			Return _firstCycle
		End Get
	End Property

	Friend ReadOnly Property Response0WhenNoNegControlIsSelected() As Single
		Get
			Return _response0WhenNoNegControlIsSelected
		End Get
	End Property

	Friend ReadOnly Property NegControlName() As String
		Get
			Return _negControlName
		End Get
	End Property

	Friend ReadOnly Property NegativeColor() As Color
		Get
			Return _negativeColor
		End Get
	End Property

#End Region 'Property

#Region "Public functions"
	Friend Sub AddCurveComponent(ByVal curve As AFCCurveItem)
		' Only included cycles of control samples feed the control fit; every other curve is
		' treated as a data point.
		If curve.IsControlSample And curve.CycleIncluded Then
			Dim controlCurve As ControlCurve
			If _controlCurvesTable.ContainsKey(curve.SampleName) Then
				controlCurve = _controlCurvesTable(curve.SampleName)
			Else
				controlCurve = New ControlCurve(curve.SampleName)
				_controlCurvesTable.Add(curve.SampleName, controlCurve)
			End If
			controlCurve.AddControlCurveComponent(curve)
		Else
			_dataCurves.Add(curve)
		End If

		' The range covers every added curve, control or not, and later bounds both the
		' valid-cycle scan and the drawn curves.
		_firstCycle = System.Math.Min(_firstCycle, curve.Cycle)
		_lastCycle = System.Math.Max(_lastCycle, curve.Cycle)
	End Sub

	''' <param name="posControlName">The name of positive control</param>
	''' <param name="negControlName">The name of negative control. It is null if the negative control is removed.</param>
	Friend Function Fit(ByVal posControlName As String, ByVal negControlName As String, ByVal response0WhenNoNegControlIsSelected As Single, ByVal model As Model, ByRef message As MessageItem) As Boolean
		Dim posControlCurve As ControlCurve = Nothing
		Dim negControlCurve As ControlCurve = Nothing
		Dim loopMsg As New MessageItem()

		' Cleared first so that any early Return leaves the item marked invalid.
		_validAdjustment = False
		_posControlName = posControlName
		_negControlName = negControlName
		_response0WhenNoNegControlIsSelected = response0WhenNoNegControlIsSelected

		If _controlCurvesTable.ContainsKey(_posControlName) Then
			' Resets the fitting status so that a result from an earlier Fit call is not reused.
			_controlCurvesTable(_posControlName).CurveFittingStatus = FittingStatus.Undefined
		Else
			If _posControlName = _EMPTY_TEXT Then
				message.AppendMessage("No Positive control is selected")
				Return False
			Else
				message.AppendMessage("Positive control: " & _posControlName & " is not available for curve " & _fileCurveKey.CurveName & " File " & _fileCurveKey.Filenumber.ToString(CultureInfo.CurrentCulture))
				Return False
			End If
		End If
		' A null or empty negative name means no negative control; the substitute zero level is
		' used instead.
		If (Not String.IsNullOrEmpty(_negControlName)) Then
			If _controlCurvesTable.ContainsKey(_negControlName) Then
				_controlCurvesTable(_negControlName).CurveFittingStatus = FittingStatus.Undefined
			Else
				message.AppendMessage("Negative control: " & _negControlName & " is not available for curve " & _fileCurveKey.CurveName & " File " & _fileCurveKey.Filenumber.ToString(CultureInfo.CurrentCulture))
				Return False
			End If
		End If

		If String.IsNullOrEmpty(_posControlName) Then
			message.AppendMessage("No positive control name")
			Return False
		Else

			If _controlCurvesTable.ContainsKey(_posControlName) Then
				posControlCurve = _controlCurvesTable(_posControlName)
			Else
				message.AppendMessage("Positive control name '" & _posControlName & "' is not available in the result file")
				Return False
			End If

			If Not String.IsNullOrEmpty(_negControlName) Then
				If _controlCurvesTable.ContainsKey(_negControlName) Then
					negControlCurve = _controlCurvesTable(_negControlName)
				Else
					message.AppendMessage("Negative control name '" & _negControlName & "' is not available in the result file")
					Return False
				End If
			End If
			If negControlCurve IsNot Nothing Then
				If _posControlName.Equals(_negControlName) Then
					message.AppendMessage("Positive and negative controls identical")
					Return False
				End If
			End If

			If posControlCurve Is Nothing Then
				message.AppendMessage("No positive control available")
				Return False
			End If

			' A failed fit only gets a prefix here; its text still lands in message, which later
			' makes the result invalid.
			If (Not posControlCurve.Fit(model, loopMsg)) Then
				loopMsg.InsertMessage("Positive control: ")
			End If
			message.AppendMessage(loopMsg.Message)
			' A fresh MessageItem keeps the positive control text from being repeated under the
			' negative prefix.
			loopMsg = New MessageItem()

			If negControlCurve IsNot Nothing Then
				If (Not negControlCurve.Fit(model, loopMsg)) Then
					loopMsg.InsertMessage("Negative control: ")
				End If
			End If
			message.AppendMessage(loopMsg.Message)

			VerifyControlCurves(message)
			' Validity depends only on message being empty, so text the caller already put in
			' message also makes the adjustment invalid.
			If String.IsNullOrEmpty(message.Message) Then
				_validAdjustment = True
			End If

			Return _validAdjustment
		End If
	End Function

	''' <summary>
	''' Updates the original chart with all original curves on it. If curveNamesInLegend collection is not Nothing, curves in the collection are no longer shown in legend and duplicated legend text are avoided by hiding curves with duplicated keys. 
	''' </summary>
	''' <param name="toolTipOriginalTable">The table to be updated</param>
	''' <param name="positiveColor">The color of the positive control</param>
	''' <param name="curveNamesInLegend">The collection contains name(string) of curves that have already been added to legends</param>
	Friend Sub UpdateOriginalChart(ByVal originalChart As AxBchart, ByVal toolTipOriginalTable As Dictionary(Of Integer, String), ByVal positiveColor As Color, Optional ByVal curveNamesInLegend As HashSet(Of String) = Nothing)
		' With a legend set, each positive control name gets one legend entry across all items;
		' later curves with the same name are hidden from the legend.
		Dim updateLegend As Boolean = curveNamesInLegend IsNot Nothing
		For Each controlCurve As ControlCurve In _controlCurvesTable.Values
			If controlCurve.CurveName = _posControlName Then
				Dim crvID As Integer = controlCurve.DrawOriginalCurve(originalChart, _POSITIVE_LEGEND_TEXT, positiveColor, _firstCycle, _lastCycle, True, toolTipOriginalTable) 'make it visible
				If updateLegend Then
					' The legend name comes from the first component curve, so the control curve
					' must hold at least one component.
					Dim name As String = controlCurve.Curves(0).CurveName
					If curveNamesInLegend.Contains(name) Then
						BChart5.cCrvShowInLegend(originalChart.lChart, crvID, 0)
					Else
						BChart5.cCrvSetName(originalChart.lChart, crvID, name)
						curveNamesInLegend.Add(name)
					End If
				End If
			ElseIf controlCurve.CurveName = _negControlName Then
				' Negative and other control curves are drawn without touching curveNamesInLegend.
				controlCurve.DrawOriginalCurve(originalChart, _NEGATIVE_LEGEND_TEXT, _negativeColor, _firstCycle, _lastCycle, True, toolTipOriginalTable)
			Else
				controlCurve.DrawOriginalCurve(originalChart, "", _sampleColor, _firstCycle, _lastCycle, False, Nothing)
			End If
		Next

		PlotSampleCurves(originalChart, False)
	End Sub

	Friend Function UpdateAdjustedChart(ByVal adjustedChart As AxBchart, ByVal toolTipAdjustedTable As Dictionary(Of Integer, String), ByVal positiveColor As Color) As Boolean
		' Nothing is drawn unless the last Fit succeeded.
		If _validAdjustment Then
			Dim isNegativeCurveDrawn As Boolean
			For Each controlCurve As ControlCurve In _controlCurvesTable.Values
				If controlCurve.CurveName = _posControlName Then
					' The positive control is drawn at target level 100, the negative at 0, and
					' other controls with -1.
					controlCurve.DrawAdjustedCurve(adjustedChart, _POSITIVE_LEGEND_TEXT, 100, positiveColor, _firstCycle, _lastCycle, True, toolTipAdjustedTable)
				ElseIf controlCurve.CurveName = _negControlName Then
					controlCurve.DrawAdjustedCurve(adjustedChart, _NEGATIVE_LEGEND_TEXT, 0, _negativeColor, _firstCycle, _lastCycle, True, toolTipAdjustedTable)
					isNegativeCurveDrawn = True
				Else
					controlCurve.DrawAdjustedCurve(adjustedChart, "", -1, _sampleColor, _firstCycle, _lastCycle, False, Nothing)
				End If
			Next
			' Without a negative control curve, a flat line at 0 marks the negative level.
			If Not isNegativeCurveDrawn Then
				DrawLine(adjustedChart, 0, _negativeColor, toolTipAdjustedTable)
			End If

			PlotSampleCurves(adjustedChart, True)
			Return True
		End If
		Return False
	End Function

	''' <param name="originalValue">the original value</param>
	Friend Function GetAdjustedValue(ByVal originalValue As Single, ByVal xValue As Single) As Single
		Dim negControlCurve As ControlCurve = Nothing
		Dim posControlCurve As ControlCurve = _controlCurvesTable(_posControlName)
		If (Not String.IsNullOrEmpty(_negControlName)) Then
			negControlCurve = _controlCurvesTable(_negControlName)
		End If

		Dim negControlValue As Single
		If (negControlCurve Is Nothing) Then
			' Without a negative curve the fixed substitute level is used at every x.
			negControlValue = _response0WhenNoNegControlIsSelected
		Else
			negControlValue = negControlCurve.GetResponseAt(xValue)
		End If
		Dim posControlValue As Single = posControlCurve.GetResponseAt(xValue)
		Dim diffResponse As Single = posControlValue - negControlValue
		' Equal control responses would divide by zero, so this case throws instead.
		If (diffResponse = 0) Then
			Throw New Solrato.ExceptionManagement.SolratoException("positive control curve value is equal negative control curve value")
		End If
		Return 100 * (originalValue - negControlValue) / (posControlValue - negControlValue)
	End Function

	''' <summary>
	''' Every data curve and every control component gets either an adjusted value or NaN with Valid
	''' False. NaN points are later skipped when plotting.
	''' </summary>
	Friend Sub LoadAdjustmentResults()
		For Each curve As AFCCurveItem In _dataCurves
			' AndAlso matters here: _validCycles stays Nothing until Fit reaches verification, and
			' the flag is only True after that.
			If _validAdjustment AndAlso _validCycles.Contains(curve.Cycle) Then
				curve.LoadAdjustedValue(GetAdjustedValue(curve.ResponseOriginal, curve.Cycle))
				curve.Valid = True
			Else
				curve.LoadAdjustedValue(Single.NaN)
				curve.Valid = False
			End If
		Next

		For Each controlCurve As ControlCurve In _controlCurvesTable.Values
			For Each curve As AFCCurveItem In controlCurve.Curves
				If _validAdjustment AndAlso _validCycles.Contains(curve.Cycle) Then
					curve.LoadAdjustedValue(GetAdjustedValue(curve.ResponseOriginal, curve.Cycle))
					curve.Valid = True
				Else
					curve.LoadAdjustedValue(Single.NaN)
					curve.Valid = False
				End If
			Next
		Next
	End Sub

	''' <summary>
	''' Returns Nothing when no positive name is set or the name is not in the table; TryGetValue
	''' avoids a lookup exception.
	''' </summary>
	Friend Function GetPositiveControlExpression() As ExpressionBase
		If String.IsNullOrEmpty(_posControlName) Then
			Return Nothing
		End If
		Dim posControlCurve As ControlCurve = Nothing
		If Not _controlCurvesTable.TryGetValue(_posControlName, posControlCurve) Then
			Return Nothing
		End If
		Return posControlCurve.Expression
	End Function

	''' <summary>
	''' Same pattern for the negative control; Nothing also covers the case with no negative
	''' control.
	''' </summary>
	Friend Function GetNegativeControlExpression() As ExpressionBase
		If String.IsNullOrEmpty(_negControlName) Then
			Return Nothing
		End If
		Dim negControlCurve As ControlCurve = Nothing
		If Not _controlCurvesTable.TryGetValue(_negControlName, negControlCurve) Then
			Return Nothing
		End If
		Return negControlCurve.Expression
	End Function

#End Region 'Public functions

#Region "Private Function"
	''' <summary>
	''' Keeps the cycles in the first to last range where the positive response is above the
	''' negative level. An empty result adds a message, which makes Fit fail.
	''' </summary>
	Private Sub VerifyControlCurves(ByRef message As MessageItem)
		Dim posControlCurve As ControlCurve
		Dim negControlCurve As ControlCurve = Nothing

		' Replaced on each call so that cycles from a previous fit are dropped.
		_validCycles = New ArrayList()

		posControlCurve = _controlCurvesTable(_posControlName)
		If Not String.IsNullOrEmpty(_negControlName) Then
			negControlCurve = _controlCurvesTable(_negControlName)
		End If

		If posControlCurve Is Nothing Then
			message.AppendMessage("Positive control curve is missing")
			Return
		End If

		If negControlCurve Is Nothing Then
			' If the positive fit is not valid, no cycles are collected and nothing is added to
			' message here.
			If (posControlCurve.CurveFittingStatus = FittingStatus.vaild) Then
				Dim cycleIdx As Integer
				For cycleIdx = _firstCycle To _lastCycle
					Try
						' Example: substitute level 50 and a positive response of 40 at cycle 3,
						' so cycle 3 is left out.
						If posControlCurve.GetResponseAt(cycleIdx) > _response0WhenNoNegControlIsSelected Then
							_validCycles.Add(cycleIdx)
						End If
					Catch ex As Exception
						' The first evaluation error stops the scan and adds its text, which
						' invalidates the whole adjustment.
						message.AppendMessage(ex.Message)
						Return
					End Try
				Next
				If _validCycles.Count = 0 Then
					message.AppendMessage("Positive Control, " & _fileCurveKey.CurveName & " File " & _fileCurveKey.Filenumber.ToString(CultureInfo.InvariantCulture) & ": The curve is below the zero level")
				End If
			End If
		ElseIf (posControlCurve.CurveFittingStatus = FittingStatus.vaild) AndAlso (negControlCurve.CurveFittingStatus = FittingStatus.vaild) Then
			Dim cyclNr As Integer
			For cyclNr = _firstCycle To _lastCycle
				Try
					' This function is valid for all cycles that are ok in both curves
					If posControlCurve.GetResponseAt(cyclNr) > negControlCurve.GetResponseAt(cyclNr) Then
						_validCycles.Add(cyclNr)
					End If
				Catch ex As Exception
					message.AppendMessage(ex.Message)
					Return
				End Try
			Next
			If _validCycles.Count = 0 Then
				message.AppendMessage("Positive Control, " & _fileCurveKey.CurveName & " File " & _fileCurveKey.Filenumber.ToString(CultureInfo.InvariantCulture) & ": The curve is below the negative control")
			End If
		End If
	End Sub

	Private Sub DrawLine(ByVal chart As AxBchart, ByVal yValue As Single, ByVal color As System.Drawing.Color, ByVal toolTipAdjustedTable As Dictionary(Of Integer, String))
		Dim ctrlID As Integer = chart.lChart
		Dim visible As Integer
		Dim curveLegend As String
		Dim curveExpression As String
		curveLegend = ""
		' Builds a constant expression such as 0.0*x+0|x; invariant culture keeps the decimal
		' point a dot whatever the user locale.
		curveExpression = "0.0*x+" + yValue.ToString(NumberFormatInfo.InvariantInfo) + "|x"
		' The return value is the new curve ID, and a negative value is an error code, hence the
		' throw.
		visible = BChart5.cCrvExprCreate(ctrlID, curveLegend, curveExpression, _firstCycle, _lastCycle, CInt(BchartLib.RefType.RTYPE_INDEX), CInt(BchartLib.XUnitType.XUT_SEK), RGB(color.R, color.G, color.B))
		If visible < 0 Then
			Throw New BChartException("cCrvExprCreate", visible)
		End If
		' The tooltip text depends on the chart control name.
		If chart.Name = "_originalChart" Then
			toolTipAdjustedTable.Add(visible, "Negative Control = 0")
		Else
			toolTipAdjustedTable.Add(visible, _NEGATIVE_LEGEND_TEXT)
		End If
	End Sub

	''' <summary>
	''' Draws only data curves with included cycles; ControlCurve draws its own components.
	''' </summary>
	Private Sub PlotSampleCurves(ByVal chart As AxBchart, ByVal adjustedValues As Boolean)
		For Each curveItem As AFCCurveItem In _dataCurves
			If curveItem.CycleIncluded Then
				If adjustedValues Then
					AddPointToChart(chart, curveItem.PlotPointAdjusted)
				Else
					AddPointToChart(chart, curveItem.PlotPointOriginal)
				End If
			End If
		Next
	End Sub

	Private Shared Sub AddPointToChart(ByVal chart As AxBchart, ByVal point As BchartLib.IbcPointItem)
		' Skips NaN and infinite values, such as the NaN that LoadAdjustmentResults stores for
		' cycles outside the valid set.
		If Double.IsInfinity(point.y) OrElse Double.IsNaN(point.y) Then Return ' only if point ok
		Dim visible As Integer = BChart5.cPointAdd(chart.lChart, point)
		' A negative return from cPointAdd is turned into a BChartException carrying the call name
		' and code.
		If visible < 0 Then
			Throw New BChartException("cPointAdd", visible)
		End If
	End Sub
#End Region

End Class
