Imports log4net

Namespace Collections
    ''' <summary>
    ''' Uma lista ordenada de string e objects implementando icomparable sem repeticao.
    ''' </summary>
    Public Class SortedCollection
        Implements System.Collections.ICollection

        ''' <summary>
        ''' When False, Add appends without sorting. BeginUpdate and EndUpdate toggle it.
        ''' </summary>
        Private _sort As Boolean
        ''' <summary>
        ''' _keyList maps each key to its item and is the source of Count and the duplicate check.
        ''' _sortedList holds key/item wrappers and _foreachList holds the bare items. The two lists
        ''' must stay in the same order, because removal uses one index for both.
        ''' </summary>
        Private _keyList As New System.Collections.Hashtable
        Private _sortedList As New System.Collections.ArrayList
        Private _foreachList As New System.Collections.ArrayList
        Private _comparer As System.Collections.IComparer

        ''' <summary>
        ''' Log da classe.
        ''' </summary>
        Protected Shared myLog As log4net.ILog

        ''' <summary>
        ''' Construtor default da classe.
        ''' </summary>
        Public Sub New()
            ' The logger is Shared, so each construction reassigns the one logger used by all
            ' instances.
            myLog = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)
            ' Boolean fields start False, so without this Add would never sort.
            _sort = True
        End Sub

        ''' <summary>
        ''' Construtor default da classe passando um comparer para ordenacao da colecao.
        ''' </summary>
        ''' <param name="comparer">Classe comparadora, que será usada para ordernar a colecao.</param>
        Public Sub New(ByVal comparer As System.Collections.IComparer)
            myLog = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)
            ' A Nothing comparer falls back to the items' own CompareTo when sorting.
            _comparer = comparer
            _sort = True
        End Sub

        ''' <summary>
        ''' Retorna a quantidade de itens incluidos na colecao.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
            Get
                Return _keyList.Count()
            End Get
        End Property

        ''' <summary>
        '''  Devolve uma coleção contendo as chaves objetos da lista associativa 
        ''' </summary>
        Public ReadOnly Property Keys() As System.Collections.ICollection
            Get
                Return _keyList.Keys()
            End Get
        End Property

        ''' <summary>
        '''  Devolve uma coleção contendo os valores da lista associativa 
        ''' </summary>
        Public ReadOnly Property Values() As System.Collections.ICollection
            Get
                ' Returns the internal list itself in sorted order, not a copy.
                Return _foreachList
            End Get
        End Property

#Region "Object Methods"
        ''' <summary>
        ''' Indica se o acesso a coleção é sincronizado (seguro contra threads). 
        ''' </summary>
        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                Return _keyList.IsSynchronized()
            End Get
        End Property

        ''' <summary>
        ''' Object para sincronização. 
        ''' </summary>
        Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
            Get
                Return _keyList.SyncRoot()
            End Get
        End Property
#End Region

#Region "GetEnumerator"
        ''' <summary>
        ''' Devolve um enumerador para a colecao. 
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return _foreachList.GetEnumerator()
        End Function
#End Region

#Region "CopyTo"
        ''' <summary>
        ''' Copia a colecao para o array passado a partir do indice passado.
        ''' </summary>
        Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
            _foreachList.CopyTo(array, index)
        End Sub
#End Region

