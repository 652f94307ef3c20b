Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports BDataLib
Imports Solrato1

''' <summary>
''' A named point on a curve at Time, covering Window centred on it. Values are filled by
''' CalculateReportPoint. Until then the structure is zeroed, IsValid is False and the value
''' properties throw.
''' </summary>
Public MustInherit Class ReportPointItemBase
    Implements IComparable, IDisposable
#Region " Member variables "

    Protected _curve As CurveItemBase
    Protected _name As String
    Protected _isBaseline As Boolean
    Protected _window As Double
    Protected _time As Double
    Protected _calculatedData As CalculatedReportPointData

#End Region

#Region " Constructor "

    Protected Sub New()

    End Sub

    Protected Sub New(ByVal curve As CurveItemBase)
        _curve = curve
    End Sub

    ' This constructor is used internally if a new report point is added via the UI.
    Protected Sub New(ByVal name As String, ByVal time As Double, ByVal window As Double, ByVal baseline As Boolean, ByVal curve As CurveItemBase)

        _name = name
        _time = time
        _window = window
        _isBaseline = baseline
        _curve = curve

    End Sub

#End Region

#Region " Public methods "

    Public Function GetSaveStream() As String

        ' Return a string containing all data to be saved for the report point.
        ' The entries are tab delimited, so they can be saved in the first instance in a tp
        ' file. The same data are literal used within the save stream in DataManagament_V20
        ' which after conversion to base64 ist stored in the dataset file. This avoids
        ' duplicating the save code.

        Dim sb As New Text.StringBuilder

        ' Fields are time, window, baseline flag and name, separated by tabs. For example,
        ' time 12.5, window 5, baseline, name Inject gives "12.5<tab>5<tab>-1<tab>Inject".
        ' "G10" keeps ten significant digits, so more precise values are rounded on saving.
        ' The invariant culture keeps the decimal point independent of the locale.
        sb.Append(_time.ToString("G10", Globalization.NumberFormatInfo.InvariantInfo))
        sb.Append(ControlChars.Tab)
        sb.Append(_window.ToString("G10", Globalization.NumberFormatInfo.InvariantInfo))
        sb.Append(ControlChars.Tab)
        ' "-1" is the VB value of True. ParseSaveStream reads anything but "0" as a baseline.
        sb.Append(CStr(IIf(_isBaseline, "-1", "0")))
        sb.Append(ControlChars.Tab)
        ' The name is trimmed and must not contain a tab, or ParseSaveStream cuts it at that
        ' tab.
        sb.Append(_name.Trim)

        Return (sb.ToString)

    End Function

    ''' <summary>
    ''' Reverse of GetSaveStream. The stream needs at least three tabs. With fewer, Substring
    ''' gets a negative length and throws ArgumentOutOfRangeException. Double.Parse throws
    ''' FormatException on a non-numeric field.
    ''' </summary>
    Protected Sub ParseSaveStream(ByVal stream As String)

        ' given are the values tp file identification information.
        ' The entries are tab delimited

        Dim firstIndex As Integer = 0

        Dim separatorIndex As Integer = stream.IndexOf(ControlChars.Tab)
        _time = Double.Parse(stream.Substring(firstIndex, separatorIndex - firstIndex), Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo)

        firstIndex = separatorIndex + 1
        separatorIndex = stream.IndexOf(ControlChars.Tab, firstIndex)
        _window = Double.Parse(stream.Substring(firstIndex, separatorIndex - firstIndex), Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo)

        firstIndex = separatorIndex + 1
        separatorIndex = stream.IndexOf(ControlChars.Tab, firstIndex)
        _isBaseline = (stream.Substring(firstIndex, separatorIndex - firstIndex) <> "0")

        firstIndex = separatorIndex + 1
        separatorIndex = stream.IndexOf(ControlChars.Tab, firstIndex)
        ' Anything after a fourth tab is ignored.
        If separatorIndex < 0 Then
            _name = stream.Substring(firstIndex)
        Else
            _name = stream.Substring(firstIndex, separatorIndex - firstIndex)
        End If

    End Sub

    ''' <summary>
    ''' These setters do not recalculate. A changed time also does not resort a collection the
    ''' point is already in, because only Add sorts.
    ''' </summary>
    Protected Friend Overridable Sub SetName(ByVal newName As String)
        _name = newName
    End Sub

    Protected Friend Overridable Sub SetTime(ByVal newTime As Double)
        _time = newTime
    End Sub

    Protected Friend Overridable Sub SetWindow(ByVal newWindow As Double)
        _window = newWindow
    End Sub

    Protected Friend Overridable Sub SetBaseline(ByVal newBaselineValue As Boolean)
        _isBaseline = newBaselineValue
    End Sub

