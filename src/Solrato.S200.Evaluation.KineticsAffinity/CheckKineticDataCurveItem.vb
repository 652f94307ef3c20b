' Builds and holds one curve for a kinetic data check, keyed by a subset index together with file
' and cycle numbers. Each Init method fills the inherited BDataCurve with x/y arrays:
' InitFullCurve copies a template curve, InitReducedCurve makes a denser x grid around the
' template's injections with zeroed y values, and InitAverageCurve smooths another item's y
' values. CalculateResidual sets this curve from one item and then subtracts another. Values whose
' magnitude reaches _BUFLT_BADLIMIT count as invalid points, and the smoothing keeps them marked
' as invalid rather than averaging them.
Option Strict On
Imports System.Math
Imports System.ArgumentException

Friend Class CheckKineticDataCurveItem
    Inherits KinCurveItem

    ''' <summary>
    ''' Marker written for invalid points; it is above _BUFLT_BADLIMIT, so IsBADSingle recognises it
    ''' again.
    ''' </summary>
    Private Const _BUFLT_BADVALUE As Single = 3.4E+38F
    Private Const _BUFLT_BADLIMIT As Single = 3.1E+38F
    Private _subsetIndex As Integer

    Friend Sub New(ByVal subsetIndex As Integer, ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
        _subsetIndex = subsetIndex
        ' New items start included, whatever the template curves hold.
        Me.Included = True
        Me.FileNumber = fileNumber
        Me.CycleNumber = cycleNumber
    End Sub

    Public ReadOnly Property SubsetIndex() As Integer
        Get
            Return _subsetIndex
        End Get
    End Property

    Friend Sub InitFullCurve(ByVal templateCurve As KinCurveItem)
        Dim xArray As Single() = Nothing
        Dim yArray As Single() = Nothing
        ' Only the template's x and y data are copied; its injections and other settings are not.
        templateCurve.GetSingleArrays(False, xArray, yArray)
        Me.BDataCurve.SetArrays(xArray, yArray)
    End Sub

    Friend Sub InitReducedCurve(ByVal templateCurve As KinCurveItem)
        Dim minX As Double
        Dim maxX As Double
        Dim x1 As Double
        Dim x2 As Double
        Dim [step] As Single

        'Create sn array of xvalues with greater density from data in templateCurve. Also a corresponding array with ydata of same length 
        Dim xArray As Single()
        Dim yArray As Single()

        Const POINTS_SEGMENT_JOIN_CORR As Integer = 50
        Const CORR1X As Double = 0.1
        Const CORR2X As Double = 0.2

        Dim lxarray As New List(Of Single)

        ' The grid runs from minX to maxX. For each injection it adds points just before, at and
        ' just after the start and the stop, 50 evenly spaced points in between, and 50 more up to
        ' 0.2 before the next start, or up to maxX after the last injection.
        templateCurve.GetXMinMax(minX, maxX)
        lxarray.Add(CType(minX, Single))
        For i As Integer = 0 To templateCurve.NoInjections - 1
            x1 = templateCurve(i)
            x2 = templateCurve.InjectionStopTime(i)
            lxarray.Add(CType(x1 - CORR1X, Single))
            lxarray.Add(CType(x1, Single))
            lxarray.Add(CType(x1 + CORR1X, Single))

            ' With a start of 10 and a stop of 20, the step is (19.9 - 10.1) / 51, about 0.192.
            ' The loop then ends near 19.71, just below the 19.9 point that follows.
            [step] = CType(((x2 - CORR1X) - (x1 + CORR1X)) / (POINTS_SEGMENT_JOIN_CORR + 1), Single)
            For j As Integer = 0 To POINTS_SEGMENT_JOIN_CORR - 1
                ' Each point is the previous list entry plus the step, so the run starts after x1
                ' + CORR1X, the last value added.
                lxarray.Add(lxarray(lxarray.Count - 1) + [step])
            Next j

            lxarray.Add(CType(x2 - CORR1X, Single))
            lxarray.Add(CType(x2, Single))
            lxarray.Add(CType(x2 + CORR1X, Single))

            If i < templateCurve.NoInjections - 1 Then
                ' Stopping 0.2 short of the next start leaves room for that injection's own point
                ' at start - 0.1.
                x1 = templateCurve(i + 1) - CORR2X
            Else
                x1 = maxX
            End If
            [step] = CType(((x1 - (x2 + CORR1X)) / (POINTS_SEGMENT_JOIN_CORR + 1)), Single)
            For j As Integer = 0 To POINTS_SEGMENT_JOIN_CORR - 1
                lxarray.Add(lxarray(lxarray.Count - 1) + [step])

            Next j
        Next i
        lxarray.Add(CType(maxX, Single))

        xArray = lxarray.ToArray
        ' ReDim fills the y array with zeros, so this curve has only x positions until y values
        ' are set.
        ReDim yArray(xArray.Length - 1)
        Me.BDataCurve.SetArrays(xArray, yArray)

    End Sub

    Friend Sub InitAverageCurve(ByVal templateCurve As CheckKineticDataCurveItem)
        Dim xArray As Single() = Nothing
        Dim yArray As Single() = Nothing
        templateCurve.BDataCurve.GetArrays(False, xArray, yArray)

        Dim resultArray As Single() = New Single(yArray.Length - 1) {}
        Dim ja As Single

        Dim jcount As Integer
        ' The window covers 5 points on each side, 11 in all, and fewer near the ends of the
        ' array.
        Dim bPoint As Integer = 5

        For i As Integer = 0 To xArray.Length - 1
            If IsBADSingle(yArray(i)) Then
                resultArray(i) = BADSingle()
            Else
                ja = 0
                jcount = 0
                For j As Integer = i - bPoint To i + bPoint
                    ' The bounds test comes first, so yArray(j) is read only for j inside the
                    ' array.
                    If j >= 0 And j <= xArray.Length - 1 AndAlso Not IsBADSingle(yArray(j)) Then
                        ja = ja + yArray(j)
                        jcount = jcount + 1
                    End If
                Next j
                ' Point i itself is valid and lies inside its own window, so jcount is at least 1
                ' here.
                resultArray(i) = ja / jcount
            End If
        Next i
        Me.BDataCurve.SetArrays(xArray, resultArray)

    End Sub

    Friend Sub CalculateResidual(ByVal originalCurve As CheckKineticDataCurveItem, _
                                 ByVal modifiedCurve As CheckKineticDataCurveItem)
        Dim xArray As Single() = Nothing
        Dim yArray As Single() = Nothing
        originalCurve.BDataCurve.GetArrays(False, xArray, yArray)
        ' The arrays must be set from originalCurve before Subtract runs, because Subtract acts on
        ' this curve's current data.
        Me.BDataCurve.SetArrays(xArray, yArray)
        Me.Subtract(modifiedCurve)
    End Sub

    Friend Sub LinkToChart(ByVal chart As KinChartControl, ByVal color As Color)

        Me.DisplayInChart(chart, "", color, False)
    End Sub

    Private Function IsBADSingle(ByVal value As Single) As Boolean
        ' Positive and negative values count as invalid once their magnitude is at least the
        ' limit.
        If value >= _BUFLT_BADLIMIT Or value <= (-_BUFLT_BADLIMIT) Then IsBADSingle = True Else IsBADSingle = False
    End Function

    Private Function BADSingle() As Single
        Return _BUFLT_BADVALUE
    End Function

End Class
