''' <summary>
''' Holds a value both as text and as a Double, each set independently and not kept in sync;
''' DoubleVal starts at 0 and StrValue at Nothing.
''' </summary>
Friend Class ReportDataRow
    Private _StrValue As String
    Private _DoubleVal As Double

    Public Property StrValue() As String
        Get
            Return _StrValue
        End Get
        Set(ByVal value As String)
            _StrValue = value
        End Set
    End Property

    Public Property DoubleVal() As Double
        Get
            Return _DoubleVal
        End Get
        Set(ByVal value As Double)
            _DoubleVal = value
        End Set
    End Property
End Class
