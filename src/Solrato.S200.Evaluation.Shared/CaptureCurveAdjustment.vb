''' <summary>
''' Represents a capture curve adjustment.
''' </summary>
Public Class CaptureCurveAdjustment
    Inherits CurveAdjustmentBase

    Private _captureAdjustment As CaptureAdjustment

    Friend Sub New(ByVal adjustmenBase As AdjustmentBase, ByVal curveName As String)
        MyBase.New(adjustmenBase, curveName)
        ' Throws if the parent is not a CaptureAdjustment; the typed reference is needed to read
        ' its ResponseType.
        _captureAdjustment = DirectCast(adjustmenBase, CaptureAdjustment)
    End Sub

    Public Sub PerformCaptureAdjustment()
        Dim adjustedItem As PointItem
        Dim foundCaptureCycle As Boolean = False
        ErrorMessage = ""
        ' The adjusted list is rebuilt on each call, one entry per point in the same order.
        PointItemsAdjusted.Clear()
        Try
            For Each point As PointItem In PointItems
                ' Each clone starts invalid with a NaN value and stays that way unless a capture
                ' level is found for it.
                adjustedItem = DirectCast(point.Clone, PointItem)
                adjustedItem.YValue = Double.NaN
                adjustedItem.IsValid = False

                If point.IsValid AndAlso CaptureCurveAdjustment.HasValidPosition(point.ReportPoint) Then
                    ' The point item is within range of a CaptureInjection. 
                    Dim captureBaseline As ReportPointItem = Nothing
                    Dim captureLevel As Double = Double.NaN

                    ' The scan keeps the first capture_baseline report point, and the first
                    ' baseline point after it fixes the capture level; the first branch that sees
                    ' a known level ends the scan.
                    For Each reportPoint As ReportPointItem In point.Curve.ReportPoints
                        ' The array first contains the baseline values, then the report points
                        ' Fetch capture_baseline
                        If reportPoint.Name.StartsWith("capture_baseline", StringComparison.OrdinalIgnoreCase) Then
                            foundCaptureCycle = True
                            If captureBaseline Is Nothing Then
                                captureBaseline = reportPoint
                            End If
                        End If
                        ' Fetch baseline
                        If reportPoint.Name.StartsWith("baseline", StringComparison.OrdinalIgnoreCase) AndAlso captureBaseline IsNot Nothing AndAlso captureLevel.Equals(Double.NaN) AndAlso _
                           captureBaseline IsNot Nothing Then
                            ' This calculation must be made for every injection and curve since the injectionmarks differ between cycles.
                            captureLevel = reportPoint.AbsoluteResponse - captureBaseline.AbsoluteResponse
                        End If
                        ' Check if CaptureLevel is valid.
                        If Not captureLevel.Equals(Double.NaN) Then
                            If _captureAdjustment.ReportPointAdjustment.ResponseType = ResponseType.AbsoluteResponse Then
                                ' Currently capture adjustment is disabled if the ReportPoint table in absolute mode.
                                adjustedItem.IsValid = False
                                Exit For
                            ElseIf point.ReportPoint.IsRelativeResponseValid Then
                                ' Example: capture_baseline 100 RU and the next baseline 600 RU
                                ' give a level of 500, so a Y value of 50 becomes 0.1.
                                adjustedItem.YValue = point.YValue / captureLevel
                                adjustedItem.IsValid = True
                                Exit For
                            Else
                                adjustedItem.IsValid = False
                                Exit For
                            End If
                        End If
                    Next
                End If

                PointItemsAdjusted.Add(adjustedItem)
            Next
            ' The curve counts as valid if any single point was adjusted.
            IsValid = PointItemsAdjusted.Where(Function(p) p.IsValid).Select(Function(p) p).Count > 0
            ' foundCaptureCycle is never reset between points, so this message appears only when
            ' no point's curve had a capture_baseline report point.
            If Not IsValid AndAlso Not foundCaptureCycle Then ErrorMessage = "No capture injections found for curve " + CurveName + "."
        Catch ex As Exception
            ' After an exception, PointItemsAdjusted holds only the entries added before the
            ' failure.
            ErrorMessage = ex.Message
            IsValid = False
        End Try

    End Sub

    ''' <summary>
    ''' True when the report point time falls in the inclusive window from the earliest dissociation
    ''' start to the earliest capture injection start; e.g. dissociation at 120 and capture at 300
    ''' accept time 200. With no dissociation injection, the lower bound stays at Single.MaxValue
    ''' and the result is False.
    ''' </summary>
    Private Shared Function HasValidPosition(ByVal reportPoint As Solrato.Data.EvaluationDataManagement.ReportPointItem) As Boolean

        Dim StartCaptureBaseline As Single = Single.MaxValue
        Dim StartReportPoint As Single = Single.MaxValue

        For Each injection As Data.EvaluationDataManagement.InjectionItem In reportPoint.Curve.Cycle.Injections
            If injection.Type = Data.EvaluationDataManagement.InjectionType.CaptureInjection Then
                StartReportPoint = System.Math.Min(StartReportPoint, injection.StartTime)
            ElseIf injection.Type = Data.EvaluationDataManagement.InjectionType.Dissociation Then
                StartCaptureBaseline = System.Math.Min(StartCaptureBaseline, injection.StartTime)
            End If
        Next

        If reportPoint.Time >= StartCaptureBaseline And reportPoint.Time <= StartReportPoint Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
