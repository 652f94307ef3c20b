''' <summary>
''' Identifies a cycle by its file number and cycle number, sorting first by file and then by cycle,
''' and counting two identifiers as equal only when both numbers match.
''' </summary>
Public Class CycleId
    Implements IComparable(Of CycleId)
    Implements IEquatable(Of CycleId)

    Private _fileNumber As Integer
    Private _cycleNumber As Integer

    Public Sub New(ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
        _fileNumber = fileNumber
        _cycleNumber = cycleNumber
    End Sub

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
    End Property

    Public ReadOnly Property CycleNumber() As Integer
        Get
            Return _cycleNumber
        End Get
    End Property

    ''' <summary>
    ''' The file number decides the order first, so (1,5) sorts before (2,1); only for the same
    ''' file, as with (2,3) and (2,7), does the cycle number decide.
    ''' </summary>
    Friend Function CompareTo(ByVal other As CycleId) As Integer Implements IComparable(Of CycleId).CompareTo
        If _fileNumber <> other._fileNumber Then
            Return _fileNumber.CompareTo(other._fileNumber)
        End If

        Return _cycleNumber.CompareTo(other._cycleNumber)
    End Function

    ''' <summary>
    ''' Gives a separate instance with the same two numbers, which compares equal to this one but is
    ''' a different reference.
    ''' </summary>
    Friend Function Clone() As CycleId
        Return New CycleId(_fileNumber, _cycleNumber)
    End Function

    Public Overloads Function Equals(ByVal other As CycleId) As Boolean Implements IEquatable(Of CycleId).Equals
        Return _fileNumber = other._fileNumber And _cycleNumber = other._cycleNumber
    End Function

End Class