#End Region

#Region " Public properties "

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Window() As Double
        Get
            Return _window
        End Get
    End Property

    Public ReadOnly Property Time() As Double
        Get
            Return _time
        End Get
    End Property

    Public ReadOnly Property IsBaseline() As Boolean
        Get
            Return _isBaseline
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _calculatedData.isReportPointValid
        End Get
    End Property

    Public ReadOnly Property AbsoluteResponse() As Double
        Get
            If Me.IsValid Then
                Return _calculatedData.absoluteResponse
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property RelativeResponse() As Double
        Get
            ' Both the point and its relative response must be valid. A relative response
            ' exists only when a baseline was passed to CalculateReportPoint.
            If IsRelativeResponseValid And Me.IsValid Then
                Return _calculatedData.relativeResponse
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property IsRelativeResponseValid() As Boolean
        Get
            Return _calculatedData.isRelativeResponseValid
        End Get
    End Property

    Public ReadOnly Property SD() As Double
        Get
            If Me.IsValid Then
                Return _calculatedData.standardDeviation
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property LRSD() As Double
        Get
            If Me.IsValid Then
                Return _calculatedData.linearRegressionStandardDeviation
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property Slope() As Double
        Get
            If Me.IsValid Then
                Return _calculatedData.slope
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property SignalQuality() As Boolean
        Get
            If Me.IsValid Then
                Return _calculatedData.signalQuality
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property Min() As Double
        Get
            If Me.IsValid Then
                Return _calculatedData.min
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property Max() As Double
        Get
            If Me.IsValid Then
                Return _calculatedData.max
            Else
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ReportPointValueNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property Curve() As CurveItemBase
        Get
            Return _curve
        End Get
    End Property

    Public Function GetTriPlotValues() As ThreePointPlotValues

        ' Stays at default zeros when the point is invalid.
        Dim tripoints As ThreePointPlotValues

        If Not Me.IsValid Then
            ' Return an empty ThreePointPlotValues structure
            Return tripoints
        End If

        Dim xValue As Double, xValueLeft As Double, xValueRight As Double

        xValue = _time

        ' If the curve cannot resolve an x value, the point falls back to the report time and
        ' the absolute response.
        Try
            _curve.BDataCurve.GetPointFromX(xValue, tripoints.x, tripoints.y)
        Catch ex As BDataException
            tripoints.x = xValue
            tripoints.y = _calculatedData.absoluteResponse
        End Try

        ' Left and right are centred on the returned x, not on _time. For example, x 12.48
        ' with window 5 looks up 9.98 and 14.98.
        xValue = tripoints.x

        Try
            xValueLeft = xValue - _window / 2
            _curve.BDataCurve.GetPointFromX(xValueLeft, tripoints.xLeft, tripoints.yLeft)
        Catch ex As BDataException
            ' Falls back to the centre x, not xValueLeft, so a failed side collapses onto the
            ' centre point.
            tripoints.xLeft = xValue
            tripoints.yLeft = _calculatedData.absoluteResponse
        End Try

        Try
            xValueRight = xValue + _window / 2
            _curve.BDataCurve.GetPointFromX(xValueRight, tripoints.xRight, tripoints.yRight)
        Catch ex As BDataException
            tripoints.xRight = xValue
            tripoints.yRight = _calculatedData.absoluteResponse
        End Try

        Return tripoints

    End Function

#End Region

#Region " IComparable "

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        Dim other As ReportPointItemBase = DirectCast(obj, ReportPointItemBase)

        ' At equal times a baseline point sorts before a non-baseline one. Points alike in
        ' both time and baseline flag compare as equal.
        If Me.Time = other.Time Then
            If Me.IsBaseline = other.IsBaseline Then Return 0
            If Me.IsBaseline Then Return -1 Else Return 1
        Else
            Return Me.Time.CompareTo(other.Time)
        End If

    End Function

#End Region

