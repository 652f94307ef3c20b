Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text

''' <summary>
''' Shows a movable BChart cursor on the sensorgram chart and writes its X and Y to the form's
''' status label. A cursor id of 0 means no cursor exists.
''' </summary>
Public Class ReferenceLine

#Region "Fields"

    Dim _sensorgramBChart As AxBchartLib.AxBchart
    Dim _sensorgramForm As SensorgramForm
    Dim _activeCurve As SensorgramCurveItem
    Dim _isActive As Boolean

    ' BChart cursor for reference line
    Dim _referenceLineCursorId As Integer = 0
    Dim _relativeUpperLeftPosition As Point = New Point(0, 0)

#End Region

#Region "Propertires"

    ''' <summary>
    ''' change the reference visible or invisible
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            ' Visibility has no flag of its own. It is true exactly while a chart cursor
            ' exists.
            Return (_referenceLineCursorId > 0)
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                ' The cursor is created only once, so setting Visible to True again keeps the
                ' existing cursor instead of stacking new ones.
                If _referenceLineCursorId <= 0 Then
                    _referenceLineCursorId = BChart5.cCursorCreate(_sensorgramBChart.lChart, 3, ColorTranslator.ToWin32(Color.Navy))
                    BChart5.cCursorAutoMove(_sensorgramBChart.lChart, _referenceLineCursorId, -1, -1)
                End If
                _sensorgramForm.StatusLabel.Visible = True
                ShowReferenceLineStatus()

            Else
                _sensorgramForm.StatusLabel.Visible = False
                ' The id is zeroed after deletion so that Visible, CurrentX and the status
                ' code all treat the line as absent.
                If _referenceLineCursorId > 0 Then
                    BChart5.cCursorDelete(_sensorgramBChart.lChart, _referenceLineCursorId)
                    _referenceLineCursorId = 0
                End If
                ' reset the position
                _relativeUpperLeftPosition = New Point(0, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' change reference line from activ to deactiv or opposite  
    ''' </summary>
    ''' <remarks>this chagne can be seen in sensorgramm Report Procedure</remarks>
    Public Property Active() As Boolean
        Get
            ' Active needs both the flag and a visible cursor. The flag set while hidden takes
            ' effect once the line is shown, but the panel follows the new value at once.
            Return (Visible And _isActive)
        End Get
        Set(ByVal value As Boolean)
            _isActive = value
            If value = True Then
                _sensorgramForm.ReferenceLinePanel.Visible = True
            Else
                _sensorgramForm.ReferenceLinePanel.Visible = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' set the activecurve of the reference line
    ''' </summary>
    ''' <remarks> that means the curve on which the reference-line can slide when you press the refdot</remarks>
    Friend Property ActiveCurve() As SensorgramCurveItem
        Get
            Return _activeCurve
        End Get
        Set(ByVal Value As SensorgramCurveItem)
            Try
                _activeCurve = Value
                If Value Is Nothing Then
                    ' Clearing the active curve parks the cursor at (0, 0) and empties the
                    ' status text.
                    BChart5.cCursorMove(_sensorgramBChart.lChart, _referenceLineCursorId, 0, 0)
                    _sensorgramForm.StatusLabel.Text = ""
                Else
                    ShowReferenceLineStatus()
                End If
            Catch Ex As Exception
                ExceptionManager.Instance.ShowDialog(_sensorgramForm, Ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' get the current reference line position
    ''' </summary>
    Friend ReadOnly Property CurrentX() As Double
        Get

            Dim retVal As Integer
            Dim xValue As Double = Nothing, yValue As Double = Nothing

            ' Returns 0 when no cursor exists or cCursorGetPos returns nonzero, so callers
            ' cannot tell that from a real position at X = 0.
            If _referenceLineCursorId > 0 Then
                retVal = BChart5.cCursorGetPos(_sensorgramBChart.lChart, _referenceLineCursorId, xValue, yValue)
                If retVal = 0 Then
                    Return xValue
                End If
            End If

            Return 0

        End Get
    End Property

#End Region

    ''' <summary>
    ''' constructor of Reference line object
    ''' </summary>
    Friend Sub New(ByVal sensorgram As SensorgramForm, ByVal sensorgramBChart As AxBchartLib.AxBchart)

        Me._sensorgramForm = sensorgram
        Me._sensorgramBChart = sensorgramBChart
        ' Every cursor move reported by the chart refreshes the status text.
        AddHandler _sensorgramBChart.CursorMove, AddressOf _sensorgramBChart_CursorMove

    End Sub

    ''' <summary>
    ''' public method for change the refline to location with selected X in charts and the values can also showing in the small Text-Box "status"
    ''' </summary>
    ''' <param name="newX">new location of X</param>
    Public Sub MoveToX(ByVal newX As Double)

        Dim xValue As Double
        Dim yValue As Double

        Try
            ' get active curve, calculate Y-value & move reference dot

            If _referenceLineCursorId > 0 Then
                ' If a stored point lies within 0.0001 of newX, its Y is used; otherwise Y is
                ' interpolated. With a point at 12.0, newX 12.00005 takes that point's Y. An
                ' active curve must be set while the cursor exists, or the exception goes to
                ' the error dialog.
                _activeCurve.GetPointFromX(newX, xValue, yValue)
                If System.Math.Abs(newX - xValue) > 0.0001 Then
                    _activeCurve.InterpolateY(newX, yValue)
                End If
                ' The cursor goes to the requested X, not to the X of the nearest stored
                ' point.
                BChart5.cCursorMove(_sensorgramBChart.lChart, _referenceLineCursorId, newX, yValue)
            End If

        Catch Ex As Exception
            ExceptionManager.Instance.ShowDialog(_sensorgramForm, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' bring back the reference line to original position
    ''' </summary>
    Public Sub UpdateUserInterface()
        ' Redraws the whole chart through the form.
        _sensorgramForm.UpdateChart()
    End Sub

    ''' <summary>
    ''' display the reference information in the small statusbar on bottom
    ''' </summary>
    Private Sub ShowReferenceLineStatus()

        Dim newX As Double
        Dim newY As Double

        Dim xValue As Double
        Dim yValue As Double

        Dim isInterpolated As Boolean = False

        Dim statusText As New StringBuilder(32)

        Try

            ' Status text

            If _referenceLineCursorId > 0 Then

                BChart5.cCursorGetPos(_sensorgramBChart.lChart, _referenceLineCursorId, newX, newY)

                ' Get Y-value. Exit if point does not exist
                Try
                    ' A failed lookup clears the status silently instead of showing the error
                    ' dialog.
                    _activeCurve.GetPointFromX(newX, xValue, yValue)
                    If System.Math.Abs(newX - xValue) > 0.0001 Then
                        isInterpolated = True
                    End If
                Catch Ex As Exception
                    _sensorgramForm.StatusLabel.Text = ""
                    Exit Sub
                End Try

                ' X-value
                statusText.Append(newX.ToString("###0.0"))
                statusText.Append(" (")
                statusText.Append("s")
                statusText.Append(")  ")

                ' Y-value.
                If isInterpolated Then
                    statusText.Append("[")
                End If

                statusText.Append(newY.ToString("####0.0"))

                If isInterpolated Then
                    statusText.Append("]")
                End If

                statusText.Append(" (")
                statusText.Append("RU")
                statusText.Append(")  ")

                _sensorgramForm.StatusLabel.Text = statusText.ToString

            Else

                _sensorgramForm.StatusLabel.Text = ""

            End If

        Catch Ex As Exception
            ExceptionManager.Instance.ShowDialog(_sensorgramForm, Ex)
        End Try
    End Sub

#Region "Event"
    ''' <summary>
    ''' User moves mouse on a cursor
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">EventArge with information</param>
    Private Sub _sensorgramBChart_CursorMove(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CursorMoveEvent)
        Try
            ' Only events the chart marks valid refresh the status.
            If e.bValid Then
                ShowReferenceLineStatus()
            End If
        Catch Ex As Exception
            ExceptionManager.Instance.ShowDialog(_sensorgramForm, Ex)
        End Try
    End Sub
#End Region

End Class