#Region "Item/Indexador"
        ''' <summary>
        ''' Indexador usando a Chave associada aos objetos da coleção. 
        ''' </summary>
        ''' <param name="Key">Chave associada ao objeto desejado.</param>
        Public ReadOnly Property Item(ByVal key As String) As System.IComparable
            Get
                ' A missing key returns Nothing rather than throwing. Hashtable rejects a key of
                ' Nothing with ArgumentNullException.
                If _keyList.ContainsKey(key) Then
                    Return CType(_keyList.Item(key), System.IComparable)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Indexador usandando um indice.
        ''' </summary>
        ''' <param name="Index">Indice do objeto desejado.</param>
        ''' <exception cref="Solrato.Exceptions.InvalidArgumentException">Disparada caso haja valor invalido passado no parametro.</exception>
        Public ReadOnly Property Item(ByVal index As Integer) As System.IComparable
            Get
                ' The index is a position in sorted order, not in insertion order.
                If (index < _foreachList.Count) AndAlso (index >= 0) Then
                    Return CType(_foreachList.Item(index), System.IComparable)
                Else
                    Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.OutOfRange)
                End If
            End Get
        End Property
#End Region

#Region "Add/Remove/Sort"

        ''' <summary>
        ''' Inclui um item na coleção. 
        ''' </summary>
        ''' <param name="key">Chave associada ao item.</param>
        ''' <param name="item">Item a ser inserido, o objeto deve ser derivado de IComparable para ser usado na colecao.</param>
        ''' <exception cref="Solrato.Exceptions.InvalidArgumentException">Disparada caso a chave ja existe na lista.</exception>
        Public Sub Add(ByVal key As String, ByVal item As System.IComparable)
            ' When sorting is on, every Add sorts both lists in full, so adding n items one at a
            ' time sorts n times. BeginUpdate avoids that.
            If Not _keyList.ContainsKey(key) Then
                If myLog.IsDebugEnabled Then myLog.Debug("Add: before add key=" & key & vbCrLf & Me.ToString)
                _keyList.Add(key, item)
                _sortedList.Add(New SortWrapper(key, item))
                _foreachList.Add(item)
                ' Both lists are sorted with the same comparison so that the wrapper and the item
                ' at each position stay the same entry.
                If _sort Then
                    If Not _comparer Is Nothing Then
                        _sortedList.Sort(New SortWrapperComparer(_comparer))
                        _foreachList.Sort(_comparer)
                    Else
                        _sortedList.Sort()
                        _foreachList.Sort()
                    End If
                End If
                If myLog.IsDebugEnabled Then myLog.Debug("Add: after add key=" & key & vbCrLf & Me.ToString)
            Else
                Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.DuplicateItem, key)
            End If

        End Sub

        ''' <summary>
        ''' Remove um objeto da colecao usando a chave associada.
        ''' </summary>
        ''' <param name="key">Chave associada ao objeto a ser removido da colecao.</param>
        Public Sub Remove(ByVal key As String)
            If _keyList.ContainsKey(key) Then
                Dim swr As SortWrapper
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: before remove key=" & key & vbCrLf & Me.ToString)
                _keyList.Remove(key)

                'deleta da lista ordena mais facil
                For i As Integer = 0 To _sortedList.Count - 1
                    ' The key is found by a linear scan of the wrappers. A wrapper's position
                    ' matches its item's position in _foreachList, so the same index removes the
                    ' bare item.
                    swr = CType(_sortedList.Item(i), SortWrapper)
                    If swr.Key.Equals(key) Then
                        _sortedList.RemoveAt(i)
                        _foreachList.RemoveAt(i)
                        Exit For
                    End If
                Next
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: after remove key=" & key & vbCrLf & Me.ToString)
            End If
        End Sub

        ''' <summary>
        ''' Remove um objeto da coleção usando o indice do objeto. 
        ''' </summary>
        ''' <param name="index">Indice do subconjunto a ser removido.</param>
        ''' <remarks>Quando um objeto é removido da colecao os indices dos objetos inseridos depois dela são decrementados.</remarks>
        Public Sub Remove(ByVal index As Integer)
            ' The index counts sorted positions, and entries after it shift down by one.
            If (index < _sortedList.Count) AndAlso (index >= 0) Then
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: before remove index=" & index.ToString & vbCrLf & Me.ToString)
                Dim swr As SortWrapper
                ' The wrapper is read before removal because its key is needed to clear _keyList
                ' afterwards.
                swr = CType(_sortedList.Item(index), SortWrapper)
                _sortedList.RemoveAt(index)
                _foreachList.RemoveAt(index)
                _keyList.Remove(swr.Key)
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: after remove index=" & index.ToString & vbCrLf & Me.ToString)
            Else
                Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.OutOfRange)
            End If
        End Sub

        ''' <summary>
        ''' Sort the array. It is rarely necessary to call this.
        ''' </summary>
        ''' <remarks>
        ''' This is used if BeginUpdate and EndUpdate are used to add a group of elements.
        ''' </remarks>
        Public Sub Sort()
            If myLog.IsDebugEnabled Then myLog.Debug("Sort: before sort " & vbCrLf & Me.ToString)
            ' Uses the same choice of comparison as Add, so a manual Sort restores the order Add
            ' would have produced.
            If Not _comparer Is Nothing Then
                _sortedList.Sort(New SortWrapperComparer(_comparer))
                _foreachList.Sort(_comparer)
            Else
                _sortedList.Sort()
                _foreachList.Sort()
            End If
            If myLog.IsDebugEnabled Then myLog.Debug("Sort: after sort " & vbCrLf & Me.ToString)
        End Sub

        ''' <summary>
        ''' Sort the collection. It is rarely necessary to call this.
        ''' </summary>
        ''' <param name="comparer">Comparation class.</param>
        ''' <remarks>
        ''' This is used if BeginUpdate and EndUpdate are used to add a group of elements.
        ''' </remarks>
        Public Sub Sort(ByVal comparer As System.Collections.IComparer)
            If myLog.IsDebugEnabled Then myLog.Debug("Sort: before sort " & vbCrLf & Me.ToString)
            ' The given comparer is used for this call only. _comparer is unchanged, so the next
            ' Add resorts with the stored comparer or the default.
            _sortedList.Sort(New SortWrapperComparer(comparer))
            _foreachList.Sort(comparer)
            If myLog.IsDebugEnabled Then myLog.Debug("Sort: after sort " & vbCrLf & Me.ToString)
        End Sub

        ''' <summary>
        ''' Verifica se a a chave existe na colecao.
        ''' </summary>
        ''' <param name="key">Chave a ser pesquisada</param>
        ''' <returns>retorna TRUE caso a chave já fora inserida na colecao senao false</returns>
        Public Function ContainsKey(ByVal key As String) As Boolean
            Return _keyList.ContainsKey(key)
        End Function

        ''' <summary>
        ''' Retorna uma string indicando todos os elementos da coleção. 
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sbuilder As New System.Text.StringBuilder
            Dim i As Integer
            sbuilder.Append("keys[")
            ' Keys and items are printed in sorted position, with no trailing comma after the last
            ' entry. For three entries, positions 0 and 1 get commas, i ends at 2, and position 2
            ' is appended after the loop.
            If _foreachList.Count > 0 Then
                For i = 0 To _sortedList.Count - 2
                    sbuilder.Append(CType(_sortedList(i), SortWrapper).Key)
                    sbuilder.Append(",")
                Next
                sbuilder.Append(CType(_sortedList(i), SortWrapper).Key)
            End If
            sbuilder.Append("]" & vbCrLf)

            sbuilder.Append("items[")
            If _sortedList.Count > 0 Then
                For i = 0 To _sortedList.Count - 2
                    sbuilder.Append(CType(_sortedList(i), SortWrapper).Item.ToString)
                    sbuilder.Append(",")
                Next
                sbuilder.Append(CType(_sortedList(i), SortWrapper).Item.ToString)
            End If
            sbuilder.Append("]")

            Return sbuilder.ToString
        End Function
