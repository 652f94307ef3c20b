Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Math
Imports Solrato.Math.Expression

'***************************************************************************
'**   CalibrationCurveItems groups together CalibrationItems which are used to perform 
'**   a Calibration curve on a cycle_ASP analysis method.
'**   Calibration Curve Items relate to either Reference (cyc_ASP Reference) or Sample (cyc_ASP Sample).
'***************************************************************************
Public Class CalibrationCurveItem
    Implements ICloneable

#Region "Local variables"
    Private _calibrationItemSet As New SortedCollection                         'Cycles of analysis used to build a curve
    Private _type As CycleASP                                                   'Sample, Reference
    ''' <summary>
    ''' Defaults to True so a curve built with the parameterless constructor takes part in the
    ''' fit.
    ''' </summary>
    Private _included As Boolean = True                                         'Must be part of fitting?
    ' for the fitted curve
    Private _parameterNames As New ArrayList()                                  'parameters of the fitted curve
    Private _parameterValues As New ArrayList()                                 'parameters of the fitted curve
    Private _minValue As Double                                                 'lowest validvalue of the fitted curve
    Private _maxValue As Double                                                 'highest validvalue of the fitted curve
    Private _expression As ExpressionBase
    Private _fittingSuccessful As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' Calibration Items as a SortedCollection
    ''' </summary>
    Public ReadOnly Property CalibrationItemSet() As SortedCollection
        Get
            Return (_calibrationItemSet)
        End Get
    End Property
    ''' <summary>
    ''' Type of Calibration Item Set: either Sample or Reference
    ''' </summary>
    Public ReadOnly Property Type() As CycleASP
        Get
            Return (_type)
        End Get
    End Property
    ''' <summary>
    ''' expression of fitted curve
    ''' </summary>
    Public ReadOnly Property BChart5Expression() As String
        Get
            ' Before Fit or the Expression setter assigns an expression, _expression is
            ' Nothing and reading this property throws.
            Return (_expression.BChart5Expression)
        End Get
    End Property
    ''' <summary>
    ''' parts of fitted curve
    ''' </summary>
    Friend Property Expression() As ExpressionBase
        Get
            Return (_expression)
        End Get
        Set(ByVal value As ExpressionBase)
            _expression = value
        End Set
    End Property
    ''' <summary>
    ''' Indicates if the Calibration Curve Item haring this property set to is to be inclued in the fitting
    ''' </summary>
    Public Property Included() As Boolean
        Get
            Return (_included)
        End Get
        Set(ByVal value As Boolean)
            _included = value
        End Set
    End Property
    ''' <summary>
    ''' lowest value of calibration task
    ''' </summary>
    Public Property MinValue() As Double
        Get
            Return (_minValue)
        End Get
        Set(ByVal value As Double)
            _minValue = value
        End Set
    End Property
    ''' <summary>
    ''' highest value of calibration task
    ''' </summary>
    Public Property MaxValue() As Double
        Get
            Return (_maxValue)
        End Get
        Set(ByVal value As Double)
            _maxValue = value
        End Set
    End Property
    ''' <summary>
    ''' Chi2 value (only available for 4 parameter fit)
    ''' </summary>
    Friend ReadOnly Property Chi2() As Double
        Get
            ' A linear fit, or no fit yet (_expression is Nothing), gives NaN, so callers must
            ' test with Double.IsNaN rather than compare.
            If TypeOf (_expression) Is FourParameterExpression Then
                Chi2 = CType(_expression, FourParameterExpression).Chi2
            Else
                Chi2 = Double.NaN
            End If
        End Get
    End Property
    Friend Property FittingSuccessful() As Boolean
        Get
            Return _fittingSuccessful
        End Get
        Set(ByVal value As Boolean)
            _fittingSuccessful = value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Creates a new Calibration Item Set of the given type
    ''' </summary>
    Public Sub New(ByVal type As CycleASP, Optional ByVal included As Boolean = True)
        MyBase.New()
        _type = type
        ' Overrides the field initializer, so a curve can be created already excluded from the
        ' fit.
        _included = included
    End Sub
    ''' <summary>
    ''' Creates a new Calibration Item Set
    ''' </summary>
    Public Sub New()
        ' _type keeps its default enum value and _included keeps True from its field
        ' initializer.
        MyBase.New()
    End Sub
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Adds a new Calibration Item to the Calibration Item Set
    ''' </summary>
    ''' <remarks>
    ''' Items are sorted according to the ordering of their cyclenumbers.
    ''' </remarks>
    Public Sub AddCalibrationItem(ByVal theCyclenumber As String, ByVal theCalibrationItem As CalibrationItem)
        _calibrationItemSet.Add(theCyclenumber, theCalibrationItem)
    End Sub
    ''' <summary>
    ''' Keeps the items sorted according to their cyclenumbers.
    ''' </summary>
    Public Sub SortCalibrationItems()
        _calibrationItemSet.Items.Sort()
    End Sub
    ''' <summary>
    ''' Creates a clone of this Calibration Item Set
    ''' </summary>
    ''' <returns>
    ''' The cloned Calibration Item Set
    ''' </returns>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newCalibrationCurveItem As New CalibrationCurveItem()

        Try
            newCalibrationCurveItem._calibrationItemSet = CType(_calibrationItemSet.Clone(), SortedCollection)
            newCalibrationCurveItem._type = _type
            newCalibrationCurveItem._parameterNames = CType(_parameterNames.Clone(), ArrayList)
            newCalibrationCurveItem._included = _included
            newCalibrationCurveItem._parameterValues = CType(_parameterValues.Clone(), ArrayList)
            ' The clone gets the same reference as this item rather than a new expression,
            ' while the collections above are cloned.
            newCalibrationCurveItem._expression = _expression
            newCalibrationCurveItem._minValue = _minValue
            ' _fittingSuccessful is copied as well, so the clone reports the same fit result.
            newCalibrationCurveItem._maxValue = _maxValue
            newCalibrationCurveItem._fittingSuccessful = _fittingSuccessful
        Catch ex As Exception
            ' After the dialog the partly filled clone is still returned, with every field not
            ' yet set at its default.
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try

        Return (newCalibrationCurveItem)
    End Function
#End Region

#Region "private methods"
    ''' <summary>
    ''' function fits the parameters using the x,y-Values and the fitting function specified in the evaluation method 
    ''' </summary>
    ''' <param name="xValues">x values</param>
    ''' <param name="yValues">y values</param>
    ''' <param name="fittingFunction">fitting function</param>
    Friend Sub Fit(ByVal xValues As Double(), ByVal yValues As Double(), ByVal fittingFunction As String)
        Try
            ' The names are matched exactly; any other string leaves the previous Expression
            ' in place and still reaches the success flag below.
            If fittingFunction = "Linear" Then
                Expression = New LinearRegressionExpression()
                Expression.Fit(xValues, yValues)
            ElseIf fittingFunction = "4 Parameter" Then
                Expression = New FourParameterExpression()
                Expression.Fit(xValues, yValues)
            End If
            ' Reached only if the chosen Fit call returned without throwing.
            _fittingSuccessful = True
        Catch err As SolratoMathException
            ' Only the no-solution case becomes a False result; every other math exception,
            ' and any exception of another type, leaves this method.
            If err.Type = SolratoMathExceptionType.FittingFailed Then
                _fittingSuccessful = False
            Else
                Throw err
            End If
        End Try
    End Sub
#End Region

End Class
