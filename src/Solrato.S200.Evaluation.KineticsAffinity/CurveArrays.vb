''' <summary>
''' A class containing x and y arrays
''' </summary>
Public Class CurveArrays
    Implements ICloneable

    Public Property XArray() As Single()
    Public Property YArray() As Single()

#Region "ICloneable Members"

    ''' <summary>
    ''' Does a deep copy of this CurveArrays
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Array Clone is shallow, but Single elements are values, so the copy is independent. Both
        ' arrays must be set or Clone throws.
        Dim curve As New CurveArrays
        curve.XArray = CType(Me.XArray.Clone, Single())
        curve.YArray = CType(Me.YArray.Clone, Single())
        Return curve
    End Function

#End Region

End Class