#Region " Internal methods "

    Protected Friend Overridable Function CalculateReportPoint(ByVal isBaselineDefined As Boolean, ByVal baselineAbsoluteRepsonse As Double) As Boolean

        ' If isBaselineDefined is True, the relative response is calculated in addition using
        ' baselineAbsoluteRepsonse.
        ' Returns True, if the report point could be calculated (time and window value ok)
        ' else False.

        Dim calcSucceed As Boolean
        Dim result As Integer

        Dim xData As Handle, yData As Handle
        Dim xDataTemp As Double, xDataTempEnd As Double, yDataTemp As Double

        ' check if the report points position is in range
        calcSucceed = False

        ' First re-initializing the structure
        _calculatedData.isRelativeResponseValid = False
        _calculatedData.isReportPointValid = False

        Dim intTime As Integer, intWindow As Integer

        ' do the calculations in integer values to avoid problems with not exactly equality
        intTime = CInt(_time * 1000)
        intWindow = CInt(_window * 1000)

        Try
            ' The right window edge must not pass the curve end. For example, XMax 100 fails a
            ' point at 99 with window 5, since 99000 + 2500 > 100000. The data stay invalid
            ' and False is returned.
            If _curve.BDataCurve.XMax * 1000 < (intTime + intWindow / 2) Then
                calcSucceed = False
                GoTo ExitTry
            End If
        Catch ex As BDataException
            _calculatedData.isReportPointValid = False
            ' A BDataException while reading XMax returns True with the point still invalid,
            ' unlike the other early exits.
            calcSucceed = True
            GoTo ExitTry
        End Try

        ' The absolute response will also be calculated for report point with a windows
        ' smaller than the minimum window (absolute response = 0)

        Try
            ' Get the absolute response directly.
            _curve.BDataCurve.GetPointFromX(intTime / 1000, xDataTemp, _calculatedData.absoluteResponse)
        Catch ex As Exception
            calcSucceed = False
            GoTo ExitTry
        End Try

        ' Correct the time value of the report point.
        _time = xDataTemp
        ' _time is moved to the x of the curve point returned, so later calculations and the
        ' saved stream use that value.
        intTime = CInt(xDataTemp * 1000)

        If _window <> 0 Then

            ' Need to get the values to calculate the other values like SD and LRSD of the report point.
            _curve.BDataCurve.GetPointFromX((intTime - intWindow / 2) / 1000, xDataTemp, yDataTemp)
            _curve.BDataCurve.GetPointFromX((intTime + intWindow / 2) / 1000, xDataTempEnd, yDataTemp)
            ' The array range is taken 0.00001 inside the edge x values returned above.
            _curve.BDataCurve.GetArrays(BDataCurveDataType.Doubles, True, xDataTemp + 0.00001, xDataTempEnd - 0.00001, xData, yData)

            ' cuCalcReportPt is only called with at least three points. With fewer, the window
            ' is set to 0 and the zero-window branch below computes the point. _window stays 0
            ' and is saved that way.
            If xData.NoPoints >= 3 Then

                ' It writes absoluteResponse, slope, SD and LRSD. Only a return of 0 marks the
                ' point valid.
                result = Solrato1.cuCalcReportPt(xData.NoPoints, xData.Handle, yData.Handle, _calculatedData.absoluteResponse, _calculatedData.slope, _calculatedData.standardDeviation, _calculatedData.linearRegressionStandardDeviation)

                If result = 0 Then
                    _calculatedData.isReportPointValid = True
                    If isBaselineDefined Then
                        _calculatedData.relativeResponse = _calculatedData.absoluteResponse - baselineAbsoluteRepsonse
                        _calculatedData.isRelativeResponseValid = True
                    End If
                Else
                    _calculatedData.isReportPointValid = False
                End If

                ' Min and max are read even when cuCalcReportPt failed, and calcSucceed is
                ' True in both cases.
                _curve.BDataCurve.GetLocalMinMax(xDataTemp + 0.00001, xDataTempEnd - 0.00001, _calculatedData.min, _calculatedData.max)

                calcSucceed = True

            Else

                ' The report point has less than 3 points within the window set it to a window of zero.
                _window = 0

            End If

            xData.Free()
            yData.Free()

        End If

        ' Calculate the signal quality value.
        _calculatedData.signalQuality = Not IsBadData(_time - _window / 2, _time + _window / 2)

        ' The signal quality above uses the possibly zeroed window, so a collapsed window
        ' checks a single x. With window 0 the point is always valid, and min and max equal
        ' the absolute response.
        If _window = 0 Then
            ' Use the absolute response values for min and max.
            _calculatedData.isReportPointValid = True
            If isBaselineDefined Then
                _calculatedData.relativeResponse = _calculatedData.absoluteResponse - baselineAbsoluteRepsonse
                _calculatedData.isRelativeResponseValid = True
            End If
            _calculatedData.min = _calculatedData.absoluteResponse
            _calculatedData.max = _calculatedData.absoluteResponse
            calcSucceed = True
        End If

