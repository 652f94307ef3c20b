Imports System.Collections.Specialized
Imports log4net

Namespace Collections
    ''' <summary>
    ''' Uma lista ordenada de string e object sem repeticao. 
    ''' </summary>
    Public Class OrderedCollection
        Inherits System.Collections.Specialized.NameObjectCollectionBase

        ''' <summary>
        ''' Log da classe.
        ''' </summary>
        Protected Shared myLog As log4net.ILog

        ''' <summary>
        ''' Construtor default da classe.
        ''' </summary>
        Public Sub New()
            ' The logger is Shared, so each new instance reassigns the one logger all instances
            ' use. DeclaringType is the class declaring this constructor, so subclasses still log
            ' under OrderedCollection.
            myLog = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)
        End Sub

        ''' <summary>
        ''' Verifica se a chave existe dentro da lista. 
        ''' </summary>
        ''' <param name="key">Chave a ser pesquisada dentro da lista.</param>
        Public Function ContainsKey(ByVal key As Object) As Boolean
            ' Keys are stored by their ToString form, so an Integer 5 and the String "5" address
            ' the same entry. A key of Nothing throws before the lookup.
            Dim item As Object = BaseGet(key.ToString)
            If Not (item Is Nothing) Then
                Return True
            Else
                For Each storedKey As String In BaseGetAllKeys()
                    If String.Compare(storedKey, key.ToString, StringComparison.InvariantCultureIgnoreCase) = 0 Then Return True
                Next
                Return False
            End If
        End Function

        ''' <summary>
        ''' Retorna todos os valores incluidos nela.
        ''' </summary>
        Public ReadOnly Property Values() As Object()
            Get
                Return BaseGetAllValues()
            End Get
        End Property

        ''' <summary>
        ''' Retorna todas as chaves incluidas na colecao.
        ''' </summary>
        Public ReadOnly Property Keys() As Object()
            Get
                Return BaseGetAllKeys()
            End Get
        End Property

#Region "Indexador"

        ''' <summary>
        ''' Indexador para acessar/incluir um item na colecao. 
        ''' </summary>
        ''' <param name="key">Chave com que se deseja acessar/incluir o item.</param>
        Default Public Property Item(ByVal key As Object) As Object
            Get
                ' A missing key returns Nothing rather than throwing.
                Return BaseGet(key.ToString)
            End Get
            Set(ByVal Value As Object)
                ' BaseSet adds the key when it is absent, so this setter never rejects a new key,
                ' unlike Add.
                BaseSet(key.ToString, Value)
            End Set
        End Property

        ''' <summary>
        ''' Seta um item associado com uma chave.
        ''' </summary>
        ''' <param name="key">Chave usada para associar o objeto.</param>
        ''' <param name="item">Novo item.</param>
        ''' <remarks>Caso a chave ja esteja presente, o objeto sera substituido. Caso contrario, será adicionado uma nova chave e objeto.</remarks>
        Public Sub SetItem(ByVal key As Object, ByVal item As Object)
            If ContainsKey(key) Then
                BaseSet(key.ToString, item)
            Else
                BaseAdd(key.ToString, item)
            End If
        End Sub

        ''' <summary>
        ''' Indexador para acessar/incluir um item na colecao. 
        ''' </summary>
        ''' <param name="index">Chave com que se deseja acessar/incluir o item.</param>
        Default Public Property Item(ByVal index As Integer) As Object
            Get
                ' An Integer argument binds to this overload and is treated as a position, not a
                ' key. Pass a numeric key as a String to reach the key overload. Valid positions
                ' run from 0 to Count - 1.
                If (index < Count) AndAlso (index >= 0) Then
                    Return BaseGet(index)
                Else
                    Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.OutOfRange)
                End If
            End Get
            Set(ByVal Value As Object)
                If (index < Count) AndAlso (index >= 0) Then
                    BaseSet(index, Value)
                Else
                    Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.OutOfRange)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Seta um item associado com uma chave passada.
        ''' </summary>
        ''' <param name="index">Indice do item desejado.</param>
        ''' <param name="item">Novo item.</param>
        Public Sub SetItem(ByVal index As Integer, ByVal item As Object)
            If (index < Count) AndAlso (index >= 0) Then
                BaseSet(index, item)
            Else
                Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.OutOfRange)
            End If
        End Sub
