' Carries the x range, file number, cycle number and name of one curve, and its Key property turns
' the file and cycle numbers into a single "file-cycle" text and back.
Imports System

'''  Used for getting Curve property in the EventArgs
Friend Class CurveProperty

#Region "Property"

    Private _fromX As Double
    Friend Property FromX() As Double
        Get
            Return _fromX
        End Get
        Set(ByVal Value As Double)
            _fromX = Value
        End Set
    End Property


    Private _toX As Double
    Friend Property ToX() As Double
        Get
            Return _toX
        End Get
        Set(ByVal Value As Double)
            _toX = Value
        End Set
    End Property

    Private _fileNumber As Integer
    Friend Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
        Set(ByVal Value As Integer)
            _fileNumber = Value
        End Set
    End Property

    Private _cycleNumber As Integer
    Friend Property CycleNumber() As Integer
        Get
            Return _cycleNumber
        End Get
        Set(ByVal Value As Integer)
            _cycleNumber = Value
        End Set
    End Property

    Private _curveName As String
    Friend Property CurveName() As String
        Get
            Return _curveName
        End Get
        Set(ByVal Value As String)
            _curveName = Value
        End Set
    End Property

    ''' <summary>
    ''' Key has no field of its own, so setting it overwrites FileNumber and CycleNumber.
    ''' </summary>
    Friend Property Key() As String
        Get
            ' For example, file 2 and cycle 5 give "2-5".
            Return CStr(_fileNumber) & "-" & _cycleNumber
        End Get
        Set(ByVal Value As String)
            ' The text is split at the first hyphen, so "2-5" sets file 2 and cycle 5. Text
            ' without a hyphen, or with non-numeric parts, throws instead of setting anything.
            Dim index As Integer = Value.IndexOf("-")
            _fileNumber = Int32.Parse(Value.Substring(0, index))
            _cycleNumber = Int32.Parse(Value.Substring(index + 1))
        End Set
    End Property

#End Region


End Class
