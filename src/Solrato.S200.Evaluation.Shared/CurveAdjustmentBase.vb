''' <summary>
''' Represents a curve level blank subtraction of a report point.
''' </summary>
Public Class CurveAdjustmentBase

    Private _curveName As String
    Private _pointItems As List(Of PointItem)
    ''' <summary>
    ''' Derived classes fill this list, for example CaptureCurveAdjustment keeps one entry per item
    ''' in PointItems.
    ''' </summary>
    Private _pointItemsAdjusted As List(Of PointItem)
    Private _adjustmentBase As AdjustmentBase
    Private _isValid As Boolean
    Private _errorMessage As String

    ''' <summary>
    ''' Both lists are created empty here, and callers fill them through the references that the
    ''' read-only properties return.
    ''' </summary>
    Public Sub New(ByVal adjustmentBase As AdjustmentBase, ByVal curveName As String)
        _adjustmentBase = adjustmentBase
        _curveName = curveName
        _pointItems = New List(Of PointItem)
        _pointItemsAdjusted = New List(Of PointItem)
    End Sub

    Public Property IsValid() As Boolean
        Get
            Return _isValid
        End Get
        Set(ByVal value As Boolean)
            _isValid = value
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    Friend ReadOnly Property AdjustmentBase() As AdjustmentBase
        Get
            Return _adjustmentBase
        End Get
    End Property
    Public ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property
    Public ReadOnly Property PointItems() As List(Of PointItem)
        Get
            Return _pointItems
        End Get
    End Property

    Public ReadOnly Property PointItemsAdjusted() As List(Of PointItem)
        Get
            Return _pointItemsAdjusted
        End Get
    End Property

    Public Function GetPointItem(ByVal cycleId As Integer) As PointItem
        ' Matches on cycle number alone, so when points from several files share a cycle number,
        ' the first in list order wins; Nothing when none match.
        Return _pointItems.Where(Function(point) point.CycleNumber = cycleId).Select(Function(point) point).FirstOrDefault
    End Function

    Public Function GetAdjustedPointItem(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As PointItem
        ' Matches file and cycle together and returns Nothing when there is no adjusted point yet,
        ' for instance before an adjustment has run.
        Return PointItemsAdjusted.Where(Function(point) point.FileNumber = fileNumber AndAlso point.CycleNumber = cycleNumber).Select(Function(point) point).FirstOrDefault
    End Function

End Class
