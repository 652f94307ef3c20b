''' <summary>
''' This class holds information of cursors on Kinetics curve on Vertical direction
''' </summary>
Public Class VerticalCursorItem
    ''' <summary>
    ''' All four values are stored as passed and cannot change afterwards, since the fields are
    ''' ReadOnly and set only in the constructor.
    ''' </summary>
    Private ReadOnly _id As Integer
    Private ReadOnly _originalX As Double
    ''' <summary>
    ''' MinX and MaxX are kept beside OriginalX rather than derived from it, so one item carries
    ''' both the cursor's starting position and its range.
    ''' </summary>
    Private ReadOnly _minX As Double
    Private ReadOnly _maxX As Double

    Public ReadOnly Property Id() As Integer
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property OriginalX() As Double
        Get
            Return _originalX
        End Get
    End Property

    Public ReadOnly Property MinX() As Double
        Get
            Return _minX
        End Get
    End Property

    Public ReadOnly Property MaxX() As Double
        Get
            Return _maxX
        End Get
    End Property

    Public Sub New(ByVal id As Integer, ByVal originalX As Double, _
                   ByVal minX As Double, ByVal maxX As Double)
        _id = id
        _originalX = originalX
        _minX = minX
        _maxX = maxX
    End Sub
End Class
