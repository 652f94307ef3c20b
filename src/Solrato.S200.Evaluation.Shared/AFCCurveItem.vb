''' <summary>
''' Represents an Cycle point of an ADC sensogram 
''' </summary>
''' <remarks></remarks>
Public Class AFCCurveItem

    ''' <summary>
    ''' Cycle number, filled by initalize from the original point's x and read back through Cycle.
    ''' </summary>
    Private _xValue As Integer
    Private _yOriginal As Single
    Private _yAdjusted As Single
    Private _curveName As String
    Private _sampleName As String
    Private _valid As Boolean
    Private _isControlSample As Boolean
    Private _cycleIncluded As Boolean
    ''' <summary>
    ''' The caller supplies the original point; the adjusted point stays Nothing until
    ''' LoadAdjustedValue builds it.
    ''' </summary>
    Private _plotPointOriginal As PlotPoint
    Private _plotPointAdjusted As PlotPoint


    Public Property PlotPointOriginal() As PlotPoint
        Get
            Return _plotPointOriginal
        End Get
        Set(ByVal value As PlotPoint)
            _plotPointOriginal = value
        End Set
    End Property

    Public ReadOnly Property PlotPointAdjusted() As PlotPoint
        Get
            Return _plotPointAdjusted
        End Get
    End Property

    Public Property IsControlSample() As Boolean
        Get
            Return _isControlSample
        End Get
        Set(ByVal value As Boolean)
            _isControlSample = value
        End Set
    End Property

    Public Property Valid() As Boolean
        Get
            Return _valid
        End Get
        Set(ByVal value As Boolean)
            _valid = value
        End Set
    End Property

    Friend ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property

    ''' <summary>
    ''' Reads through PlotPointOriginal, so this throws if the original point has not been set.
    ''' </summary>
    Friend ReadOnly Property FileNumber() As Integer
        Get
            Return PlotPointOriginal.FileNumber
        End Get
    End Property

    Public Property SampleName() As String
        Get
            Return _sampleName
        End Get
        Set(ByVal value As String)
            _sampleName = value
        End Set
    End Property

    Friend ReadOnly Property Cycle() As Integer
        Get
            Return _xValue
        End Get
    End Property

    Public ReadOnly Property ResponseOriginal() As Single
        Get
            Return _yOriginal
        End Get
    End Property

    Public ReadOnly Property ResponseAdjusted() As Single
        Get
            Return _yAdjusted
        End Get
    End Property

    Public Property CycleIncluded() As Boolean
        Get
            Return _cycleIncluded
        End Get
        Set(ByVal value As Boolean)
            _cycleIncluded = value
        End Set
    End Property

    ''' <summary>
    ''' Must run after PlotPointOriginal is set. CInt rounds half to even, e.g. x = 2.5 gives cycle
    ''' 2.
    ''' </summary>
    Friend Sub initalize()

        _curveName = _plotPointOriginal.CurveName
        ' CInt rounds to the nearest whole number, so a fractional x such as 3.4 becomes cycle 3.
        _xValue = CInt(_plotPointOriginal.x)
        _yOriginal = _plotPointOriginal.y
        ' A freshly initialized item starts out valid, and LoadAdjustedValue clears the flag if
        ' building the adjusted point fails.
        _valid = True
    End Sub


    ''' <summary>
    ''' creates and initializes an AdjustedPoint
    ''' </summary>
    ''' <param name="adjustedValue">adjusted value</param>
    ''' <remarks></remarks>
    Friend Sub LoadAdjustedValue(ByVal adjustedValue As Single)
        ' Any exception here is swallowed and turned into an invalid item. _yAdjusted then keeps
        ' whatever value it had before.
        Try
            ' Cycle comes from initalize, so initalize must run first.
            _plotPointAdjusted = New PlotPoint(PlotPointOriginal.FileNumber, Cycle, PlotPointOriginal.CurveName)
            _plotPointAdjusted.DefaultXValue = PlotPointOriginal.DefaultXValue
            ' The rounded Cycle goes to the constructor, but x is then copied unrounded from the
            ' original, e.g. 2.5 rather than 2.
            _plotPointAdjusted.x = PlotPointOriginal.x
            _plotPointAdjusted.Data.Label = PlotPointOriginal.Data.Label
            _plotPointAdjusted.LabelVisible = PlotPointOriginal.LabelVisible
            _plotPointAdjusted.y = adjustedValue
            ' The plot point's y and _yAdjusted get the same value, so ResponseAdjusted matches
            ' the drawn adjusted point.
            _yAdjusted = adjustedValue
        Catch ex As Exception
            _valid = False
        End Try
    End Sub

End Class
