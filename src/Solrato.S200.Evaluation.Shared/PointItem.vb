' PointItem wraps a ReportPointItem as a chart point with an integer X and a double Y. Cycle, file
' and curve data are read through the report point's Curve and Cycle. Inclusion is decided by an
' optional ICycleIsIncluded provider, falling back to the cycle's own flag. Sample name and
' concentration come from the curve's keywords on first read and are cached in fields. Points sort
' ascending by YValue, and Clone copies the cached values as they stand.
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports System.Globalization

Public Class PointItem
    Implements IComparable
    Implements ICloneable

    Private _yValue As Double
    Private _xValue As Integer
    Private _reportPoint As ReportPointItem
    Private _isValid As Boolean
    Private _toolTip As String
    Private _sampleName As String
    Private _conc As Double
    Private _CycleIsIncludedInfoProvider As ICycleIsIncluded

    Public Sub New(ByVal cycleIsIncludedInfoProvider As ICycleIsIncluded, ByVal reportPoint As ReportPointItem)
        Me.CycleIsIncludedInfoProvider = cycleIsIncludedInfoProvider
        _reportPoint = reportPoint
        ' New points start valid; only the IsValid setter changes this.
        _isValid = True
    End Sub

    Protected Property CycleIsIncludedInfoProvider() As ICycleIsIncluded
        Get
            Return _CycleIsIncludedInfoProvider
        End Get
        Set(ByVal value As ICycleIsIncluded)
            _CycleIsIncludedInfoProvider = value
        End Set
    End Property

    Friend ReadOnly Property ReportPoint() As ReportPointItem
        Get
            Return _reportPoint
        End Get
    End Property

    Public Property IsValid() As Boolean
        Get
            Return _isValid
        End Get
        Set(ByVal value As Boolean)
            _isValid = value
        End Set
    End Property

    Public ReadOnly Property CycleNumber() As Integer
        Get
            Return _reportPoint.Curve.Cycle.CycleNumber
        End Get
    End Property

    Public ReadOnly Property CycleASP() As CycleASP
        Get
            Return _reportPoint.Curve.Cycle.CycleASP
        End Get
    End Property

    Public ReadOnly Property IsIncluded() As Boolean
        Get
            ' With no report point the point always counts as included, so this check comes before
            ' any use of the cycle.
            If _reportPoint Is Nothing Then
                Return True
            End If

            If CycleIsIncludedInfoProvider Is Nothing Then
                Return _reportPoint.Curve.Cycle.IsIncluded
            End If

            ' When a provider is set, its answer for this file and cycle number wins over the
            ' cycle's own IsIncluded flag.
            Return CycleIsIncludedInfoProvider.IsCycleIncluded(_reportPoint.Curve.Cycle.FileNumber, _reportPoint.Curve.Cycle.CycleNumber)
        End Get
    End Property

    Public ReadOnly Property Curve() As CurveItem
        Get
            Return _reportPoint.Curve
        End Get
    End Property

    Public ReadOnly Property CurveName() As String
        Get
            Return _reportPoint.Curve.Name
        End Get
    End Property

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return _reportPoint.Curve.Cycle.FileNumber
        End Get
    End Property

    Public Property XValue() As Integer
        Get
            Return _xValue
        End Get
        Set(ByVal value As Integer)
            _xValue = value
        End Set
    End Property

    Public Property YValue() As Double
        Get
            Return _yValue
        End Get
        Set(ByVal value As Double)
            _yValue = value
        End Set
    End Property

    Public Property ToolTip() As String
        Get
            ' The getter appends a new line and "Y = " with the current Y value, so assigning
            ' ToolTip from its own getter would add the Y line twice.
            Return _toolTip & Environment.NewLine & "Y = " & _yValue.ToString
        End Get
        Set(ByVal value As String)
            _toolTip = value
        End Set
    End Property

    Public ReadOnly Property SampleName() As String
        Get
            ' In VB, comparing a string to Nothing also matches "", so a missing Sample keyword
            ' (which yields "") is looked up again on every read.
            If _sampleName = Nothing Then
                _sampleName = GetSampleName()
            End If
            Return _sampleName
        End Get
    End Property

    Public ReadOnly Property Conc() As Double
        Get
            ' NaN never equals 0, so a missing or unparsable concentration is cached as NaN and
            ' not re-read, while a header value of exactly 0 is read again on each access.
            If _conc.Equals(0) Then ' 0 indicates Conc value is not taken from header.
                _conc = Getconc()
            End If
            Return _conc
        End Get
    End Property


    Private Function GetSampleName() As String
        Dim item As KeywordItem = Curve.GetKeyword(KeywordType.Sample)

        If Not item Is Nothing Then
            Return item.Value
        End If

        Return ""
    End Function

    Private Function Getconc() As Double
        Dim item As KeywordItem = Curve.GetKeyword(KeywordType.ANALYTE_CONC)

        If Not item Is Nothing AndAlso item.Value <> "" Then
            Dim outdouble As Double
            ' Invariant culture with Float style: "1.5e3" gives 1500, while "1,5" fails and yields
            ' NaN.
            If Double.TryParse(item.Value, NumberStyles.Float, NumberFormatInfo.InvariantInfo, outdouble) Then
                Return outdouble
            Else
                Return Double.NaN
            End If
        End If
        Return Double.NaN
    End Function

#Region "IComparable Implementation"
    ''' <summary>
    ''' Points are ordered by YValue only. For example, Me.YValue = 2 and other = 5 gives -1, so Me
    ''' sorts first.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        Dim otherItem As PointItem

        ' A non-PointItem argument throws SolratoException. Nothing passes the cast and fails
        ' below as "Failed to sort ascending".
        Try
            otherItem = CType(obj, PointItem)
        Catch ex As Exception
            Throw New SolratoException("Invalid object type", ex)
        End Try

        Try
            ' If either Y is NaN, both comparisons are false and the items compare equal.
            If otherItem.YValue > Me.YValue Then
                Return -1
            ElseIf otherItem.YValue < Me.YValue Then
                Return 1
            End If

            Return 0
        Catch ex As Exception
            Throw New SolratoException("Failed to sort ascending", ex)
        End Try

    End Function
#End Region

#Region "ICloneable implementation"
    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' The initializer can set private fields because it runs inside the class. It copies the
        ' cached sample name and concentration, so a clone whose source was already read does not
        ' look up the keywords again.
        Return New PointItem(CycleIsIncludedInfoProvider, _reportPoint) With {._reportPoint = _reportPoint, _
                                                                              ._yValue = _yValue, _
                                                                              ._xValue = _xValue, _
                                                                              ._toolTip = _toolTip, _
                                                                              ._isValid = _isValid, _
                                                                              ._sampleName = _sampleName, _
                                                                              ._conc = _conc}
    End Function
#End Region

End Class
