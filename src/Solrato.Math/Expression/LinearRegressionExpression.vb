' Fits a straight line y = a*x + b to paired data by ordinary least squares and keeps the fit
' statistics: slope, intercept, their standard errors, the squared correlation coefficient and the
' residual standard deviation. Fit computes all of them from running sums and then registers the
' slope and intercept as the parameters a and b of the base expression a*x+b. EstimateX inverts
' the line for a given y. Clone, ToXML and the XmlSection constructor carry the six statistics
' alongside the base-class state.
Imports System.Xml
Imports System.Text
Imports System.Globalization
Imports Solrato.XmlManagement

Namespace Expression
  Public Class LinearRegressionExpression
    Inherits ExpressionBase

#Region "Member variables"
    Private _slope As Double
    Private _slopeSD As Double
    Private _intercept As Double
    Private _interceptSD As Double
    Private _corrCoefficient As Double
    Private _LRSD As Double
#End Region

#Region "Constants"
    Private Const _LINEAR_EXPRESSION As String = "a*x+b"
    Private Const _LINEAR_VARIABLE As String = "x"

    Private Const _A As String = "a"
    Private Const _B As String = "b"

#End Region 'Constants

#Region "Constructors"

    Public Sub New()
      MyBase.New(_LINEAR_EXPRESSION, _LINEAR_VARIABLE)
      _slope = Double.NaN
      _slopeSD = Double.NaN
      _intercept = Double.NaN
      _interceptSD = Double.NaN
      _corrCoefficient = Double.NaN
      _LRSD = Double.NaN
    End Sub

    ''' <summary>
    ''' The statistics are attributes of the outer section, while the base part comes from a nested
    ''' section named Expression, the layout that ToXML writes. Any value that fails to parse
    ''' becomes NaN.
    ''' </summary>
    Public Sub New(ByVal xmlSection As XmlSection)
      MyBase.New(xmlSection.GetSection("Expression"))

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_SLOPE), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _slope) Then
        _slope = Double.NaN
      End If

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_SLOPE_SD), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _slopeSD) Then
        _slopeSD = Double.NaN
      End If

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_INTERCEPT), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _intercept) Then
        _intercept = Double.NaN
      End If

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_INTERCEPT_SD), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _interceptSD) Then
        _interceptSD = Double.NaN
      End If

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_CORR_COEFFICIENT), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _corrCoefficient) Then
        _corrCoefficient = Double.NaN
      End If

      If Not Double.TryParse(xmlSection.GetString(XML_NODE_LRSD), System.Globalization.NumberStyles.Float, NumberFormatInfo.InvariantInfo, _LRSD) Then
        _LRSD = Double.NaN
      End If
    End Sub

#End Region 'Constructors

#Region "Fitting"

    Public Overrides Sub Fit(ByVal xArray As Double(), ByVal yArray As Double())
      Me.CheckArrays(xArray, yArray)

      Dim i As Integer
      Dim n As Integer = xArray.Length - 1
      Dim count As Integer = xArray.Length

      '1. Calculate sum of squares and sum of products
      '   Sxx = Sumof(x^2)-(Sumof(x)^2)/n, Syy = Sumof(y^2)-(Sumof(y)^2)/n and Sxy = Sumof(x*y)-(Sumof(x)*Sumof(y))/n
      Dim Sxx, Sxy, Syy, Sx, Sy, SumXX, SumYY, SumXY, SumX, SumY As Double
      For i = 0 To n
        SumX += xArray(i)
      Next i
      For i = 0 To n
        SumY += yArray(i)
      Next i
      For i = 0 To n
        SumXX += xArray(i) ^ 2
      Next i
      For i = 0 To n
        SumYY += yArray(i) ^ 2
      Next i
      For i = 0 To n
        SumXY += xArray(i) * yArray(i)
      Next i
      ' Example: x={1,2,3}, y={2,4,6} gives SumX=6, SumXX=14, Sxx=14-36/3=2, SumY=12, SumXY=28,
      ' Sxy=28-72/3=4. So slope=2 and intercept=(12-2*6)/3=0.
      Sxx = SumXX - SumX * SumX / count
      Syy = SumYY - SumY * SumY / count
      Sxy = SumXY - SumX * SumY / count

      '2. Calculate the regression coefficients in the linear regression equation
      '   Slope = Sxy/Sxx
      If Sxx <> 0 Then
        ' Sxx is 0 when all x values are equal, for example with a single point, and then both
        ' this branch and the slope branch throw FittingFailed before any parameter is added.
        _intercept = (SumY - ((Sxy / Sxx) * SumX)) / count
      Else
        Throw New SolratoMathException(SolratoMathExceptionType.FittingFailed, "A linear fitting could not be performed.")
      End If
      If Sxx <> 0 Then
        _slope = (Sxy / Sxx)
      Else
        Throw New SolratoMathException(SolratoMathExceptionType.FittingFailed, "A linear fitting could not be performed.")
      End If

      '3. Calculate the Standard Deviations for x (Sx) and y (Sy)
      If count - 1 <> 0 Then
        Sx = System.Math.Sqrt(Sxx / (count - 1))
        Sy = System.Math.Sqrt(Syy / (count - 1))
      End If

      '4. Calculate the linear correlation coefficient
      If (Sy <> 0) Then
        If (Sx <> 0) Then
          ' Pearson's r is Sxy/((count-1)*Sx*Sy), and squaring it gives R2 between 0 and 1. In the
          ' example above Sx = 1 and Sy = sqrt(8/2) = 2, so R2 = (4/(2*1*2))^2 = 1.
          _corrCoefficient = (Sxy / ((count - 1) * Sx * Sy)) ^ 2
        Else
          Throw New SolratoMathException(SolratoMathExceptionType.FittingFailed, "A linear fitting could not be performed.")
        End If
      Else
        ' When every y is equal, Sy is 0, the horizontal line fits exactly, and R2 is set to 1.
        ' For example, x={1,2,3} and y={5,5,5} give slope 0, intercept 5 and R2 1.
        _corrCoefficient = 1
      End If

      '5. Calculate the linear regression standard deviation
      If (count - 2) <> 0 Then
        ' With exactly two points no residual degree of freedom is left, so the Else branch sets
        ' all three deviations to NaN. Otherwise, Syy - Sxy^2/Sxx is the residual sum of squares
        ' taken from the sums.
        If Sxx <> 0 Then _LRSD = System.Math.Sqrt((Syy - Sxy * Sxy / Sxx) / (count - 2))
        Dim d As Double
        For i = 0 To n
          ' The residual sum of squares is also built directly from the fitted line, and S feeds
          ' both standard errors. In the example every residual is 0, so S, SlopeSD and
          ' InterceptSD are 0.
          d += (yArray(i) - _slope * xArray(i) - _intercept) * (yArray(i) - _slope * xArray(i) - _intercept)
        Next i
        Dim S As Double = System.Math.Sqrt(d / (count - 2))
        If System.Math.Sqrt(Sxx) <> 0 Then _slopeSD = S / System.Math.Sqrt(Sxx)
        ' For x={1,2,3} and S = 1 this gives sqrt(14/(3*2)), about 1.53.
        If (count * Sxx) <> 0 Then _interceptSD = S * System.Math.Sqrt(SumXX / (count * Sxx))
      Else
        _slopeSD = Double.NaN
        _interceptSD = Double.NaN
        _LRSD = Double.NaN
      End If

      ' NaN input values also end here: NaN passes the Sxx <> 0 tests and makes the slope NaN.
      If Double.IsNaN(_intercept) Or Double.IsNaN(_slope) Then
        Throw New SolratoMathException(SolratoMathExceptionType.FittingFailed, "A linear fitting could not be performed.")
      End If

      AddParameter(_A, _slope)
      AddParameter(_B, _intercept)
    End Sub

    Public Overrides Function EstimateX(ByVal y As Double, ByVal xStart As Double, ByVal xEnd As Double, ByRef xEst As Double) As Boolean
      ' Solves y = slope*x + intercept for x and accepts the result only inside [xStart, xEnd];
      ' otherwise xEst becomes NaN and False is returned. With slope 2 and intercept 0, y = 4
      ' gives 2, which fails for the range 0 to 1. A zero slope yields infinity or NaN, and NaN
      ' fails both comparisons.
      xEst = (y - _intercept) / _slope

      If (xEst >= xStart And xEst <= xEnd) Then
        Return True
      Else
        xEst = Double.NaN
        Return False
      End If
    End Function

#End Region 'Fitting

#Region "Methods"

    Public ReadOnly Property Slope() As Double
      Get
        Return _slope
      End Get
    End Property

    Public ReadOnly Property SlopeSD() As Double
      Get
        Return _slopeSD
      End Get
    End Property

    Public ReadOnly Property Intercept() As Double
      Get
        Return _intercept
      End Get
    End Property

    Public ReadOnly Property InterceptSD() As Double
      Get
        Return _interceptSD
      End Get
    End Property

    Public ReadOnly Property R2() As Double
      Get
        Return _corrCoefficient
      End Get
    End Property

    Public ReadOnly Property LRSD() As Double
      Get
        Return _LRSD
      End Get
    End Property

    Public Overrides Function Clone() As ExpressionBase
      ' The parameterless constructor sets the statistics to NaN, and CloneExpressionBase receives
      ' the new object before the six values are copied over them.
      Dim expressionBaseClone As New LinearRegressionExpression()
      CloneExpressionBase(expressionBaseClone)

      expressionBaseClone._slope = _slope
      expressionBaseClone._slopeSD = _slopeSD
      expressionBaseClone._intercept = _intercept
      expressionBaseClone._interceptSD = _interceptSD
      expressionBaseClone._corrCoefficient = _corrCoefficient
      expressionBaseClone._LRSD = _LRSD

      Return expressionBaseClone
    End Function

#End Region 'Methods

#Region "XML"
    Private Const XML_NODE_LINEAR_REGRESSION_EXPRESSION As String = "LinearRegression"
    Private Const XML_NODE_SLOPE As String = "Slope"
    Private Const XML_NODE_SLOPE_SD As String = "SlopeSD"
    Private Const XML_NODE_INTERCEPT As String = "Intercept"
    Private Const XML_NODE_INTERCEPT_SD As String = "InterceptSD"
    Private Const XML_NODE_CORR_COEFFICIENT As String = "CorrCoefficient"
    Private Const XML_NODE_LRSD As String = "LRSD"

    Public Function ToXML() As XmlSection
      Dim sect As New XmlSection("<Expression></Expression>")
      sect.AddAttribute("TYPE", XML_NODE_LINEAR_REGRESSION_EXPRESSION)

      sect.AddChildNode(XML_NODE_SLOPE, _slope.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_SLOPE_SD, _slopeSD.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_INTERCEPT, _intercept.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_INTERCEPT_SD, _interceptSD.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_CORR_COEFFICIENT, _corrCoefficient.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)
      sect.AddChildNode(XML_NODE_LRSD, _LRSD.ToString(NumberFormatInfo.InvariantInfo), XmlSectionValueNodeType.Attribute)

      sect.AddChildSection(MyBase.ToXML)
      Return sect
    End Function


#End Region 'XML

  End Class
End Namespace
