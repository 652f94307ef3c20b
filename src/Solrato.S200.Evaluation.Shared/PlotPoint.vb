' Chart point used to plot curve data. It extends the BchartLib point item with file and cycle
' identity, curve and series names, keyword and report metadata, a number format and a flag
' marking it discarded in adjustment. The constructor fixes display defaults, the Tag and the sort
' order. SetXValues and SetYValue then place the point, and setting Color also updates the chart
' style. CompareTo lets lists of points be sorted by y according to the sort order given at
' construction.
Imports BchartLib

''' <summary>
''' Point class for Afc
''' </summary>
Public Class PlotPoint
    Inherits bcPointItemClass
    Implements IComparable

    Private _fileNumber As Integer
    Private _cycleNumber As Integer
    Private _curveName As String
    Private _defaultXValue As Single
    Private _sortedXValue As Single
    Private _color As Color
    Private _reportPointName As String
    Private _seriesName As String
    Private _keywordKey As String
    Private _keyWordValue As String
    Private _isKeyWordNumerical As Boolean
    Private _numberFormat As ValueFormat
    Private _sortOrder As SortOrder
    Private _discardedInAdjustment As Boolean


    ''' <summary>
    ''' Sets chart display defaults and a Tag of CycleName plus curve name; for example, file 2,
    ''' cycle 7, curve A gives "2-7:A". The sort order fixed here governs CompareTo.
    ''' </summary>
    Public Sub New(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, _
                    Optional ByVal sortOrder As SortOrder = SortOrder.AsDefined)
        _fileNumber = fileNumber
        _cycleNumber = cycleNumber
        _curveName = curveName
        _sortOrder = sortOrder
        _discardedInAdjustment = False

        Me.ItemData = 1
        Me.LabelOrientation = 270
        Me.LabelPlacement = 1
        Me.Style.MarkerStyle = 6
        Me.Style.Size = 15
        Me.AllowExport = -1
        Me.Tag = Me.CycleName + ":" + _curveName
    End Sub

    Public Property NumberFormat() As ValueFormat
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As ValueFormat)
            _numberFormat = value
        End Set
    End Property

    Public Property IsKeyWordNumerical() As Boolean
        Get
            Return _isKeyWordNumerical
        End Get
        Set(ByVal value As Boolean)
            _isKeyWordNumerical = value
        End Set
    End Property

    Public ReadOnly Property CycleNumber() As Integer
        Get
            Return _cycleNumber
        End Get
    End Property

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the keyword value.
    ''' </summary>
    ''' <value>The key word value.</value>
    Public Property KeyWordValue() As String
        Get
            Return _keyWordValue
        End Get
        Set(ByVal value As String)
            _keyWordValue = value
        End Set
    End Property

    Public Property KeywordKey() As String
        Get
            Return _keywordKey
        End Get
        Set(ByVal value As String)
            _keywordKey = value
        End Set
    End Property

    Public Property SeriesName() As String
        Get
            Return _seriesName
        End Get
        Set(ByVal value As String)
            _seriesName = value
        End Set
    End Property

    ''' <summary>
    ''' Joins the file and cycle numbers with a dash, so file 3, cycle 12 gives "3-12".
    ''' </summary>
    Public ReadOnly Property CycleName() As String
        Get
            Return _fileNumber.ToString + "-" + _cycleNumber.ToString
        End Get
    End Property

    Public ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property

    ''' <summary>
    ''' Kept separately from DefaultXValue; nothing in this class assigns it.
    ''' </summary>
    Friend Property SortedXValue() As Single
        Get
            Return _sortedXValue
        End Get
        Set(ByVal value As Single)
            _sortedXValue = value
        End Set
    End Property

    Public Property DefaultXValue() As Single
        Get
            Return _defaultXValue
        End Get
        Set(ByVal value As Single)
            _defaultXValue = value
        End Set
    End Property



    ''' <summary>
    ''' returns the color as ARGB
    ''' </summary>
    Friend ReadOnly Property ColorARGB() As Integer
        Get
            Return _color.ToArgb()
        End Get
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            ' Keeps the chart style in step with the color. RGB packs red in the low byte, so pure
            ' red gives 255 and pure blue gives 16711680.
            _color = value
            Me.Style.Color = Convert.ToUInt32(RGB(_color.R, _color.G, _color.B))
        End Set
    End Property

    Friend Property ReportPointName() As String
        Get
            Return _reportPointName
        End Get
        Set(ByVal value As String)
            _reportPointName = value
        End Set
    End Property

    Public Property DiscardedInAdjustment() As Boolean
        Get
            Return _discardedInAdjustment
        End Get
        Set(ByVal value As Boolean)
            _discardedInAdjustment = value
        End Set
    End Property

    ''' <summary>
    ''' Orders points by y, with cycle number as the tie-break. Ascending puts the lower y first and
    ''' Descending the higher y, but the cycle tie-break is ascending in both. Any other sort order,
    ''' such as the default AsDefined, reaches no Return, so the function yields 0 and all points
    ''' compare equal.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim otherPoint As PlotPoint
        Try
            ' An argument of another type is rethrown as SolratoException.
            otherPoint = DirectCast(obj, PlotPoint)
        Catch ex As Exception
            Throw New ExceptionManagement.SolratoException("Invalid object type", ex)
        End Try

        Select Case _sortOrder
            Case SortOrder.Ascending
                Try
                    ' For example, if this y is 2 and the other y is 5, the result is -1 and this
                    ' point sorts first.
                    If otherPoint.y > y Then Return -1
                    If otherPoint.y < y Then Return 1
                    If otherPoint.CycleNumber > Me.CycleNumber Then Return -1
                    If otherPoint.CycleNumber < Me.CycleNumber Then Return 1
                    Return 0
                Catch ex As Exception
                    Throw New ExceptionManagement.SolratoException("Failed to sort ascending", ex)
                End Try

            Case SortOrder.Descending
                Try
                    If otherPoint.y > y Then Return 1
                    If otherPoint.y < y Then Return -1
                    If otherPoint.CycleNumber > Me.CycleNumber Then Return -1
                    If otherPoint.CycleNumber < Me.CycleNumber Then Return 1
                    Return 0
                Catch ex As Exception
                    Throw New ExceptionManagement.SolratoException("Failed to sort descending", ex)
                End Try
        End Select

    End Function

    ''' <summary>
    ''' Stores the value both as DefaultXValue and as the plotted x, narrowed to Single.
    ''' </summary>
    Public Sub SetXValues(ByVal xReportPointValue As Double)
        DefaultXValue = CSng(xReportPointValue)
        x = Me.DefaultXValue
    End Sub

    ''' <summary>
    ''' Narrowed to Single; a NaN y here makes ControlCurve skip the point when drawing.
    ''' </summary>
    Public Sub SetYValue(ByVal yReportPointValue As Double)
        y = CSng(yReportPointValue)
    End Sub


End Class
