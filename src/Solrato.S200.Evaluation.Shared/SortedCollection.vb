' Keeps IComparable values under unique string keys, ordered by value. A Hashtable serves key
' lookup and the count. Two index-aligned ArrayLists hold the same values in value order: one of
' SortWrapper key/value pairs, one of bare values. Add inserts into both lists at the
' binary-search position. Between StartUpdate and EndUpdate it appends instead, and EndUpdate
' sorts both lists once. Index-based reads and removals depend on the two lists staying aligned.
' SortedCollectionException carries an error code as the enum name and parses it back in its Type
' property.
Imports System.Text

Public Class SortedCollectionException
	Inherits Solrato.ExceptionManagement.SolratoException
	''' <summary>
	''' Creates a new Sorted Collection Exception with default exception code
	''' </summary>
	Public Sub New()
	End Sub
	''' <summary>
	''' Creates a new Sorted Collection Exception with specific exception code.
	''' </summary>
	''' <param name="type">The exception code</param>
	Public Sub New(ByVal type As SortedCollectionExceptionType)
		MyBase.New(type.ToString)
	End Sub
	''' <summary>
	''' Creates a new Sorted Collection Exception with specific exception code and a built-in exception.
	''' </summary>
	''' <param name="type">The exception code</param>
	''' <param name="exception">A built-in exception which is a cause of the current exception.</param>
	Public Sub New(ByVal type As SortedCollectionExceptionType, ByVal exception As Exception)
		MyBase.New(type.ToString, exception)
	End Sub
	''' <summary>
	''' Gets the exception code
	''' </summary>
	''' <value>The exception code</value>
	Public ReadOnly Property Type() As SortedCollectionExceptionType
		Get
			Dim retValue As SortedCollectionExceptionType
			' retValue is only used for its enum type; parsing ignores case, so the stored name
			' maps back to the same member.
			retValue = [Enum].Parse(retValue.GetType, MyBase.Type, True)
			Return retValue
		End Get
	End Property
End Class ' SortedCollectionException


