''' <summary>
''' Values are set only in the constructor, so an instance stays unchanged after it is created.
''' </summary>
Public Class ZoomParameters
    Private _zoomFactorX As Double
    Private _zoomPositionX As Double
    Private _zoomFactorY As Double
    Private _zoomPositionY As Double

    ''' <summary>
    ''' The constructor stores all four arguments with no range check, so zero, negative or NaN
    ''' factors are kept as given.
    ''' </summary>
    Public Sub New(ByVal zoomFactorX As Double, ByVal zoomPositionX As Double, ByVal zoomFactorY As Double, ByVal zoomPositionY As Double)
        _zoomFactorX = zoomFactorX
        _zoomPositionX = zoomPositionX
        _zoomFactorY = zoomFactorY
        _zoomPositionY = zoomPositionY
    End Sub

    ''' <summary>
    ''' These properties are Friend and have no setters, so only code in the same assembly can read
    ''' them, and a different zoom needs a new instance.
    ''' </summary>
    Friend ReadOnly Property ZoomFactorX() As Double
        Get
            Return _zoomFactorX
        End Get
    End Property

    Friend ReadOnly Property ZoomPositionX() As Double
        Get
            Return _zoomPositionX
        End Get
    End Property

    Friend ReadOnly Property ZoomFactorY() As Double
        Get
            Return _zoomFactorY
        End Get
    End Property

    Friend ReadOnly Property ZoomPositionY() As Double
        Get
            Return _zoomPositionY
        End Get
    End Property
End Class
