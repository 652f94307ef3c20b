Option Strict On

Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Math
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports System.Globalization
Imports System.Math

''' <summary>
''' class that collectively represents the report points of a control sample grouped together by sample name.
''' </summary>
''' <remarks>this keeps the average and standard deviation values of all the report points.</remarks>
Public Class ControlSampleSeries


#Region "Member variables"
    Private _sampleName As String
    Private _reportPoints As List(Of ReportPointItem)
    Private _plotSettings As PlotSettings
    Private _averageResponse As Single
    Private _standardDeviation As Single
    Private _responseType As String
    ''' <summary>
    ''' The standard deviation needs its own dirty flag because NaN is also a valid result for
    ''' it (fewer than two points).
    ''' </summary>
    Private _updateStdDevCalculation As Boolean
    Private _NumericalFormat As String

#End Region

#Region "CTOR"
    ''' <summary>
    ''' Collectively represent the report points of a control sample
    ''' </summary>
    ''' <remarks>Don't forget to add the report points!</remarks>
    Friend Sub New(ByVal sampleName As String, ByVal plotSettings As PlotSettings)
        _sampleName = sampleName
        _plotSettings = plotSettings
        ' The response type is captured once, so later changes to YAxisResponseType do not
        ' affect this series.
        _responseType = _plotSettings.YAxisResponseType
        _averageResponse = Single.NaN
        _standardDeviation = Single.NaN
        _reportPoints = New List(Of ReportPointItem)
        _updateStdDevCalculation = True
    End Sub
#End Region

#Region "Plot Settings"
    Friend ReadOnly Property AverageResponse() As Single
        Get
            ' Equals is used because NaN = NaN is False while Single.Equals treats two NaNs as
            ' equal. GetAverageResponse can itself return NaN, and then the loop reruns on
            ' every read.
            If _averageResponse.Equals(Single.NaN) Then
                _averageResponse = GetAverageResponse()
            End If
            Return _averageResponse
        End Get
    End Property

    Friend ReadOnly Property StandardDeviation() As Single
        Get
            If _updateStdDevCalculation Then
                _standardDeviation = GetStandardDeviation()
                _updateStdDevCalculation = False
            End If

            Return _standardDeviation
        End Get
    End Property

    Friend ReadOnly Property HasValidStatistics() As Boolean
        Get
            ' With a single qualifying point the average exists but the standard deviation is
            ' NaN, so this is False.
            Return (Not AverageResponse.Equals(Single.NaN)) AndAlso (Not StandardDeviation.Equals(Single.NaN))
        End Get
    End Property

    Friend ReadOnly Property DisplayName() As String
        Get
            If (AverageResponse.Equals(Single.NaN) And StandardDeviation.Equals(Single.NaN)) Then
                Return _sampleName & " (Avg:NA  SD: NA)"
            ElseIf AverageResponse.Equals(Single.NaN) Then
                Return _sampleName & " (Avg:NA  SD:" & StandardDeviation.ToString("f1", CultureInfo.CurrentCulture) & ")"
            ElseIf StandardDeviation.Equals(Single.NaN) Then
                Return _sampleName & " (Avg:" & AverageResponse.ToString(NumericalFormat, CultureInfo.CurrentCulture) & "  SD: NA)"
            Else
                Return _sampleName & " (Avg:" & AverageResponse.ToString(NumericalFormat, CultureInfo.CurrentCulture) & "  SD:" & StandardDeviation.ToString(NumericalFormat, CultureInfo.CurrentCulture) & ")"
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return DisplayName
    End Function

#End Region

