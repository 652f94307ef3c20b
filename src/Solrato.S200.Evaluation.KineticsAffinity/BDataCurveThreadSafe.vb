' Wraps a BDataCurve so that every member call runs inside a SyncLock on one lock object. Because
' that lock is Shared, all instances serialise against each other, not only calls on the same
' curve. This is also why GetOverlappingInterpolatedArrays can read another wrapper's curve while
' holding just this one lock. Dispose clears the inner curve, so no other member may be called
' afterwards, since each one dereferences that field.
Imports Solrato.Data.DataManagementBase

''' <summary>
''' Thread safe implementation of <see cref="BDataCurve"></see>.
''' </summary>
Public NotInheritable Class BDataCurveThreadSafe
	Implements IDisposable
	''' <summary>
	''' Shared across all instances. Any two wrappers therefore block each other, and no
	''' lock-ordering deadlock can arise between them.
	''' </summary>
	Private Shared ReadOnly _lock As New Object()

	Private _bDataCurve As BDataCurve


	Public Sub New()

		SyncLock _lock
			' A new curve is of the arbitrary type and class, with X-based data.
			_bDataCurve = New BDataCurve(BDataCurveType.CURVE_ARBITRARY, BDataCurveClass.BDATACURVE_CLS_ARBITRARY, BDataCurveDataType.BDCCurveX)
		End SyncLock
	End Sub

	''' <summary>
	''' Used only by Clone, to wrap an existing BDataCurve.
	''' </summary>
	Private Sub New(ByVal curve As BDataCurve)

		SyncLock _lock
			_bDataCurve = curve
		End SyncLock
	End Sub

	#Region "IDisposable"

	Public Sub Dispose() Implements System.IDisposable.Dispose

		SyncLock _lock
			' Calling Dispose again after the first time does nothing.
			If _bDataCurve Is Nothing Then
				Return
			End If
			_bDataCurve.Dispose()
			_bDataCurve = Nothing
		End SyncLock
	End Sub
	
	#End Region

	#Region "Public Properties"
	''' <summary>
	''' Gets the number of points.
	''' </summary>
	''' <value>The number of points.</value>
	Public ReadOnly Property NumberOfPoints() As Integer
		Get
			SyncLock _lock
				Return _bDataCurve.NumberOfPoints
			End SyncLock
		End Get
	End Property
	
	#End Region

	#Region "Public Methods"
	Public Sub GetPoint(ByVal index As Integer, ByRef x As Double, ByRef y As Double)
		SyncLock _lock
			Me._bDataCurve.GetPoint(index, x, y)
		End SyncLock
	End Sub

	Public Function GetPointFromX(ByVal fromX As Double, ByRef x As Double, ByRef y As Double) As Integer
		SyncLock _lock
			Return Me._bDataCurve.GetPointFromX(fromX, x, y)
		End SyncLock
	End Function

	Public Sub GetArrays(ByVal removeBadData As Boolean, ByRef xValues As Double(), ByRef yValues As Double())
		SyncLock _lock
			Me._bDataCurve.GetArrays(removeBadData, xValues, yValues)
		End SyncLock
	End Sub

	Public Sub [GetArrays](ByVal removeBadData As Boolean, ByRef xValues As Single(), ByRef yValues As Single())
		SyncLock _lock
			Me._bDataCurve.GetArrays(removeBadData, xValues, yValues)
		End SyncLock
	End Sub

	Public Sub GetArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xValues As Double(), ByRef yValues As Double())
		SyncLock _lock
			Me._bDataCurve.GetArrays(removeBadData, fromX, toX, xValues, yValues)
		End SyncLock
	End Sub

	Public Sub [GetArrays](ByVal dataType As BDataCurveDataType, ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xHandle As Handle, _
		ByRef yHandle As Handle)
		SyncLock _lock
			Me._bDataCurve.GetArrays(dataType, removeBadData, fromX, toX, xHandle, yHandle)
		End SyncLock
	End Sub

	Public Sub [SetArrays](ByVal xValues As Single(), ByVal yValues As Single())
		SyncLock _lock
			Me._bDataCurve.SetArrays(xValues, yValues)
		End SyncLock
	End Sub

	''' <summary>
	''' Clears the curve.
	''' </summary>
	Public Sub Clear()
		SyncLock _lock
			Me._bDataCurve.Clear()
		End SyncLock
	End Sub

	Public Sub Rescale(ByVal xScaleFactor As Double, ByVal yScaleFactor As Double)
		SyncLock _lock
			Me._bDataCurve.Rescale(xScaleFactor, yScaleFactor)
		End SyncLock
	End Sub

	Public Sub Transform(ByVal dX As Double, ByVal dY As Double)
		SyncLock _lock
			Me._bDataCurve.Transform(dX, dY)
		End SyncLock
	End Sub

	Public Sub GetMinMax(ByRef minX As Double, ByRef maxX As Double, ByRef minY As Double, ByRef maxY As Double)
		SyncLock _lock
			Me._bDataCurve.GetMinMax(minX, maxX, minY, maxY)
		End SyncLock
	End Sub

	''' <summary>
	''' curve2's inner curve is read under the same shared lock, so it cannot change during the
	''' call.
	''' </summary>
	Public Sub GetOverlappingInterpolatedArrays(ByVal curve2 As BDataCurveThreadSafe, ByRef xHandle As Handle, ByRef yHandle As Handle, ByRef yHandle2 As Handle)
		SyncLock _lock
			Me._bDataCurve.GetOverlappingInterpolatedArrays(curve2._bDataCurve, xHandle, yHandle, yHandle2)
		End SyncLock
	End Sub

	Public Function CreateLinkedBChartCurve(ByVal chartId As Integer, ByVal curveName As String, ByVal displayOnRightXAxis As Boolean, ByVal color As Integer, ByVal lineWidth As Integer, ByVal showQualityData As Boolean, _
		ByVal lineStyle As Integer) As Integer
		SyncLock _lock
			Return Me._bDataCurve.CreateLinkedBChartCurve(chartId, curveName, displayOnRightXAxis, color, lineWidth, showQualityData, lineStyle)
		End SyncLock
	End Function

	''' <summary>
	''' Clones this instance.
	''' </summary>
	Public Function Clone() As BDataCurveThreadSafe
		SyncLock _lock
			' The DirectCast requires BDataCurve.Clone to return a BDataCurve; otherwise it throws
			' InvalidCastException.
			Return New BDataCurveThreadSafe(DirectCast(Me._bDataCurve.Clone(), BDataCurve))
		End SyncLock
	End Function

	#End Region

End Class
