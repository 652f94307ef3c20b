''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: EnvironmentVariableItemCollectionBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Represents a collection of EnvironmentVariableItems.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class EnvironmentVariableItemCollectionBase
    Implements System.Collections.IEnumerable
    Implements System.IDisposable

#Region "Private Members"
    ''' <summary>Holds the environment variables as Dictionary.</summary>
    Protected _environmentVariables As Generic.Dictionary(Of String, EnvironmentVariableItemBase)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new EnvironmentVariableItemCollection instance.
    ''' </summary>
    Protected Sub New()
        ' Keys compare case-insensitively with invariant culture, so "temp" and "TEMP" address the
        ' same variable.
        _environmentVariables = New Generic.Dictionary(Of String, EnvironmentVariableItemBase)(System.StringComparer.InvariantCultureIgnoreCase)
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Adds a EnvironmentVariableItem object to the collection.
    ''' </summary>
    ''' <param name="variable">The object to be added to the collection.</param>
    Protected Sub Add(ByVal variable As EnvironmentVariableItemBase)
        ' A duplicate key under that comparer throws ArgumentException. A Nothing key throws
        ' ArgumentNullException.
        _environmentVariables.Add(variable.Key, variable)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Gets the items for the given key.
    ''' </summary>
    ''' <value>item key.</value>
    ''' <returns>The item with key Key.</returns>
    Default Public ReadOnly Property Item(ByVal key As String) As EnvironmentVariableItemBase
        Get
            ' A missing key throws KeyNotFoundException. Derived classes can use ItemNoException
            ' to get Nothing instead.
            Return _environmentVariables.Item(key)
        End Get
    End Property
    ''' <summary>
    ''' Gets the EnvironmentVariableItem for the given key.
    ''' </summary>
    ''' <value>EnvironmentVariable key.</value>
    ''' <returns>EnvironmentVariableItem</returns>
    Default Public ReadOnly Property Item(ByVal key As EnvironmentVariableKeys) As EnvironmentVariableItemBase
        Get
            ' The enum member name, as returned by ToString, is the lookup text, so it follows the
            ' same case-insensitive rule.
            Return Item(key.ToString())
        End Get
    End Property
    ''' <summary>
    ''' Gets the item for the given key.
    ''' </summary>
    ''' <returns>The item with key Key or NOTHING if the key does not exist.</returns>
    Protected Function ItemNoException(ByVal key As String) As EnvironmentVariableItemBase
        ' Returns Nothing for an absent key instead of throwing.
        If Not _environmentVariables.ContainsKey(key) Then
            Return Nothing
        Else
            Return _environmentVariables.Item(key)
        End If
    End Function
    ''' <summary>
    ''' Gets the item for the given key.
    ''' </summary>
    ''' <returns>The item with key Key or NOTHING if the key does not exist.</returns>
    Protected Function ItemNoException(ByVal key As EnvironmentVariableKeys) As EnvironmentVariableItemBase
        Return ItemNoException(key.ToString())
    End Function

    ''' <summary>
    ''' Removes a item by the given Key.
    ''' </summary>
    ''' <param name="key">Key.</param>
    Friend Sub Remove(ByVal key As String)
        ' Removing an absent key does nothing. The removed item is not disposed.
        _environmentVariables.Remove(key)
    End Sub

    ''' <summary>
    ''' Checks whether a particular key exists in the collection.
    ''' </summary>
    ''' <param name="key">Key.</param>
    ''' <returns>True if exists; otherwise False.</returns>
    Public Function ContainsKey(ByVal key As String) As Boolean
        Return _environmentVariables.ContainsKey(key)
    End Function
    ''' <summary>
    ''' Checks whether a particular key exists in the collection.
    ''' </summary>
    ''' <param name="key">Key.</param>
    ''' <returns>True if exists; otherwise False.</returns>
    Public Function ContainsKey(ByVal key As EnvironmentVariableKeys) As Boolean
        Return _environmentVariables.ContainsKey(key.ToString())
    End Function

    ''' <summary>
    ''' Gets the number of items in the collection.
    ''' </summary>
    ''' <returns>number or items in the collection.</returns>
    Public ReadOnly Property Count() As Integer
        Get
            Return _environmentVariables.Count
        End Get
    End Property
#End Region

#Region "Interface Implementation"

#Region "IEnumerable"
    ''' <summary>
    ''' Gets a EnvironmentVariableEnumerator object.
    ''' </summary>
    ''' <returns>EnvironmentVariableEnumerator object.</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Dictionary value order is not specified, so callers must not rely on the order in which
        ' variables are enumerated.
        Return _environmentVariables.Values.GetEnumerator
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False		' To detect redundant calls

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    ''' <param name="disposing">Indicates whether the object is being disposed.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _environmentVariables IsNot Nothing Then
                    ' Disposes every variable before dropping the dictionary. The collection owns
                    ' its items.
                    For Each variable As EnvironmentVariableItemBase In _environmentVariables.Values
                        variable.Dispose()
                    Next
                    _environmentVariables = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean)
        ' above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
