' Collects the (x, y) points of one plot curve and fits a straight line or a four-parameter curve
' through them with the Solrato.Math.Expression classes. Callers add points with AddPoint and then
' call FitLinear or Fit4Parameter; Valid, ErrorMessage and the fit properties only mean something
' after that. A fit refused for too few points or too few distinct x values, or one the library
' reports as FittingFailed, leaves Valid false and sets a suffix message, while other math
' exceptions propagate. Chi2 and R2 are NaN unless the matching expression type was fitted.
Imports Solrato.Math.Expression

Friend Class FittedCurveItem

#Region "Private constants"

    Private Const _BAD_DATA As String = " (Bad indata)"
    Private Const _NOT_ENOUGH_POINTS As String = " (Not enough points)"
#End Region

#Region "Private fields"

    Private _key As String
    Private _minXValue As Double
    Private _maxXValue As Double
    Private _xValues() As Double
    Private _yValues() As Double
    Private _expression As ExpressionBase
    Private _color As Color
    Private _valid As Boolean
    Private _errorMessage As String
#End Region

#Region "Constructor"

    Friend Sub New(ByVal key As String, ByVal color As Color)
        Me._key = key
        Me._color = color
        ' Min and max start at opposite extremes so the first AddPoint sets both; with no points
        ' they stay at MaxValue and MinValue.
        Me._minXValue = Double.MaxValue
        Me._maxXValue = Double.MinValue
    End Sub

#End Region

#Region "Properties"

    Friend ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    Public ReadOnly Property MinXValue() As Double
        Get
            Return _MinXValue
        End Get
    End Property

    Public ReadOnly Property MaxXValue() As Double
        Get
            Return _MaxXValue
        End Get
    End Property

    Friend ReadOnly Property ErrorMessage() As String
        Get
            Return _errormessage
        End Get
    End Property

    Friend ReadOnly Property Valid() As Boolean
        Get
            Return _valid
        End Get
    End Property

    Friend ReadOnly Property Color() As Color
        Get
            Return _color
        End Get
    End Property

    ''' <summary>
    ''' Reads the fitted expression, so FitLinear or Fit4Parameter must have got as far as creating
    ''' it.
    ''' </summary>
    Friend ReadOnly Property ParameterValues() As List(Of Double)
        Get
            Dim lst As New List(Of Double)
            For Each par As ExpressionParameter In _expression.Parameters
                lst.Add(par.Value)
            Next
            Return lst
        End Get
    End Property

    Friend ReadOnly Property ParameterStandardErrors() As List(Of Double)
        Get
            Dim lst As New List(Of Double)
            For Each par As ExpressionParameter In _expression.Parameters
                lst.Add(par.StandardError)
            Next
            Return lst
        End Get
    End Property

    Friend ReadOnly Property Chi2() As Double
        Get
            ' A linear fit has no Chi2 here, so it gives NaN; R2 below is NaN for the
            ' four-parameter fit in the same way.
            If TypeOf _expression Is FourParameterExpression Then
                Return DirectCast(_expression, FourParameterExpression).Chi2
            Else
                Return Double.NaN
            End If
        End Get
    End Property

    Friend ReadOnly Property BChart5Expression() As String
        Get
            Return _expression.BChart5Expression
        End Get
    End Property

    Friend ReadOnly Property R2() As Double
        Get
            If TypeOf _expression Is LinearRegressionExpression Then
                Return DirectCast(_expression, LinearRegressionExpression).R2
            Else
                Return Double.NaN
            End If
        End Get
    End Property

#End Region

#Region "Public methods"

    Friend Sub AddPoint(ByVal point As PlotPoint)
        ' The range is tracked while points arrive, so it needs no later pass over the arrays.
        _MinXValue = System.Math.Min(_MinXValue, point.X)
        _MaxXValue = System.Math.Max(_MaxXValue, point.X)
        Dim count As Integer
        If _xValues Is Nothing Then
            count = 0
        Else
            count = _xvalues.Length
        End If
        ' Both arrays grow by one on each call, keeping x and y the same length and aligned by
        ' index.
        ReDim Preserve _xValues(count)
        ReDim Preserve _yValues(count)
        _xValues(count) = point.X
        _yValues(count) = point.Y
    End Sub

    Friend Sub FitLinear()

        ' A line needs at least two points; a single point gives _NOT_ENOUGH_POINTS.
        If _xValues.Length < 2 Then
            _valid = False
            _errormessage = _NOT_ENOUGH_POINTS
            Return
        End If

        'Lets see if all x values are equal.If so the fitting will fail.
        Dim lst As New System.Collections.ArrayList
        ' The loop stops as soon as two distinct x values are found; x = {1, 1, 1} leaves only one
        ' and gives _BAD_DATA.
        For Each value As Double In _xValues
            If Not lst.Contains(value) Then lst.Add(value)
            If lst.Count >= 2 Then Exit For
        Next
        If lst.Count < 2 Then
            _valid = False
            _errormessage = _BAD_DATA
            Return
        End If

        _expression = New LinearRegressionExpression

        Try

            _expression.Fit(_xValues, _yValues)

        Catch ex As Solrato.Math.SolratoMathException

            ' Only FittingFailed counts as bad data; any other SolratoMathException type is
            ' rethrown unchanged.
            If ex.Type = Solrato.Math.SolratoMathExceptionType.FittingFailed Then
                _valid = False
                _errormessage = _BAD_DATA
                Return
            Else
                Throw
            End If

        End Try

        ' Reached only when Fit returned normally.
        _valid = True

    End Sub

    Friend Sub Fit4Parameter()

        If _xValues.Length < 4 Then
            _valid = False
            _errorMessage = _NOT_ENOUGH_POINTS
            Return
        End If

        'Lets see if all x values are equal.If so the fitting will fail.

        Dim lst As New System.Collections.ArrayList
        ' Four distinct x values are required, so x = {1, 2, 2, 3, 3} has five points but only
        ' three distinct values and gives _BAD_DATA.
        For Each value As Double In _xValues
            If Not lst.Contains(value) Then lst.Add(value)
            If lst.Count >= 4 Then Exit For
        Next
        If lst.Count < 4 Then
            _valid = False
            _errormessage = _BAD_DATA
            Return
        End If

        _expression = New FourParameterExpression

        Try

            _expression.Fit(_xValues, _yValues)

        Catch ex As Solrato.Math.SolratoMathException

            ' Same handling as the linear fit: a failed fit marks the curve invalid instead of
            ' throwing.
            If ex.Type = Solrato.Math.SolratoMathExceptionType.FittingFailed Then
                _valid = False
                _errormessage = _BAD_DATA
                Return
            Else
                Throw
            End If

        End Try

        _valid = True

    End Sub

#End Region

End Class
