''' <summary>
''' Holds one point for a plot: its X and Y coordinates, a label, an integer identifier, an
''' inclusion flag and an arbitrary attached object. The constructor sets every value, and each
''' stays writable afterwards through plain properties with no validation or change notification.
''' </summary>
Public Class PlotItem
    Private _X As Double
    Private _Y As Double
    Private _Text As String
    Private _Id As Integer
    ''' <summary>
    ''' Untyped payload carried with the point; this class never reads it, so callers must cast it
    ''' back themselves.
    ''' </summary>
    Private _Tag As Object
    Private _IsIncluded As Boolean

    Public Property X() As Double
        Get
            Return _X
        End Get
        Set(ByVal value As Double)
            _X = value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return _Y
        End Get
        Set(ByVal value As Double)
            _Y = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return _Tag
        End Get
        Set(ByVal value As Object)
            _Tag = value
        End Set
    End Property

    Public Property IsIncluded() As Boolean
        Get
            Return _IsIncluded
        End Get
        Set(ByVal value As Boolean)
            _IsIncluded = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter order differs from the field order: isIncluded comes before tag, so positional
    ''' calls pass the Boolean fifth and the object last.
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal id As Integer, ByVal isIncluded As Boolean, ByVal tag As Object)
        Me.X = x
        Me.Y = y
        Me.Text = text
        Me.Id = id
        Me.IsIncluded = isIncluded
        Me.Tag = tag
    End Sub
End Class