#Region "Sample name and report points"
    Friend ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property
    ''' <summary>
    ''' When left as Nothing, values are formatted with the general "G" format.
    ''' </summary>
    Friend Property NumericalFormat() As String
        Get
            Return _NumericalFormat
        End Get
        Set(ByVal aNumericalFormat As String)
            _NumericalFormat = aNumericalFormat
        End Set
    End Property

    ''' <summary>
    ''' Add a report point to the series.
    ''' </summary>

    ''' <remarks>Just add one and all statistical information gets updated! </remarks>
    Friend Sub AddReportPoint(ByVal reportPoint As ReportPointItem)
        ' Cached statistics are not cleared here. Once they have been read, UpdateStatistics
        ' must be called for new points to count.
        _reportPoints.Add(reportPoint)
    End Sub

    ''' <summary>
    ''' Both caches are invalidated, so the next reads recompute them.
    ''' </summary>
    Friend Sub UpdateStatistics()
        _averageResponse = Single.NaN
        _updateStdDevCalculation = True
    End Sub

    ''' <summary>
    ''' Get the average response of all the report points
    ''' </summary>
    ''' <returns>NA if there are no report points </returns>
    Private Function GetAverageResponse() As Single
        Dim sum As Single = 0
        Dim total As Integer = 0
        Dim respValue As Single
        For Each reportPoint As ReportPointItem In _reportPoints
            Dim reportPointCurve As ResultPlotCurve = _plotSettings.GetResultPlotCurve(reportPoint)
            'ignore X cut off
            If reportPointCurve IsNot Nothing AndAlso Not reportPointCurve.IsLocallyExcluded AndAlso GetYAxisResponseValue(reportPoint, respValue) Then
                sum += respValue
                total += 1
            End If
        Next
        If total = 0 Then
            Return Single.NaN
        End If
        ' For example, responses 2, 4 and 9 give 15 / 3 = 5.
        Return sum / total
    End Function

    ''' <summary>
    ''' Get the standard deviation of the report points
    ''' </summary>
    ''' <returns> NA is there are less than two report points.</returns>
    Public Function GetStandardDeviation() As Single
        Dim sum As Single = 0.0
        Dim total As Integer = 0
        Dim responseValue As Single = Nothing

        For Each reportPoint As ReportPointItem In _reportPoints
            Dim reportPointCurve As ResultPlotCurve = _plotSettings.GetResultPlotCurve(reportPoint)
            ' Inclusion here is tested with ResultPlotCurve.IsIncluded by file and cycle, not
            ' IsLocallyExcluded, so this point set can differ from the average's.
            If reportPointCurve IsNot Nothing AndAlso
                ResultPlotCurve.IsIncluded(_plotSettings.ResultPlotCurves, reportPointCurve.FileNo, reportPointCurve.CycleNo) AndAlso
                GetYAxisResponseValue(reportPoint, responseValue) Then
                ' AverageResponse is cached after the first read, so the loop does not
                ' recompute it.
                sum = CSng(sum + Pow(responseValue - AverageResponse, 2))
                total += 1
            End If
        Next
        ' The divisor is total - 1, which is zero for a single point.
        If total <= 1 Then
            Return Single.NaN
        End If
        ' This is the sample standard deviation. For 2, 4 and 9 with average 5: squared
        ' deviations 9 + 1 + 16 = 26, 26 / 2 = 13, sqrt ≈ 3.61.
        Return CSng(Sqrt(sum / (total - 1)))
    End Function

    ''' <summary>
    ''' To determine the y value of the report points,
    ''' </summary>
    Private Function GetYAxisResponseValue(ByRef reportPoint As ReportPointItem, ByRef value As Single) As Boolean
        ' A valid Y-axis adjustment replaces the response type entirely.
        If _plotSettings.ReportPointYAxisAdjustment.AxisHasValidAdjustment Then
            value = GetYAxisAdjustedResponse(reportPoint.Curve.Name, reportPoint.Curve.Cycle.FileNumber, reportPoint.Curve.Cycle.CycleNumber)
        Else
            ' Response types are matched case-insensitively, and an unknown type yields no
            ' value.
            Select Case _responseType.ToUpper(CultureInfo.InvariantCulture)
                Case "Absolute Response".ToUpper
                    value = CSng(reportPoint.AbsoluteResponse)

                Case "Relative Response".ToUpper(CultureInfo.InvariantCulture)
                    If reportPoint.IsRelativeResponseValid Then
                        value = CSng(reportPoint.RelativeResponse)
                    Else
                        ' An invalid relative response drops the point instead of contributing
                        ' zero.
                        Return False
                    End If
                Case "Slope".ToUpper(CultureInfo.InvariantCulture)
                    value = CSng(reportPoint.Slope)

                Case "Baseline Difference (Cycle n+1 - Cycle n)".ToUpper(CultureInfo.InvariantCulture)
                    ' This returns directly and skips the infinity and NaN check below.
                    Return _plotSettings.GetBaselineDifference(reportPoint, value)

                Case Else
                    Return False
            End Select
        End If

        'This is to prevent plotting points with infinite values in X/Y-axis. 
        'NOTE : This also prevents updating Plot Curve Parameters and Report Point context menu display options from showing up when Reportpoint's YAxisValue gets invalid.
        If Single.IsInfinity(value) Or Single.IsNaN(value) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Every failure path returns NaN, which the caller's NaN check then excludes.
    ''' </summary>
    Private Function GetYAxisAdjustedResponse(ByVal curveName As String, ByVal filenumber As Integer, ByVal cycleNumber As Integer) As Single
        Dim curveAdjustment As CurveAdjustmentBase = _plotSettings.ReportPointYAxisAdjustment.CurrentAdjustment.CurveAdjustment(curveName)
        If curveAdjustment IsNot Nothing AndAlso curveAdjustment.IsValid Then
            Dim adjustedPointItem As PointItem = curveAdjustment.GetAdjustedPointItem(filenumber, cycleNumber)
            If adjustedPointItem Is Nothing Then
                Return Single.NaN
            ElseIf adjustedPointItem.IsValid Then
                Return CSng(adjustedPointItem.YValue)
            Else
                Return Single.NaN
            End If
        Else
            Return Single.NaN
        End If
    End Function

#End Region
End Class
