''' <summary>
''' This abstract class is reprasented of an aggregation of <see cref="WindowItemBase"/> 
''' objects in form of a collection. This collection may contain zero (0) to many 
''' <see cref="WindowItemBase"/> objects. If the number of such objects contained in 
''' the collection is one (1), then this window is refereed to as "Cycle".
''' </summary>
Public MustInherit Class WindowItemCollectionBase
    Implements IEnumerable, IDisposable

#Region "Declarations"
    ''' <summary>
    ''' Holds all of the window items in the collection.
    ''' </summary>
    Protected _windows As List(Of WindowItemBase)
#End Region

#Region "Protected Constructors"

    Protected Sub New()
        _windows = New List(Of WindowItemBase)
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Adds a window to the collection.
    ''' </summary>
    ''' <param name="window">The <see cref="WindowItemBase"/> object to add to 
    ''' the window collection</param>
    Protected Sub Add(ByVal window As WindowItemBase)
        ' A Nothing window throws ArgumentNullException.
        If (window Is Nothing) OrElse (window.Name Is Nothing) Then
            Throw New ArgumentNullException
        End If
        ' Names must be unique so that Item(String), ContainsKey and Remove(String) always resolve
        ' to a single window.
        Dim existingWindow As WindowItemBase = ItemNoException(window.Name)
        If existingWindow IsNot Nothing Then
            Throw New ArgumentException("A window with the name """ & window.Name & """ already exists in the collection.")
        End If

        _windows.Add(window)
    End Sub

    ''' <summary>
    ''' A private version of the return index property.
    ''' </summary>
    ''' <param name="windowName">The window name (1 based).</param>
    ''' <returns>A <see cref="WindowItemBase"/> object at index 'windowName'.</returns>
    Protected Function ItemNoException(ByVal windowName As String) As WindowItemBase
        ' This is a linear scan that returns the first window with a matching name, or Nothing
        ' when there is none.
        For Each window As WindowItemBase In _windows
            If window.Name = windowName Then
                Return window
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns a <see cref="WindowItemBase"/> object at index 'index'.
    ''' </summary>
    ''' <param name="index">The window zero-based index.</param>
    ''' <returns>A <see cref="WindowItemBase"/> object at index 'index'.</returns>
    Default Public ReadOnly Property Item(ByVal index As Integer) As WindowItemBase
        Get
            ' The index is the zero-based list position in insertion order. Item(0) need not be
            ' window "1".
            Return _windows(index)
        End Get
    End Property

    ''' <summary>
    ''' Return a <see cref="WindowItemBase"/> object with name 'windowName'.
    ''' </summary>
    ''' <param name="windowName">The window name (1 based).</param>
    ''' <returns>A <see cref="WindowItemBase"/> object with name 'windowName' if found.
    ''' </returns>
    Default Public ReadOnly Property Item(ByVal windowName As String) As WindowItemBase
        Get
            ' Unlike ItemNoException, this throws for both a Nothing name and a missing name.
            If windowName Is Nothing Then
                Throw New ArgumentNullException
            End If
            Dim window As WindowItemBase = ItemNoException(windowName)
            If window Is Nothing Then
                Throw New KeyNotFoundException("The window with the name """ & windowName & """ does not exist in the collection.")
            End If
            Return window
        End Get
    End Property

    ''' <summary>
    ''' Determines whether the collection contain the name 'windowName'.
    ''' </summary>
    ''' <param name="windowName"></param>
    ''' <returns></returns>
    Public Function ContainsKey(ByVal windowName As String) As Boolean
        ' ContainsKey(Nothing) returns False rather than throwing.
        Return Not (ItemNoException(windowName) Is Nothing)
    End Function

    ''' <summary>
    ''' Removes the window at index 'index'.
    ''' </summary>
    ''' <param name="index"></param>
    Protected Sub Remove(ByVal index As Integer)
        ' An invalid index throws ArgumentOutOfRangeException. The removed window is not disposed.
        _windows.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Removes the window named 'windowName'
    ''' </summary>
    ''' <param name="windowName"></param>
    Protected Sub Remove(ByVal windowName As String)
        If windowName Is Nothing Then
            Throw New ArgumentNullException
        End If
        Dim window As WindowItemBase = ItemNoException(windowName)
        ' Unlike Item(String), a missing name is ignored silently.
        If window Is Nothing Then
            'Nothing to remove
            Exit Sub
        End If
        ' The removed window is not disposed, and a later Dispose of the collection no longer
        ' reaches it.
        _windows.Remove(window)
    End Sub

    ''' <summary>
    ''' Returns the number of <see cref="WindowItemBase"/> objects in the collection.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return _windows.Count
        End Get
    End Property

    ''' <summary>
    ''' Allows for enumeration of the collection's elements.
    ''' </summary>
    ''' <returns>An enumerator that iterates through the collection.</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' This is the list's own enumerator, so adding or removing windows while enumerating
        ' throws InvalidOperationException.
        Return _windows.GetEnumerator
    End Function
#End Region

#Region "IDisposable Pattern"

    Private disposedValue As Boolean = False    ' To detect redundant calls

    ''' <summary>
    ''' Releases any unmanaged resources and calls the <see cref="IDisposable.Dispose"/> method of any
    ''' objects that are aggregated by the instance.
    ''' </summary>
    ''' <param name="disposing">Indicates explicit disposal of resources:</param>
    ''' <remarks>If the object instance is not disposed explicitly with the <see cref="IDisposable.Dispose"/>
    ''' or <see cref="M:IDisposable.WindowItemCollectionBase.Dispose"/> methods, then this method gets called by the
    ''' garbage collector with <paramref name="disposing"/> receiving a value of <see langword="False" />.
    ''' When the method is called with <paramref name="disposing"/> hvaing a value of <see langword="True" />,
    ''' it is safe to dispose any managed object references as well as free unmanaged resources.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _windows IsNot Nothing Then
                    ' Every window still in the list is disposed along with the collection.
                    For Each mWindow As WindowItemBase In _windows
                        mWindow.Dispose()
                    Next
                    _windows = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Releases the resources internally managed by the current instance.
    ''' </summary>
    ''' <remarks>If a third-party is required to dispose this instance of the object, then 
    ''' <see cref="IDisposable.Dispose"/> or <see cref="M:IDisposable.WindowItemCollectionBase.Dispose"/> methods 
    ''' must be explicitly called by the thrid-party's code.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
