Option Strict On
Option Explicit On

Imports System.Text
Imports Solrato.ExceptionManagement

'-- scarey FXCop warning message
'-- CA1032: Microsoft.Design : Because the behavior of 'SortedCollectionException.Type' could 
'-- be unexpected, consider calling the following accessible base class property from a get 
'-- accessor of 'SortedCollectionException.Type': 'SolratoException.Type'.

Public Class SortedCollectionException
    Inherits SolratoException

#Region " Constructors "
    ''' <summary>
    ''' Default constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Constructor given a <paramref name="type"/>.
    ''' </summary>
    ''' <param name="type">The type of the exception.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal type As SortedCollectionExceptionType)
        ' The message is the enum name. The Type property parses the base Type text back into
        ' this enum.
        MyBase.New(type.ToString)
    End Sub

    ''' <overloads/>
    ''' <summary> Construct an exception wrapper given another <paramref name="exception"/> and its <paramref name="type"/>. </summary>
    ''' <param name="type"> The type of the exception. </param>
    ''' <param name="exception"> Thrown exception. </param>
    ''' <remarks></remarks>
    Public Sub New(ByVal type As SortedCollectionExceptionType, ByVal exception As System.Exception)
        MyBase.New(type.ToString, exception)
    End Sub
#End Region

    ''' <summary>
    ''' Specifies the <see cref="SortedCollectionException">SortedCollectionException</see> Type.
    ''' </summary>
    ''' <value>The <see cref="SortedCollectionExceptionType">SortedCollectionExceptionType</see> of this instance.</value>
    ''' <remarks></remarks>
    Public Overloads ReadOnly Property Type() As SortedCollectionExceptionType
        Get
            Dim t As SortedCollectionExceptionType
            ' t is used only for its type; GetType on the zero value gives
            ' SortedCollectionExceptionType. Parsing ignores case and succeeds only if the
            ' base Type text is an enum name.
            t = CType(System.Enum.Parse(t.GetType, MyBase.Type, True), SortedCollectionExceptionType)
            Return t
        End Get
    End Property
End Class

''' <summary>
''' Provides a collection that is sortable
''' and can be enumerated by key or by sort order.
''' </summary>
''' <remarks>
''' FXCop warning for the class follows, however, the argument is not valid 
''' because we cannot expose an indexer when inside a for each loop structure,
''' meaning we cannot get to the objects easily.
''' </remarks>
Public Class SortedCollection
    Implements ICollection, ICloneable

#Region " Member variables "
    ''' <summary>
    ''' _keyList maps key to item. _sortedList holds key and item wrappers in item order.
    ''' _foreachList holds the items alone. Remove uses the same index in both lists, so they
    ''' must stay in the same order.
    ''' </summary>
    Private _keyList As Hashtable
    Private _sortedList As ArrayList
    Private _foreachList As ArrayList
    Private _sort As Boolean

    'wrapper necessary to be able to sort on an item but not the key

    Private Class SortWrapper
        Implements IComparable

        Private _key As String
        Private _item As IComparable

        Public ReadOnly Property Key() As String
            Get
                Return Me._key
            End Get
        End Property

        Public ReadOnly Property Item() As IComparable
            Get
                Return Me._item
            End Get
        End Property

        Public Sub New(ByVal key As String, ByVal item As IComparable)
            Me._key = key
            Me._item = item
        End Sub

        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements IComparable.CompareTo
            ' Only the item is compared; the key plays no part. obj must be a SortWrapper, or
            ' CType throws.
            Return Me._item.CompareTo(CType(obj, SortWrapper).Item)
        End Function

    End Class
