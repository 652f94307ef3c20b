' Wraps a single chart marker from the charting library and carries the file number, cycle number
' and curve name that identify where its value came from. The constructor fixes the marker's look:
' a horizontal label at the item and a size-15 diamond. It also builds the point's Tag from those
' identifiers. The properties are mostly plain stored values for keyword, series, report and
' x-axis data. Only the Color setter also pushes its value into the base chart style.
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules

Friend Class PlotPoint
    Inherits BchartLib.bcPointItemClass

    ''' <summary>
    ''' DecimalValue is 0, so a new point's NumberFormat reads as DecimalValue until it is set.
    ''' </summary>
    Friend Enum ValueFormat
        DecimalValue = 0
        None = 1
    End Enum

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

    ''' <summary>
    ''' The three fields must be assigned before the Tag line, because CycleName reads them; file 3,
    ''' cycle 7 and curve "Voltage" give the Tag "3-7:Voltage".
    ''' </summary>
    Public Sub New(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String)
        _fileNumber = fileNumber
        _cycleNumber = cycleNumber
        _curveName = curveName

        MyBase.ItemData = 1
        MyBase.LabelOrientation = BchartLib.piLabelOrientation.oHorizontal
        MyBase.LabelPlacement = BchartLib.piLabelPlacement.lpAtItem
        ' Style is cast to IbcPointStyle to reach the marker settings, and the same cast is reused
        ' in the Color setter.
        CType(MyBase.Style, BchartLib.IbcPointStyle).MarkerStyle = BchartLib.psMarkerStyle.dtDiamond
        CType(MyBase.Style, BchartLib.IbcPointStyle).Size = 15
        MyBase.AllowExport = -1
        MyBase.Tag = Me.CycleName & ":" & _curveName
    End Sub

    Friend Property NumberFormat() As ValueFormat
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As ValueFormat)
            _numberFormat = value
        End Set
    End Property

    Friend Property IsKeyWordNumerical() As Boolean
        Get
            Return _isKeyWordNumerical
        End Get
        Set(ByVal value As Boolean)
            _isKeyWordNumerical = value
        End Set
    End Property

    Friend ReadOnly Property CycleNumber() As Integer
        Get
            Return Me._cycleNumber
        End Get
    End Property

    Friend ReadOnly Property FileNumber() As Integer
        Get
            Return Me._fileNumber
        End Get
    End Property

    Friend Property KeyWordValue() As String
        Get
            Return _keyWordValue
        End Get
        Set(ByVal value As String)
            _keyWordValue = value
        End Set
    End Property

    Friend Property KeywordKey() As String
        Get
            Return _keywordKey
        End Get
        Set(ByVal value As String)
            _keywordKey = value
        End Set
    End Property

    Friend Property SeriesName() As String
        Get
            Return _seriesName
        End Get
        Set(ByVal value As String)
            _seriesName = value
        End Set
    End Property

    Friend ReadOnly Property CycleName() As String
        Get
            ' The numbers are joined with a hyphen without padding, so file 12, cycle 3 yields
            ' "12-3".
            Return Me._fileNumber.ToString & "-" & Me._cycleNumber.ToString

        End Get
    End Property

    Friend ReadOnly Property CurveName() As String
        Get
            Return Me._curveName
        End Get
    End Property

    ''' <summary>
    ''' SortedXValue and DefaultXValue are stored separately, and nothing in this class derives one
    ''' from the other.
    ''' </summary>
    Friend Property SortedXValue() As Single
        Get
            Return Me._sortedXValue
        End Get
        Set(ByVal Value As Single)
            Me._sortedXValue = Value
        End Set
    End Property

    Friend Property DefaultXValue() As Single
        Get
            Return Me._defaultXValue
        End Get
        Set(ByVal Value As Single)
            Me._defaultXValue = Value
        End Set
    End Property

    ''' <summary>
    ''' This value keeps the alpha channel, which the chart style set in the Color setter does not
    ''' receive.
    ''' </summary>
    Friend ReadOnly Property ColorARGB() As Integer
        Get
            Return _color.ToArgb
        End Get
    End Property

    Friend Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            Me._color = value
            ' VB's RGB packs red into the low byte as R + G*256 + B*65536 and drops alpha, so
            ' opaque red (255,0,0) becomes 255 before the UInt32 conversion.
            CType(MyBase.Style, BchartLib.IbcPointStyle).Color = System.Convert.ToUInt32(RGB(_color.R, _color.G, _color.B))
        End Set
    End Property

    Friend Property ReportPointName() As String
        Get
            Return _reportPointName
        End Get
        Set(ByVal Value As String)
            _reportPointName = Value
        End Set
    End Property
End Class
