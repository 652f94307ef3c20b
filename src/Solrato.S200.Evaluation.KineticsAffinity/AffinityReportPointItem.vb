' Computes one report-point response for a kinetic curve over a time window centred on a given
' time, and draws that point on a chart as three markers. The first constructor counts the usable
' points in the window, then copies the window's data into native handles and passes them to
' cuCalcReportPt. The second constructor only stores a response that is already known, with no
' curve. DisplayRpt and GetTriPlotValues read the stored curve, time and window, so only items
' built by the first constructor get markers.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Data.DataManagementBase
Imports Solrato.ApplicationLog
Imports Solrato.ExceptionManagement
Imports Solrato.Utilities
Imports Solrato.S200.SharedModules

Friend Class AffinityReportPointItem
	Private _curve As KinCurveItem
	Private _time As Double
	Private _window As Double
	Private _response As Double
	Private _valid As Boolean

	Private Const OID_RPOINT As Integer = 11

	'
	' Calculate response for individual curve
	'
	Friend Sub New(ByVal curve As KinCurveItem, ByVal time As Double, ByVal window As Integer)
		_curve = curve
		_time = time
		_window = window
		' _valid stays False on every early exit: a failed point lookup, an empty window, or fewer
		' than 3 extracted points.
		_valid = False

		Dim CuError As Integer
		Dim ndx As Integer
		Dim dValue As Double
		Dim uValue As Double
		Dim NoOfPts As Integer
		Dim iSkip As Integer
		Dim iSkip2 As Integer
		Dim X As Double
		Dim Y As Double
		Dim toY As Double
		Dim fromX As Double

		Try
			curve.GetPointFromX(_time - (_window / 2), ndx, 0, 0)
		Catch ex As BDataException
			Return
		End Try
		' Steps back one point, unless already at the first, so the scan starts at or before the
		' window's left edge.
		If ndx <> 0 Then
			ndx -= 1
		End If
		' Counts the points with non-bad y values whose x lies in the window. For example, with
		' time 100 and window 10, x from 95 to 105 counts. A BDataException from GetPoint ends
		' construction with the item invalid.
		Do
			Try
				curve.GetPoint(ndx, dValue, uValue)
			Catch ex As BDataException
				Return
			End Try
			If dValue > (_time + (_window / 2)) Then Exit Do
			If dValue >= (_time - (_window / 2)) AndAlso Bdata2.dIsBadDbl(uValue) = 0 Then
				NoOfPts += 1
			End If
			ndx += 1
		Loop

		If NoOfPts <> 0 Then
			Dim hhDtx As Handle = Nothing
			Dim hhDty As Handle = Nothing
			' fromX and X receive the x and y of the point found for the left edge. Y and toY
			' receive the x and y of the point found for the right edge.
			curve.GetPointFromX(_time - (_window / 2), iSkip, fromX, X)
			curve.GetPointFromX(_time + (_window / 2), iSkip2, Y, toY)
			' The 0.00001 offsets keep the range just inside the two edge points' x values, so
			' both edge points are left out of the extraction.
			curve.GetDoubleArrays(True, fromX + 0.00001, Y - 0.00001, hhDtx, hhDty)
			Try
				' Exit Sub still runs the Finally block, so both handles are freed.
				If hhDtx.NoPoints < 3 Then
					Exit Sub
				End If
				Dim dR, dC, dW As Double
				' Only _response is kept; dR, dC and dW are discarded.
				CuError = Solrato1.cuCalcReportPt(hhDtx.NoPoints, hhDtx.Handle, hhDty.Handle, _response, dR, dC, dW)
				If CuError <> 0 Then
					' The Finally block frees both handles before this exception leaves the
					' constructor.
					Throw New Exception("cuCalcReportPt returned CUE=" & CuError)
				End If
			Finally
				hhDtx.Free()
				hhDty.Free()
			End Try
			_valid = True
		End If
	End Sub

	Friend Sub New(ByVal isValid As Boolean, ByVal response As Double)
		_curve = Nothing
		_time = Double.NaN
		_window = Double.NaN
		_response = response
		_valid = isValid
	End Sub

	Friend ReadOnly Property Valid() As Boolean
		Get
			Return _valid
		End Get
	End Property

	Friend ReadOnly Property Response() As Double
		Get
			Return _response
		End Get
	End Property

	Friend ReadOnly Property Time() As Double
		Get
			Return _time
		End Get
	End Property

	''' <summary>
	''' Snaps the centre to the curve point nearest _time, then places the left and right markers
	''' half a window from that snapped x. If any lookup fails, that marker falls back to (time,
	''' _response).
	''' </summary>
	Private Function GetTriPlotValues() As ThreePointPlotValues
		Dim retValue As ThreePointPlotValues
		Dim ndx As Integer

		' find the nearest point in the curve to the timepoint given in case there was missing data (25892)
		' e.g. prevous version, we would not be able to show the reference point chart
		Dim time As Double = _time
		Try
			_curve.GetPointFromX(time, ndx, retValue.x, retValue.y)
		Catch ex As BDataException
			retValue.x = time
			retValue.y = _response
		End Try
		time = retValue.x

		Try
			Dim newTime As Double = time - (_window / 2)
			_curve.GetPointFromX(newTime, ndx, retValue.xLeft, retValue.yLeft)
		Catch ex As BDataException
			retValue.xLeft = time
			retValue.yLeft = _response
		End Try

		Try
			Dim newTime As Double = time + (_window / 2)
			_curve.GetPointFromX(newTime, ndx, retValue.xRight, retValue.yRight)
		Catch ex As BDataException
			retValue.xRight = time
			retValue.yRight = _response
		End Try

		Return retValue
	End Function

	Friend Sub DisplayRpt(ByVal chart As KinChartControl)
		Dim chartId As Integer = chart.ChartId
		Dim crvIdx As Integer = cCrvCreate(chartId, "RPoint", -1, 0, PS_SOLID, 0, 0)
		Dim dlgStatus As Integer = cCrvSetAllowExport(chart.ChartId, crvIdx, 0)
		' The chart curve is created in any case, but markers are added only if creation and
		' export setup succeed and a curve is present.
		If crvIdx >= 0 AndAlso dlgStatus >= 0 AndAlso _curve IsNot Nothing Then
			dlgStatus = cCrvSetMarker(chart.ChartId, crvIdx, BCMS_3PT_RPOINT, 20, 0)
			dlgStatus = cGrpAssign(chart.ChartId, 1, crvIdx, 0, OID_RPOINT)
			dlgStatus = cCrvEnable(chart.ChartId, crvIdx, 0)
			dlgStatus = cCrvShowInLegend(chart.ChartId, crvIdx, 0)

			Dim plotValues As ThreePointPlotValues = GetTriPlotValues()

			'Draw a triangle around _value to help visualize the point
			' left marker
			dlgStatus = cCrvXYAdd(chart.ChartId, crvIdx, plotValues.xLeft, plotValues.yLeft)
			' center marker 
			dlgStatus = cCrvXYAdd(chart.ChartId, crvIdx, plotValues.x, plotValues.y)
			' right marker
			dlgStatus = cCrvXYAdd(chart.ChartId, crvIdx, plotValues.xRight, plotValues.yRight)
		End If
	End Sub
End Class