#End Region

#Region "Metodos"

        ''' <summary>
        ''' Inclui um item a colecao. 
        ''' </summary>
        ''' <param name="key">Chave associada ao item.</param>
        ''' <param name="item">Objeto a ser inserido.</param>
        ''' <exception cref="Solrato.Exceptions.InvalidArgumentException">Disparada caso a chave ja existe na lista.</exception>
        Public Sub Add(ByVal key As Object, ByVal item As Object)
            ' Duplicates are rejected here, while SetItem and the key setter replace the existing
            ' value instead.
            If Not ContainsKey(key) Then
                If myLog.IsDebugEnabled Then myLog.Debug("Add: before add key=" & key.ToString & vbCrLf & Me.ToString)
                BaseAdd(key.ToString, item)
                If myLog.IsDebugEnabled Then myLog.Debug("Add: after add key=" & key.ToString & vbCrLf & Me.ToString)
            Else
                Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.DuplicateItem, key.ToString)
            End If
        End Sub

        ''' <summary>
        ''' Remove um item associado com uma chave passada.
        ''' </summary>
        ''' <param name="key">Chave associada ao item desejado.</param>
        Public Sub Remove(ByVal key As Object)
            ' A missing key is ignored without an exception, unlike the index overload below.
            If ContainsKey(key) Then
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: before remove key=" & key.ToString & vbCrLf & Me.ToString)
                BaseRemove(key.ToString)
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: after remove key=" & key.ToString & vbCrLf & Me.ToString)
            End If
        End Sub

        ''' <summary>
        ''' Remove um item com um indice passado.
        ''' </summary>
        ''' <param name="index">indice do item.</param>
        ''' <exception cref="Solrato.Exceptions.InvalidArgumentException">Disparada caso haja valor invalido passado no parametro.</exception>
        Public Sub Remove(ByVal index As Integer)
            If (index < Count) AndAlso (index >= 0) Then
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: before remove index=" & index & vbCrLf & Me.ToString)
                ' Later entries shift down one position, so an index held across this call may now
                ' point at the next item.
                BaseRemoveAt(index)
                If myLog.IsDebugEnabled Then myLog.Debug("Remove: after remove index=" & index & vbCrLf & Me.ToString)
            Else
                Throw New Solrato.Exceptions.InvalidArgumentException(Solrato.Exceptions.InvalidArgumentExceptionType.OutOfRange)
            End If
        End Sub

        ''' <summary>
        ''' Retorna uma string formatada com as chaves e os valores da colecao. 
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sbuilder As New System.Text.StringBuilder
            Dim i As Integer
            sbuilder.Append("keys[")
            If Me.Count > 0 Then
                ' The loop stops one short so the last entry is written without a trailing comma.
                ' For Count = 3 it appends positions 0 and 1 with commas, leaves i at 2, and the
                ' next append writes position 2. For Count = 1 the loop body never runs and i
                ' stays 0.
                For i = 0 To Me.Count - 2
                    sbuilder.Append(MyBase.Keys(i).ToString)
                    sbuilder.Append(",")
                Next
                sbuilder.Append(MyBase.Keys(i).ToString)
            End If
            sbuilder.Append("]" & vbCrLf)

            sbuilder.Append("values[")
            If Me.Count > 0 Then
                For i = 0 To Me.Count - 2
                    sbuilder.Append(Convert.ToString(Me.BaseGet(i)))
                    sbuilder.Append(",")
                Next
                sbuilder.Append(Convert.ToString(Me.BaseGet(i)))
            End If
            sbuilder.Append("]")

            Return sbuilder.ToString
        End Function

        ''' <summary>
        ''' Retorna um enumerator sobre a colecao.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator
            ' Enumerates an array of the values, not the keys, in insertion order, taken when this
            ' is called.
            Return BaseGetAllValues.GetEnumerator()
        End Function
#End Region

    End Class

End Namespace
