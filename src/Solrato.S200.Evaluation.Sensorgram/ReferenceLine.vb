' Draws a single cursor on the sensorgram chart as a reference line and shows its position in the
' form's status label. The cursor handle in _referenceLineCursorId is both the visibility state
' and the key for the chart calls: a value above zero means a cursor exists. ActiveCurve supplies
' the curve that MoveToX and the status text read Y values from. The status text is refreshed when
' the line is shown, when a curve is assigned, and on each valid CursorMove event from the chart.
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms

Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules

Imports AxBchartLib
Imports Bchartlib
Imports System.Math


#Region "Reference Line"
Public Class ReferenceLine
#Region "Members declaration"
    Private _sensorgramBChart As AxBChart
    Private _sensorgramForm As SensorgramForm
    Private _activeCurve As Solrato.S200.Evaluation.Shared.SensorgramCurveItem
    Private _isActive As Boolean
    ''' <summary>
    ''' Zero or less means no cursor exists. Visible creates a cursor and stores its handle here,
    ''' and resets this back to zero when it deletes the cursor.
    ''' </summary>
    Private _referenceLineCursorId As Integer = 0
    ''' <summary>
    ''' Reset to the origin whenever the line is hidden.
    ''' </summary>
    Private _relativeUpperLeftPosition As Point = New Point(0, 0)
#End Region

#Region "properties"
    Public Property Visible() As Boolean
        Get
            ' Visibility is not stored separately; it is derived from whether a cursor handle is
            ' held.
            Return _referenceLineCursorId > 0
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' The cursor is created only once, so setting Visible to True again keeps the same
                ' cursor and only refreshes the label.
                If _referenceLineCursorId <= 0 Then
                    _referenceLineCursorId = BChart5.cCursorCreate(_sensorgramBChart.lChart, 3, ColorTranslator.ToWin32(Color.Navy))
                    Call BChart5.cCursorAutoMove(_sensorgramBChart.lChart, _referenceLineCursorId, -1, -1)
                End If
                _sensorgramForm.StatusLabel.Visible = True
                Call ShowReferenceLineStatus()
            Else
                _sensorgramForm.StatusLabel.Visible = False
                If _referenceLineCursorId > 0 Then
                    Call BChart5.cCursorDelete(_sensorgramBChart.lChart, _referenceLineCursorId)
                    _referenceLineCursorId = 0
                End If
                _relativeUpperLeftPosition = New Point(0, 0)
            End If
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            ' Active also needs the line to be visible. Setting Active to True while the line is
            ' hidden shows the panel, but this getter still returns False.
            Return Me.Visible AndAlso _isActive
        End Get
        Set(ByVal value As Boolean)
            _isActive = value
            If value Then
                _sensorgramForm.ReferenceLinePanel.Visible = True
            Else
                _sensorgramForm.ReferenceLinePanel.Visible = False
            End If
        End Set
    End Property


    Friend Property ActiveCurve() As SensorgramCurveItem
        Get
            Return _activeCurve
        End Get
        Set(ByVal value As SensorgramCurveItem)
            Try
                _activeCurve = value
                If Not value Is Nothing Then
                    Call ShowReferenceLineStatus()
                Else
                    ' With no curve, the cursor is moved to (0, 0) and the label is cleared. This
                    ' call has no check that a cursor handle exists.
                    Call BChart5.cCursorMove(_sensorgramBChart.lChart, _referenceLineCursorId, 0, 0)
                    _sensorgramForm.StatusLabel.Text = ""
                End If
            Catch ex As Exception
                Call Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(_sensorgramForm, ex)
            End Try
        End Set
    End Property


    Friend ReadOnly Property CurrentX() As Double
        Get
            Dim x As Double
            Dim y As Double

            ' Returns 0 when there is no cursor or when the position query returns a nonzero
            ' status. A 0 result therefore cannot be told apart from a real X of 0.
            If Me._referenceLineCursorId > 0 Then
                If BChart5.cCursorGetPos(_sensorgramBChart.lChart, Me._referenceLineCursorId, x, y) = 0 Then
                    Return x
                End If
            End If
            Return 0
        End Get
    End Property

#End Region

#Region "constructor"
    '--------------------------------------------------------------------------

    Friend Sub New(ByVal sensorgram As SensorgramForm, ByVal sensorgramBChart As AxBChart)
        _sensorgramForm = sensorgram
        _sensorgramBChart = sensorgramBChart

        ' Subscribing here means that dragging the cursor on the chart keeps the status label up
        ' to date for the life of this object.
        AddHandler _sensorgramBChart.CursorMove, AddressOf _sensorgramBChart_CursorMove
    End Sub
#End Region

#Region " Public methods"
    '--------------------------------------------------------------------------

    Public Sub MoveToX(ByVal newX As Double)
        Try
            Dim x As Double
            Dim y As Double

            If Me._referenceLineCursorId > 0 Then

                ' Looks up the curve point for newX. If the returned X differs by more than
                ' 0.0001, Y is interpolated instead. For example, asking for 12.35 when the point
                ' found is at 12.3 uses an interpolated Y. The cursor is then placed on the curve
                ' at exactly newX.
                Call _activeCurve.GetPointFromX(newX, x, y)

                If Abs(newX - x) > 0.0001 Then
                    Call _activeCurve.InterpolateY(newX, y)
                End If

                Call BChart5.cCursorMove(_sensorgramBChart.lChart, _referenceLineCursorId, newX, y)

            End If

        Catch ex As Exception
            Call Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(_sensorgramForm, ex)
        End Try
    End Sub


    Public Sub UpdateUserInterface()
        ' Redrawing is left to the form.
        Call _sensorgramForm.UpdateChart()
    End Sub
#End Region

#Region " Private methods"
    '--------------------------------------------------------------------------

    Private Sub ShowReferenceLineStatus()
        Dim bIsInterpolated As Boolean = False
        Dim referenceLinePos As New StringBuilder(32)
        Dim referenceLineX As Double
        Dim referenceLineY As Double
        Dim curveX As Double
        Dim curveY As Double

        Try

            If Me._referenceLineCursorId > 0 Then
                Call BChart5.cCursorGetPos(_sensorgramBChart.lChart, Me._referenceLineCursorId, referenceLineX, referenceLineY)

                Try

                    ' If the curve lookup throws, for any reason, the label is cleared and the
                    ' outer error dialog is skipped.
                    Call _activeCurve.GetPointFromX(referenceLineX, curveX, curveY)
                    ' Uses the same 0.0001 tolerance as MoveToX. Y is shown in brackets when the
                    ' cursor is not on a sampled X, so the reader knows the value is interpolated.
                    If System.Math.Abs(referenceLineX - curveX) > 0.0001 Then
                        bIsInterpolated = True
                    End If

                Catch ex As Exception
                    _sensorgramForm.StatusLabel.Text = ""
                    Return

                End Try


                ' For example, a cursor at X 12.36 and interpolated Y 150.26 gives "12.4 (s)
                ' [150.3] (RU)  ".
                referenceLinePos.Append(referenceLineX.ToString("###0.0"))
                referenceLinePos.Append(" (")
                referenceLinePos.Append("s")
                referenceLinePos.Append(")  ")

                If bIsInterpolated Then
                    referenceLinePos.Append("[")
                End If
                referenceLinePos.Append(referenceLineY.ToString("####0.0"))
                If bIsInterpolated Then
                    referenceLinePos.Append("]")
                End If
                referenceLinePos.Append(" (")
                referenceLinePos.Append("RU")
                referenceLinePos.Append(")  ")

                _sensorgramForm.StatusLabel.Text = referenceLinePos.ToString()
            Else
                _sensorgramForm.StatusLabel.Text = ""
            End If

        Catch ex As Exception
            Call Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(_sensorgramForm, ex)
        End Try
    End Sub
#End Region

#Region " Private event members"
    '--------------------------------------------------------------------------

    Private Sub _sensorgramBChart_CursorMove(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CursorMoveEvent)
        Try
            ' Invalid cursor-move events are ignored, so the label keeps its last text.
            If e.bValid Then
                Call ShowReferenceLineStatus()
            End If

        Catch ex As Exception
            Call Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(_sensorgramForm, ex)
        End Try
    End Sub
#End Region

End Class
#End Region