#End Region

#Region "Others"
        ''' <summary>
        ''' If many elements will be added at the same time you can make adds more efficient by calling BeginUpdate
        ''' before inserting a group of new items and call EndUpdate when you are done. It is your responsibility not
        ''' to call sort or access an element of the array between calling BeginUpdate and EndUpdate. You do not have to
        ''' call BeginUpdate.
        ''' </summary>
        Public Sub BeginUpdate()
            ' Between this call and EndUpdate, Add appends in arrival order, so indexes do not
            ' reflect sorted order.
            _sort = False
        End Sub

        ''' <summary>
        ''' See BeginUpdate.
        ''' </summary>
        Public Sub EndUpdate()
            ' This only re-enables sorting for later Adds. Items added during the batch stay
            ' unsorted until Sort is called or the next Add sorts the whole list.
            _sort = True
        End Sub
#End Region

#Region "SortWrapper"
        ''' <summary>
        ''' Class used to allow us to implement IComparable on 
        ''' a reference type, necessary to allow Array.Sort to be
        ''' called.
        ''' </summary>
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

            Public Sub New(ByVal key As String, ByVal item As System.IComparable)
                _key = key
                _item = item
            End Sub


            ''' <summary>
            ''' Implements IComparable
            ''' </summary>
            ''' <param name="obj">3a object</param>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
                ' Orders wrappers by their items, so with the default comparison _sortedList ends
                ' in the same order as _foreachList. Comparing against anything that is not a
                ' SortWrapper throws InvalidCastException.
                Return _item.CompareTo(CType(obj, SortWrapper).Item)
            End Function
        End Class

        ''' <summary>
        ''' Applies an item comparer to the items held by two SortWrapper objects.
        ''' </summary>
        Private Class SortWrapperComparer
            Implements System.Collections.IComparer
            Private _itemComparer As System.Collections.IComparer

            Public Sub New(ByVal itemComparer As System.Collections.IComparer)
                If itemComparer Is Nothing Then itemComparer = System.Collections.Comparer.Default
                _itemComparer = itemComparer
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                Return _itemComparer.Compare(CType(x, SortWrapper).Item, CType(y, SortWrapper).Item)
            End Function
        End Class
#End Region
    End Class
End Namespace
