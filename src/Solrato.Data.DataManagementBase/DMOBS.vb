' Defines abstract bases for named application data streams and for a collection of them, plus a
' class for an area point on a curve and a list-based collection of such points. Derived
' collections add streams through the protected Add, which keys each stream by its Name. Callers
' look streams up either by a string or by an AppDataStreams member, whose ToString name serves as
' the key. Both collections treat their items as owned: disposing a collection disposes each item
' it holds and then drops its storage. Disposing a single point only releases its curve reference.
Option Explicit On

#Region "AppDataStreamItemCollectionBase"

Public MustInherit Class AppDataStreamItemBase
	Implements IDisposable

#Region "Member variables"
	''' <summary>
	''' The name becomes the collection key. The stream text can be set only by derived classes and
	''' is exposed read-only through StreamData.
	''' </summary>
	Protected _name As String = ""
	Protected _stream As String = ""
#End Region

#Region "constructor"

	Protected Sub New(ByVal streamName As String)
		_name = streamName
	End Sub

#End Region


#Region "Properties"

	Public ReadOnly Property Name() As String
		Get
			Return _name
		End Get
	End Property

	Public ReadOnly Property StreamData() As String
		Get
			Return _stream
		End Get
	End Property

#End Region

#Region "IDisposable Support"
	Private disposedValue As Boolean = False        ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' The base class holds nothing to release; derived classes override this to add cleanup,
		' and the flag is still set to mark the item disposed.
		If Not Me.disposedValue Then
		End If
		Me.disposedValue = True
	End Sub


	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class

Public MustInherit Class AppDataStreamItemCollectionBase
	Implements IDisposable
	Implements System.Collections.IEnumerable

#Region "Member variables"

	Protected _appDataStreams As Dictionary(Of String, AppDataStreamItemBase)

#End Region

#Region "Constructor"

	Protected Sub New()
		MyBase.New()
		' Keys are compared ignoring case under the invariant culture, so "Sensorgram" and
		' "SENSORGRAM" name the same stream.
		_appDataStreams = New Dictionary(Of String, AppDataStreamItemBase)(StringComparer.InvariantCultureIgnoreCase)
	End Sub

#End Region

#Region "Adding/Removing Items"


	''' <summary>
	''' Dictionary.Add throws ArgumentException if a stream with the same name, ignoring case, is
	''' already present, and ArgumentNullException if the name is Nothing.
	''' </summary>
	Protected Sub Add(ByVal stream As AppDataStreamItemBase)
		_appDataStreams.Add(stream.Name, stream)
	End Sub

#End Region