Public Class SortedCollection
	Implements System.ICloneable, ICollection

	''' <summary>
	''' Holds the key-to-value map that decides Count, key lookup and duplicate detection.
	''' </summary>
	Private _keyList As New Hashtable
	Private _sortedList As New ArrayList
	Private _foreachList As New ArrayList
	''' <summary>
	''' When False, Add appends without ordering, so both lists stay in insertion order until
	''' EndUpdate or Sort.
	''' </summary>
	Private _sort As Boolean = True

	Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
		Get
			Return _keyList.Count
		End Get
	End Property

	''' <summary>
	''' Returns the internal list itself, not a copy; changing it would break its alignment with the
	''' wrapper list used by Remove.
	''' </summary>
	Public ReadOnly Property Items() As ArrayList
		Get
			Return _foreachList
		End Get
	End Property

	Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
		Get
			Return _keyList.IsSynchronized
		End Get
	End Property

	Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
		Get
			Return _keyList.SyncRoot
		End Get
	End Property

	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return _foreachList.GetEnumerator
	End Function

	Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
		_foreachList.CopyTo(array, index)
	End Sub

	''' <summary>
	''' Hashtable key order is unspecified, so entries are added unsorted and sorted once at the
	''' end. Double and Integer values are boxed copies. Any other item must implement ICloneable,
	''' else the cast fails and the exception is passed to the caller.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim sortedList As New SortedCollection
		Try
			With sortedList
				.StartUpdate()
				For Each key As String In _keyList.Keys
					If TypeOf _keyList(key) Is Double Then
						.Add(key, CDbl(_keyList(key)))
					ElseIf TypeOf _keyList(key) Is Integer Then
						.Add(key, CInt(_keyList(key)))
					Else
						' The object returned by Clone must also implement IComparable, or the
						' outer cast throws.
						.Add(key, CType(CType(_keyList(key), ICloneable).Clone(), IComparable))
					End If
				Next
				.EndUpdate()
			End With
			Return sortedList
		Catch ex As Exception
			Throw
		End Try
	End Function

	Public Sub StartUpdate()
		_sort = False
	End Sub

	''' <summary>
	''' Both lists are sorted by value, giving the order that Item(index), Remove(index) and
	''' enumeration use.
	''' </summary>
	Public Sub EndUpdate()
		_sort = True
		_sortedList.Sort()
		_foreachList.Sort()
	End Sub

	''' <summary>
	''' A missing key returns Nothing instead of throwing.
	''' </summary>
	Public Function Item(ByVal key As String) As IComparable
		If _keyList.ContainsKey(key) Then
			Return CType(_keyList.Item(key), IComparable)
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' The index follows value order, not insertion order.
	''' </summary>
	Public Function Item(ByVal index As Integer) As IComparable
		If index < _foreachList.Count AndAlso index >= 0 Then
			Return CType(_foreachList.Item(index), System.IComparable)
		Else
			Throw New SortedCollectionException(SortedCollectionExceptionType.OutOfRange)
		End If
	End Function

	''' <summary>
	''' Equal values under different keys are allowed; only a repeated key throws KeyAlreadyExist.
	''' </summary>
	Public Sub Add(ByVal key As String, ByVal item As IComparable)
		If Not _keyList.ContainsKey(key) Then
			_keyList.Add(key, item)
			If _sort Then
				AddSorted(_sortedList, New SortWrapper(key, item))
				AddSorted(_foreachList, item)
			Else
				_sortedList.Add(New SortWrapper(key, item))
				_foreachList.Add(item)
			End If
		Else
			Throw New SortedCollectionException(SortedCollectionExceptionType.KeyAlreadyExist)
		End If
	End Sub

	''' <summary>
	''' Keys come in Hashtable order, not in the value order of Items.
	''' </summary>
	Public Function Keys() As ArrayList
		Dim keyList As New ArrayList
		For Each key As String In _keyList.Keys
			keyList.Add(key)
		Next
		Return keyList
	End Function

	''' <summary>
	''' Finds the key by linear scan of the wrapper list, then removes the same index from the value
	''' list, relying on both lists being aligned.
	''' </summary>
	Public Sub Remove(ByVal key As String)
		If _keyList.ContainsKey(key) Then
			_keyList.Remove(key)
			With _sortedList
				Dim i As Integer
				For i = 0 To .Count - 1
					If CType(.Item(i), SortWrapper).Key.Equals(key) Then
						.RemoveAt(i)
						_foreachList.RemoveAt(i)
						Exit Sub
					End If
				Next
			End With
		Else
			Throw New SortedCollectionException(SortedCollectionExceptionType.KeyDoesNotExist)
		End If
	End Sub

	Public Sub Remove(ByVal index As Integer)
		If index < _sortedList.Count AndAlso index >= 0 Then
			With CType(_sortedList.Item(index), SortWrapper)
				_sortedList.RemoveAt(index)
				_foreachList.RemoveAt(index)
				_keyList.Remove(.Key)
			End With
		Else
			Throw New SortedCollectionException(SortedCollectionExceptionType.OutOfRange)
		End If
	End Sub

	Public Sub Clear()
		_sortedList.Clear()
		_foreachList.Clear()
		_keyList.Clear()
	End Sub

	Public Sub Sort()
		_sortedList.Sort()
		_foreachList.Sort()
	End Sub

	Public Function ContainsKey(ByVal key As String) As Boolean
		Return _keyList.ContainsKey(key)
	End Function

	''' <summary>
	''' Uses Hashtable.ContainsValue, which matches by Equals, not by CompareTo.
	''' </summary>
	Public Function Contains(ByVal item As System.IComparable) As Boolean
		Return _keyList.ContainsValue(item)
	End Function

	''' <summary>
	''' Lists keys, then values, both in value order. For key "b" holding 1 and key "a" holding 2,
	''' it gives "keys[b,a]", a CR LF, then "items[1,2]". After each loop, i points at the last
	''' element, which is appended without a trailing comma.
	''' </summary>
	Public Overrides Function ToString() As String
		Dim s As New StringBuilder
		Dim i As Integer
		s.Append("keys[")
		If _foreachList.Count > 0 Then
			For i = 0 To _sortedList.Count - 2
				s.Append(CType(_sortedList.Item(i), SortWrapper).Key)
				s.Append(",")
			Next
			s.Append(CType(_sortedList.Item(i), SortWrapper).Key)
		End If
		s.Append("]" & Chr(13) & Chr(10))
		s.Append("items[")
		If _sortedList.Count > 0 Then
			For i = 0 To _sortedList.Count - 2
				s.Append(CType(_sortedList.Item(i), SortWrapper).Item.ToString)
				s.Append(",")
			Next
			s.Append(CType(_sortedList.Item(i), SortWrapper).Item.ToString)
		End If
		s.Append("]")
		Return s.ToString
	End Function

	'--------------------------------------------------------
	'	nested classes
	'--------------------------------------------------------

	Private Class SortWrapper
		Implements System.IComparable

		Private _key As String
		Private _item As System.IComparable

		Public ReadOnly Property Key() As String
			Get
				Return _key
			End Get
		End Property

		Public ReadOnly Property Item() As System.IComparable
			Get
				Return _item
			End Get
		End Property

		Public Sub New(ByVal key As String, ByVal item As IComparable)
			_key = key
			_item = item
		End Sub

		''' <summary>
		''' Only the wrapped values are compared, so the key never affects ordering; obj must be a
		''' SortWrapper.
		''' </summary>
		Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
			Return _item.CompareTo(CType(obj, SortWrapper).Item)
		End Function
	End Class

	'--------------------------------------------------------
	'	private methods
	'--------------------------------------------------------

	Private Shared Sub AddSorted(ByVal list As ArrayList, ByVal item As System.IComparable)
		' BinarySearch returns the complement of the insertion point when no match exists. For
		' [1,3] and value 2 it returns Not 1, so Not restores 1 and the list becomes [1,2,3]. A
		' matching value is inserted at the found index.
		Dim index As Integer = list.BinarySearch(item)
		If index < 0 Then index = Not index
		list.Insert(index, item)
	End Sub

End Class ' SortedCollection