ExitTry:
        Return (calcSucceed)

    End Function

    ''' <summary>
    ''' Markers are read by index from 0 until the call returns nonzero. Both scans stop at the
    ''' first marker past their limit, so they rely on markers being in increasing x order.
    ''' </summary>
    Private Function IsBadData(ByVal startXValue As Double, ByVal endXValue As Double) As Boolean

        ' Returns True, if the QualityMarkerType of the largest index marker smaller than the startXValue is TRUE, and no
        ' other quality marker lays between the startXValue and the endXValue markers.
        ' Returns also True, if at least one quality marker, with a quality type of true, lays between the startXValue and the endXValue value.
        ' Return Nothing if no quality marker type true lay between the startXValue and the endXValue and the
        ' quality marker marking the startXValue has the quality type false.
        ' Always returns false for non segmented curves.

        If _curve.BDataCurve.CurveType <> BDataCurveType.Segmented Then Return False

        Dim result As Integer
        Dim index As Integer, index_startMarker As Integer, startQualityType As Integer
        Dim q_startMarker As Integer, q_endMarker As Integer
        Dim xValue As Double

        index_startMarker = 0
        result = Bdata2.dCrvSGetQualityMarker(_curve.BDataCurve.BDataCurveHandle, index_startMarker, xValue, q_startMarker)

        ' No marker at index 0 means the curve has no markers, so the range counts as good.
        If result <> 0 Then Return False

        startQualityType = q_startMarker

        ' Check for another quality markers before the start marker.
        index = 0
        Do
            index += 1
            result = Bdata2.dCrvSGetQualityMarker(_curve.BDataCurve.BDataCurveHandle, index, xValue, q_startMarker)
            If result = 0 Then
                ' A marker exactly at startXValue counts as in force at the start.
                If xValue <= startXValue Then
                    index_startMarker = index
                    startQualityType = q_startMarker
                ElseIf xValue > startXValue Then
                    Exit Do
                End If
            End If
        Loop Until result <> 0

        ' A zero-width or reversed range takes the quality of the marker in force at
        ' startXValue.
        If startXValue >= endXValue Then
            Return CBool(IIf(startQualityType <> 0, True, False))
        End If

        ' StartXValue and endXValue are different at this point

        ' If the quality type of the qualityMarker lower than the startXValue is true
        ' the whole range is thus bad.
        If startQualityType <> 0 Then
            Return True
        End If

        ' At this point, the quality type of the largest index marker lower than the 
        ' start xValue is false. Therefore, the argument q_startMarker is not needed any more.

        ' Check for other quality markers before the end value marker which are different from the start marker.
        index = index_startMarker

        ' Only markers after the one in force at the start are checked. A marker exactly at
        ' endXValue still counts.
        Do
            index += 1
            result = Bdata2.dCrvSGetQualityMarker(_curve.BDataCurve.BDataCurveHandle, index, xValue, q_endMarker)
            If result = 0 Then
                If xValue <= endXValue Then
                    If q_endMarker <> 0 Then
                        ' Quality type true found within the range.
                        Return True
                    End If
                ElseIf xValue > endXValue Then
                    Exit Do
                End If
            End If
        Loop Until result <> 0

        Return False

    End Function

#End Region

#Region " CalculatedReportPointData structure "

    Protected Structure CalculatedReportPointData
        Dim isReportPointValid As Boolean
        Dim absoluteResponse As Double
        Dim relativeResponse As Double
        Dim isRelativeResponseValid As Boolean
        Dim slope As Double
        Dim standardDeviation As Double
        Dim linearRegressionStandardDeviation As Double
        Dim signalQuality As Boolean
        Dim min As Double
        Dim max As Double
    End Structure
#End Region

#Region " IDisposable "
Private disposedValue As Boolean = False        ' To detect redundant calls

Protected Overridable Sub Dispose(ByVal disposing As Boolean)
If Not Me.disposedValue Then
If disposing Then
	_curve = Nothing
End If
End If
Me.disposedValue = True
End Sub

Public Sub Dispose() Implements IDisposable.Dispose
Dispose(True)
GC.SuppressFinalize(Me)
End Sub
#End Region

End Class
