''' <summary>
''' Has no Equals override, so matching by value needs GroupByKeyItemComparer. Until set, the
''' strings are Nothing.
''' </summary>
Public Class GroupByKeyItem
    ''' <summary>
    ''' File and Cycle stay 0 until set, and the setters accept any Integer, negatives included,
    ''' without checks.
    ''' </summary>
    Private _file As Integer
    Private _cycle As Integer
    Private _reportPoint As String
    Private _sampleName As String
    Private _curve As String

    ''' <summary>
    ''' Unlike ColumnItem's members, these properties are Public, so code outside the assembly can
    ''' read and change every key part.
    ''' </summary>
    Public Property File() As Integer
        Get
            Return _file
        End Get
        Set(ByVal value As Integer)
            _file = value
        End Set
    End Property

    Public Property Cycle() As Integer
        Get
            Return _cycle
        End Get
        Set(ByVal value As Integer)
            _cycle = value
        End Set
    End Property

    ''' <summary>
    ''' The string setters store exactly what they are given, so an empty string and Nothing remain
    ''' different values.
    ''' </summary>
    Public Property ReportPoint() As String
        Get
            Return _reportPoint
        End Get
        Set(ByVal value As String)
            _reportPoint = value
        End Set
    End Property

    Public Property SampleName() As String
        Get
            Return _sampleName
        End Get
        Set(ByVal value As String)
            _sampleName = value
        End Set
    End Property

    Public Property Curve() As String
        Get
            Return _curve
        End Get
        Set(ByVal value As String)
            _curve = value
        End Set
    End Property
End Class