#End Region

    ''' <summary>
    ''' Returns the number of objects in the collection.
    ''' </summary>
    ''' <value>An <see cref="integer">Integer</see> type
    ''' corresponding to the number of objects in 
    ''' the collection.
    ''' </value>
    ''' <remarks>
    ''' Property type provided to implement
    ''' ICollection.  
    ''' </remarks>
    Public ReadOnly Property Count() As Integer _
    Implements ICollection.Count
        Get
            ' Counted from the key table, which holds one entry per key.
            Return Me._keyList.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the collection of items so that it can
    ''' be worked with directly (via an arraylist).
    ''' </summary>
    ''' <value>The underlying ArrayList.</value>
    ''' <returns>The underlying Items.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Items() As ArrayList
        Get
            ' Returns the live list. Changes made through it bypass _keyList and _sortedList.
            Return Me._foreachList
        End Get
    End Property

    ''' <summary>
    ''' Default constructor initializes
    ''' the sorting flag to true.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Me._keyList = New Hashtable
        Me._sortedList = New ArrayList
        Me._foreachList = New ArrayList
        ' With sorting on, every Add re-sorts both lists.
        Me._sort = True
    End Sub

    ''' <summary>
    ''' Indicates that access to the collection is
    ''' thread-safe.
    ''' </summary>
    ''' <value>A <see cref="Boolean">boolean</see> object indicating
    ''' whether or not access to the collection is thread-safe.
    ''' </value>
    ''' <remarks>
    ''' Property added to implement ICollection.
    ''' If this property is set to return True
    ''' then all synchronization is taken care of
    ''' in the collection.
    ''' </remarks>
    Public ReadOnly Property IsSynchronized() As Boolean _
    Implements ICollection.IsSynchronized
        Get
            ' Reports the Hashtable's flag. No extra locking is done here.
            Return Me._keyList.IsSynchronized
        End Get
    End Property

    ''' <summary>
    ''' Returns root object
    ''' so that the sync code is encapsulated
    ''' inside this class.
    ''' </summary>
    ''' <value>The Collection Root <see cref="object">Object</see></value>
    ''' <remarks>
    ''' Property added to implement ICollection
    ''' </remarks>
    Public ReadOnly Property SyncRoot() As Object _
    Implements ICollection.SyncRoot
        Get
            Return Me._keyList.SyncRoot
        End Get
    End Property

    ''' <summary>
    '''
    ''' </summary>
    ''' <returns>
    ''' An <see cref="IEnumerator">IEnumerator</see> 
    ''' instance for the collection.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator() As IEnumerator _
    Implements ICollection.GetEnumerator
        ' Enumerates items, not keys, in sort order while sorting is on.
        Return Me._foreachList.GetEnumerator
    End Function

    ''' <summary>
    ''' Copies the elements from this collection
    ''' into another array.
    ''' </summary>
    ''' <param name="array">The <see cref="Array">Array</see>
    ''' to copy the values into.</param>
    ''' <param name="index">The <see cref="integer">Integer</see> index
    ''' to start copying from.</param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) _
    Implements ICollection.CopyTo
        Me._foreachList.CopyTo(array, index)
    End Sub

    ''' <summary>
    ''' Creates a deep clone of the object.
    ''' </summary>
    ''' <returns>A clone</returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object _
    Implements ICloneable.Clone
        ' Double and Integer items are copied by value. Any other item must implement
        ' ICloneable, or the cast fails and the exception is passed to the caller.
        Dim clonedCollection As New SortedCollection
        Try
            With clonedCollection
                Dim key As String
                For Each key In Me._keyList.Keys
                    If TypeOf Me._keyList.Item(key) Is Double Then
                        .Add(key, CType(Me._keyList.Item(key), Double))
                    ElseIf TypeOf Me._keyList.Item(key) Is Integer Then
                        .Add(key, CType(Me._keyList.Item(key), Integer))

                    Else
                        .Add(key, CType(CType(Me._keyList.Item(key), ICloneable).Clone, IComparable))
                    End If
                Next
            End With

            Return clonedCollection
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Indicates that a new set of updates is
    ''' being delivered and that the sorting
    ''' should not be performed until all of the updates
    ''' have been completed.
    ''' </summary>
    ''' <remarks>
    ''' Use with EndUpdate method.
    ''' </remarks>
    Public Sub StartUpdate()
        ' Until EndUpdate, Add only appends. Item(index) and Remove(index) then follow
        ' insertion order.
        Me._sort = False
    End Sub

    ''' <summary>
    ''' Restarts the sort and performs any sorting necessary.
    ''' </summary>
    ''' <remarks>
    ''' Use with StartUpdate method.
    ''' </remarks>
    Public Sub EndUpdate()
        Me._sort = True
        ' Both lists are sorted with the same comparison, so the same index refers to the same
        ' item in each.
        Me._sortedList.Sort()
        Me._foreachList.Sort()
    End Sub

    ''' <overloads/>
    ''' <summary>
    ''' Returns the specified item from the collection based
    ''' on the key value.
    ''' </summary>
    ''' <param name="key">The <see cref="string">String</see> key 
    ''' representing the item to return.</param>
    ''' <returns>The specified item.</returns>
    ''' <remarks></remarks>
    Public Overloads Function Item(ByVal key As String) _
    As IComparable
        ' A missing key returns Nothing instead of throwing. Keys are compared
        ' case-sensitively.
        If Me._keyList.ContainsKey(key) Then
            Return CType(Me._keyList.Item(key), IComparable)
        Else
            Return Nothing
        End If
    End Function

    ''' <overloads/>
    ''' <summary>
    ''' Returns the specified item from the collections based
    ''' on it's index in the sorted order.
    ''' </summary>
    ''' <param name="index">The <see cref="Integer">Integer</see> index
    ''' <returns>The specified item.</returns>
    ''' <exception cref="SortedCollectionException">Throws 
    ''' <see cref="SortedCollectionException">SortedCollectionException</see> 
    ''' of <see cref="SortedCollectionExceptionType">OutOfRange</see>
    ''' type if the <paramref name="index"/> is out of bounds.</exception>
    ''' <remarks>Can be used to iterate through the keys in sort order.</remarks>
    Public Overloads Function Item(ByVal index As Integer) _
    As IComparable
        ' Indexes follow sort order. An out-of-range index throws SortedCollectionException,
        ' not ArgumentOutOfRangeException.
        If index < Me._foreachList.Count AndAlso index >= 0 Then
            Return CType(Me._foreachList.Item(index), IComparable)
        Else
            Throw New SortedCollectionException( _
                SortedCollectionExceptionType.OutOfRange)
        End If
    End Function

    ''' <summary>
    ''' Adds a key / item pair to the existing collection.
    ''' </summary>
    ''' <param name="key">The <see cref="String">String</see> key
    ''' of the item to be added.</param>
    ''' <param name="item">The <see cref="IComparable">IComparable</see> object 
    ''' to be added.</param>
    ''' <exception cref="SortedCollectionException">Throws 
    ''' <see cref="SortedCollectionException">SortedCollectionException</see> 
    ''' of <see cref="SortedCollectionExceptionType">KeyExists</see>
    ''' type if the key is already present.</exception>
    ''' <remarks>This method also updates the sort order
    ''' unless <see cref="StartUpdate">StartUpdate</see> has been called.</remarks>
    Public Sub Add(ByVal key As String, ByVal item As IComparable)
        ' A duplicate key is rejected before any list changes, so the three structures stay in
        ' step. Equal items under different keys are allowed.
        If Not Me._keyList.ContainsKey(key) Then
            Me._keyList.Add(key, item)
            Me._sortedList.Add(New SortWrapper(key, item))
            Me._foreachList.Add(item)
        Else
            Throw New SortedCollectionException( _
                SortedCollectionExceptionType.KeyAlreadyExist)
        End If

        ' Each Add performs a full sort. For bulk loads, StartUpdate and EndUpdate reduce this
        ' to one sort.
        If Me._sort Then
            Me._sortedList.Sort()
            Me._foreachList.Sort()
        End If
    End Sub

    ''' <summary>
    ''' Creates a new <see cref="ArrayList">ArrayList</see>
    ''' based on a snapshot of the Keys in the
    ''' collection.
    ''' </summary>
    ''' <returns>An <see cref="ArrayList">ArrayList</see>
    ''' of <see cref="Array">Array</see>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function Keys() As ArrayList
        Dim keyArray As New ArrayList
        Dim key As String
        ' Keys come in Hashtable order, not sort order.
        For Each key In Me._keyList.Keys
            keyArray.Add(key)
        Next
        Return keyArray
    End Function

    ''' <overloads/>
    ''' <summary>
    ''' Removes the object identified by the key parameter
    ''' from the collection.
    ''' </summary>
    ''' <param name="key">The <see cref="String">String</see> key of the 
    ''' object to remove.</param>
    ''' <exception cref="SortedCollectionException">
    ''' Throws <see cref="SortedCollectionException">SortedCollectionException</see>
    ''' of the <see cref="SortedCollectionExceptionType">KeyDoesNotExist</see>
    ''' type if the key is not present when removal is requested.
    ''' </exception>
    ''' <remarks>This method also updates the sort order
    ''' unless <see cref="StartUpdate">StartUpdate</see> has been called.</remarks>
    Public Overloads Sub Remove(ByVal key As String)
        If Me._keyList.ContainsKey(key) Then
            Me._keyList.Remove(key)
            Dim i As Integer
            ' A linear search finds the key's position. The same index is then removed from
            ' both lists.
            For i = 0 To Me._sortedList.Count - 1
                If CType(Me._sortedList.Item(i), SortWrapper).Key.Equals(key) Then
                    Me._sortedList.RemoveAt(i)
                    Me._foreachList.RemoveAt(i)
                    Exit For
                End If
            Next
        Else
            Throw New SortedCollectionException( _
                SortedCollectionExceptionType.KeyDoesNotExist)
        End If
    End Sub

    ''' <overloads/>
    ''' <summary>
    ''' Remove an item at a given index position in the
    ''' sort order.
    ''' </summary>
    ''' <param name="index">The <see cref="Integer">Integer</see> index.</param>
    ''' <exception cref="SortedCollectionException">Throws
    ''' <see cref="SortedCollectionException">SortedCollectionException</see> type of 
    ''' <see cref="SortedCollectionExceptionType">OutOfRange</see>
    ''' type if the <paramref name="index"/> lies outside the bounds.</exception>
    ''' <remarks>This method removes an item from the sort order.
    ''' To remove an item using the key, uss the <see cref="Remove">Remove</see>
    ''' overload of remove.</remarks>
    Public Overloads Sub Remove(ByVal index As Integer)
        If index < Me._sortedList.Count AndAlso index >= 0 Then
            Dim sw As SortWrapper = CType(Me._sortedList.Item(index), SortWrapper)
            Me._sortedList.RemoveAt(index)
            Me._foreachList.RemoveAt(index)
            ' The key comes from the wrapper, so the key table loses the entry removed from
            ' the lists.
            Me._keyList.Remove(sw.Key)
        Else
            Throw New SortedCollectionException( _
                SortedCollectionExceptionType.OutOfRange)
        End If
    End Sub

    ''' <summary>
    ''' Clears all items from the collections.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        Me._sortedList.Clear()
        Me._foreachList.Clear()
        Me._keyList.Clear()
    End Sub

    ''' <summary>
    ''' Sorts the collection.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Sort()
        ' Sorting is needed again after changes made through Items or while updates are
        ' deferred.
        Me._sortedList.Sort()
        Me._foreachList.Sort()
    End Sub

    ''' <summary>
    ''' Checks to see if the collection contains 
    ''' a particular key.
    ''' </summary>
    ''' <param name="key">The <see cref="String">String</see> key
    ''' to check for.</param>
    ''' <returns>True if present, false otherwise</returns>
    ''' <remarks></remarks>
    Public Function ContainsKey(ByVal key As String) As Boolean
        Return Me._keyList.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Indicates whether or not an item
    ''' is present in the collection.
    ''' </summary>
    ''' <param name="item">The <see cref="IComparable">IComparable</see>
    ''' item to check for presence of.</param>
    ''' <returns>True if present, false otherwise.</returns>
    ''' <remarks></remarks>
    Public Function Contains(ByVal item As IComparable) As Boolean
        Return Me._keyList.ContainsValue(item)
    End Function

    Public Overrides Function ToString() As String
        Dim s As New StringBuilder

        s.Append("keys[")


        If Me._foreachList.Count > 0 Then
            Dim i As Integer
            ' After the loop, i equals Count - 1, so the last key is added with no trailing
            ' comma. With one entry the loop body never runs and i stays 0. Keys a, b, c give
            ' "keys[a,b,c]".
            For i = 0 To Me._sortedList.Count - 2
                s.Append(CType(Me._sortedList.Item(i), SortWrapper).Key)
                s.Append(",")

            Next
            s.Append(CType(Me._sortedList.Item(i), SortWrapper).Key)

        End If

        s.Append("]"c & ControlChars.CrLf)
        s.Append("items[")

        If Me._sortedList.Count > 0 Then
            Dim i As Integer
            ' Items are listed in the same order and format as the keys above.
            For i = 0 To Me._sortedList.Count - 2
                s.Append(CType(Me._sortedList.Item(i), SortWrapper).Item.ToString)
                s.Append(",")

            Next
            s.Append(CType(Me._sortedList.Item(i), SortWrapper).Item.ToString)

        End If

        s.Append("]")

        Return s.ToString
    End Function

End Class