#Region "Interface Properties"

	''' <summary>
	''' Throws KeyNotFoundException for an unknown name rather than returning Nothing.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal streamName As String) As AppDataStreamItemBase
		Get
			Return DirectCast(_appDataStreams.Item(streamName), AppDataStreamItemBase)
		End Get
	End Property

	''' <summary>
	''' The enum member's name from ToString is used as the key, so this finds a stream only when
	''' that stream's Name equals the member name, ignoring case.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal stream As Solrato.Data.DataManagementBase.AppDataStreams) As AppDataStreamItemBase
		Get
			Return DirectCast(_appDataStreams.Item(stream.ToString()), AppDataStreamItemBase)
		End Get
	End Property



	''' <summary>
	''' Removing a name that is not present has no effect.
	''' </summary>
	Protected Sub Remove(ByVal streamName As String)
		_appDataStreams.Remove(streamName)
	End Sub

	Protected Sub Remove(ByVal stream As AppDataStreams)
		_appDataStreams.Remove(stream.ToString())
	End Sub

	Public Function ContainsKey(ByVal streamName As String) As Boolean
		Return _appDataStreams.ContainsKey(streamName)
	End Function

	Public Function ContainsKey(ByVal stream As AppDataStreams) As Boolean
		Return _appDataStreams.ContainsKey(stream.ToString())
	End Function

	Public ReadOnly Property Count() As Integer
		Get
			Return _appDataStreams.Count
		End Get
	End Property

	''' <summary>
	''' Enumerates only the stream items, not name/item pairs, and the dictionary does not guarantee
	''' their order.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return _appDataStreams.Values.GetEnumerator
	End Function

#End Region

#Region "IDisposable Support"
	Private disposedValue As Boolean = False        ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			' Disposes every stream the collection holds and then drops the dictionary, so a
			' second call finds nothing left to dispose.
			If disposing AndAlso _appDataStreams IsNot Nothing Then
				For Each stream As AppDataStreamItemBase In _appDataStreams.Values
					stream.Dispose()
				Next
				_appDataStreams = Nothing
			End If
		End If
		Me.disposedValue = True
	End Sub


	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class

#End Region

#Region "AreaPointItemCollectionBase"

Public Class AreaPointItemBase
	Implements IDisposable

#Region "Member variables"

	Private _name As String
	Private _time As Double
	Private _intercept As Double
	Private _curve As CurveItemBase
	Private _valid As Boolean
	Private _xWidth As Double
	Private _yOffset As Double
	Private _pointArea As Double
	Private _lowArea As Double
	Private _offsetArea As Double


#End Region

#Region "Constructor"

	''' <summary>
	''' Stores the inputs as given, with no checks; the offset parameter becomes the Y offset and
	''' the curve reference is kept for the point's lifetime.
	''' </summary>
	Public Sub New(ByVal name As String, ByVal time As Double, ByVal intercept As Double, ByVal xWidth As Double, ByVal offset As Double, ByVal curve As CurveItemBase)
		MyBase.New()
		_name = name
		_time = time
		_intercept = intercept
		_xWidth = xWidth
		_yOffset = offset
		_curve = curve
	End Sub

#End Region

#Region "Properties"

	Public ReadOnly Property Name() As String
		Get
			Return _name
		End Get
	End Property

	Public ReadOnly Property Time() As Double
		Get
			Return _time
		End Get
	End Property

	Public ReadOnly Property Intercept() As Double
		Get
			Return _intercept
		End Get
	End Property

	Public ReadOnly Property Curve() As CurveItemBase
		Get
			Return _curve
		End Get
	End Property

#End Region

#Region "Calculate area point"

	Public Function CalculateAreaPoint() As Boolean
		Return False
	End Function

	Friend Function Calculate(ByVal curve As CurveItemBase) As Boolean


	End Function

#End Region

#Region "write Methods"

	Friend Function SaveResultFile() As String
		Return ""
	End Function

#End Region

#Region "IDisposable Support"
	Private disposedValue As Boolean = False        ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			' Drops the curve reference without disposing the curve, because the point does not
			' own it.
			If disposing Then
				_curve = Nothing
			End If
		End If
		Me.disposedValue = True
	End Sub


	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class

Public Class AreaPointItemCollectionBase
	Implements IDisposable
	Implements System.Collections.IEnumerable

#Region "Member variables"

	''' <summary>
	''' The list keeps points in the order they were added, and GetEnumerator walks them in that
	''' same order.
	''' </summary>
	Protected _areaPoints As List(Of AreaPointItemBase)

#End Region

#Region "Constructor"

	Protected Sub New()
	MyBase.New()
		_areaPoints = New List(Of AreaPointItemBase)
	End Sub

#End Region


#Region "IEnumerable Implementation"

	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return _areaPoints.GetEnumerator
	End Function

#End Region


#Region "IDisposable Support"
	Private disposedValue As Boolean = False        ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			' Disposes each point in list order and then drops the list, so later calls do
			' nothing.
			If disposing AndAlso _areaPoints IsNot Nothing Then
				For Each a As AreaPointItemBase In _areaPoints
					a.Dispose()
				Next
				_areaPoints = Nothing
			End If
		End If
		Me.disposedValue = True
	End Sub


	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class

#End Region
