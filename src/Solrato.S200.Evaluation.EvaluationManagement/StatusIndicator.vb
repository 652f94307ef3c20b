#Region "Enumerations"

''' <summary>
''' Gives the different status indicator types.
''' </summary>
Public Enum StatusIndicatorType
	''' <summary>
	''' Values start at 1, and StatusIndicatorItem.CompareTo orders by these numbers, so the
	''' collection lists Info first, then Progress, then OnOff.
	''' </summary>
	Info = 1
	Progress = 2
	OnOff = 3
	''' <summary>
	''' The names the X100 status bar (009) shows them by: text, a progress bar drawn by percent,
	''' and a message drawn dark gray or black by its Activated state.
	''' </summary>
	ClickableWithText = Info
	''' <summary>
	''' Each alias shares the value of the member it names, so an item created with an alias sorts
	''' and compares exactly as that member.
	''' </summary>
	ProgressWithPercent = Progress
	ProgressWithIndeterminateState = OnOff
	Message = OnOff
End Enum

#End Region

''' <summary>
''' Contains information about an status indicator
''' </summary>
Public Class StatusIndicatorCollection
	Implements System.Collections.IEnumerable

	'
	'Private member variables
	'	
	Private _statusIndicators As ArrayList

	''' <summary>
	'''	Events raised from the Evaluation Data Item
	''' </summary>
	Friend Event IndicatorUpdated(ByVal indicator As StatusIndicatorItem)
	''' <summary>
	''' Raised by Add after the new item has been inserted and the list re-sorted.
	''' </summary>
	Friend Event NewIndicator(ByVal indicator As StatusIndicatorItem)
	''' <summary>
	''' Both Remove overloads and Clear raise this with Nothing rather than the removed item, so a
	''' handler can only re-read the collection.
	''' </summary>
	Friend Event RemoveIndicator(ByVal indicator As StatusIndicatorItem)

	'
	'Private member functions
	'	
	Public Sub New()
		_statusIndicators = New ArrayList()
	End Sub

	Public Function Add(ByVal key As String, ByVal type As StatusIndicatorType) As StatusIndicatorItem

		Dim indicator As New StatusIndicatorItem(type)
		indicator.SetKey(key)
		' Each item's own change event is forwarded as the collection's IndicatorUpdated; Remove
		' and Clear unhook it again.
		AddHandler indicator.IndicatorUpdated, AddressOf OnItemUpdateEventHandler
		_statusIndicators.Add(indicator)
		' Re-sorts by type after every Add, so the index of an existing item can shift; Add does
		' not check for a duplicate key.
		Me._statusIndicators.Sort()
		RaiseEvent NewIndicator(indicator)
		Return indicator

	End Function

	Private Sub OnItemUpdateEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent IndicatorUpdated(CType(sender, StatusIndicatorItem))
	End Sub

	''' <summary>
	''' The index is a position in the type-sorted list; an out-of-range index throws
	''' ArgumentOutOfRangeException from the ArrayList.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal index As Integer) As StatusIndicatorItem
		Get
			Return CType(_statusIndicators(index), StatusIndicatorItem)
		End Get
	End Property

	Default Public ReadOnly Property Item(ByVal key As String) As StatusIndicatorItem
		Get
			' A linear search that returns the first item whose key is equal, or Nothing when none
			' matches.
			For Each indicator As StatusIndicatorItem In _statusIndicators
				If indicator.Key = key Then
					Return indicator
				End If
			Next
			Return Nothing
		End Get
	End Property

	Public Sub Remove(ByVal index As Integer)
		' Any failure, such as an out-of-range index, is caught and ignored, and then no event is
		' raised.
		Try
			Dim indicator As StatusIndicatorItem = CType(Me._statusIndicators(index), StatusIndicatorItem)
			Me._statusIndicators.RemoveAt(index)
			RemoveHandler indicator.IndicatorUpdated, AddressOf OnItemUpdateEventHandler
			RaiseEvent RemoveIndicator(Nothing)
		Catch ex As Exception
		End Try
	End Sub

	Public Sub Remove(ByVal key As String)
		Try
			' An unknown key yields Nothing, and ArrayList.Remove then removes nothing, yet
			' RemoveIndicator is still raised.
			Dim indicator As StatusIndicatorItem = Me.Item(key)
			Me._statusIndicators.Remove(indicator)
			If indicator IsNot Nothing Then RemoveHandler indicator.IndicatorUpdated, AddressOf OnItemUpdateEventHandler
			RaiseEvent RemoveIndicator(Nothing)
		Catch ex As Exception
		End Try
	End Sub

	Public Sub Clear()
		For Each indicator As StatusIndicatorItem In _statusIndicators
			RemoveHandler indicator.IndicatorUpdated, AddressOf OnItemUpdateEventHandler
		Next
		_statusIndicators.Clear()
		RaiseEvent RemoveIndicator(Nothing)
	End Sub

	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return _statusIndicators.GetEnumerator
	End Function

End Class

Public Class StatusIndicatorItem
	Implements IComparable


	Private _key As String
	Private _type As StatusIndicatorType = StatusIndicatorType.Info
	Private _activated As Boolean = False
	Private _progress As Integer = 0
	Private _text As String = ""

	''' <summary>
	'''	Events raised from the Evaluation Data Item
	''' </summary>
	Public Event IndicatorUpdated(ByVal sender As Object, ByVal e As System.EventArgs)

	Public Sub New(ByVal type As StatusIndicatorType)
		_type = type
	End Sub

	Public ReadOnly Property Type() As StatusIndicatorType
		Get
			Return _type
		End Get
	End Property

	Public Property Progress() As Integer
		Get
			Return _progress
		End Get

		Set(ByVal value As Integer)

			' Clamps the value to 0..100: for example, 150 becomes 100 and -5 becomes 0.
			_progress = System.Math.Max(value, 0)
			_progress = System.Math.Min(_progress, 100)

			' With no ProgressBar attached, the change goes out as IndicatorUpdated; with one
			' attached, the bar is set directly and no event is raised.
			If _progressBar Is Nothing Then
				'Ugly hack to update Eval list instantly
				RaiseEvent IndicatorUpdated(Me, New System.EventArgs)
			Else
				_progressBar.Value = _progress
			End If

		End Set
	End Property

	Public Property Activated() As Boolean
		Get
			Return _activated
		End Get

		Set(ByVal Value As Boolean)
			_activated = Value
			' Activated and Text raise IndicatorUpdated with Nothing as the event arguments,
			' unlike Progress, which passes a new EventArgs.
			RaiseEvent IndicatorUpdated(Me, Nothing)
		End Set
	End Property

	Public Property Text() As String
		Get
			Return _text
		End Get

		Set(ByVal Value As String)
			_text = Value
			RaiseEvent IndicatorUpdated(Me, Nothing)
		End Set
	End Property

	Public ReadOnly Property Key() As String
		Get
			Return _key
		End Get
	End Property

	''' <summary>
	''' Friend, so only code in this assembly, such as the collection's Add, sets the key.
	''' </summary>
	Friend Sub SetKey(ByVal newKey As String)
		_key = newKey
	End Sub

	''' <summary>
	''' Returns the text, so a string conversion of the item shows the text.
	''' </summary>
	Public Overrides Function ToString() As String
		Return _text
	End Function

	Private _progressBar As System.Windows.Forms.ProgressBar
	Public Property ProgressBar() As System.Windows.Forms.ProgressBar
		Get
			Return _progressBar
		End Get

		Set(ByVal Value As System.Windows.Forms.ProgressBar)
			_progressBar = Value
		End Set
	End Property
	Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
		Dim i As StatusIndicatorItem
		i = CType(obj, StatusIndicatorItem)
		' Compares only the underlying Type values; a Progress item against an Info item gives a
		' positive result (2 against 1).
		Return Me.Type.CompareTo(i.Type)
	End Function
End Class
