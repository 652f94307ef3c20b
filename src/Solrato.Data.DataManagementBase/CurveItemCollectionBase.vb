Imports System
Imports System.Collections
Imports System.Collections.Generic

''' <summary>
''' Curves are keyed by name in a SortedList, so enumeration follows name order under the
''' default comparer.
''' </summary>
Public MustInherit Class CurveItemCollectionBase
    Implements IEnumerable, IDisposable

#Region "Constructor"

    Protected Sub New()
        MyBase.new()

        _curves = New SortedList
    End Sub


#End Region ' Constructor

#Region "Methods"

    ''' <summary>
    ''' On a clash the curve is renamed and its own name updated to match the key. For example,
    ''' adding "A" twice stores "A" and "A ~2"; a third gives "A ~3".
    ''' </summary>
    Protected Friend Sub Add(ByVal curveItem As CurveItemBase)
        'avoid name clash by renaming
        Dim aSuffix As Integer = 2
        Dim aNewName As String = curveItem.Name
        While _curves.ContainsKey(aNewName)
            aNewName = curveItem.Name + " ~" + aSuffix.ToString()
            aSuffix = aSuffix + 1
        End While
        curveItem.BDataCurve.Name = aNewName
        _curves.Add(aNewName, curveItem)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Throws KeyNotFoundException for an unknown name; ItemNoException returns Nothing
    ''' instead.
    ''' </summary>
    Public ReadOnly Property Item(ByVal key As String) As CurveItemBase
        Get
            If Not _curves.ContainsKey(key) Then
                Throw New Generic.KeyNotFoundException()
            End If

            Return CType(_curves.Item(key), CurveItemBase)
        End Get

    End Property 'Item


    ''' <summary>
    ''' Return the curve with a defined name, do not throw exceptions if not found.
    ''' </summary>
    Protected Function ItemNoException(ByVal key As String) As CurveItemBase
        If Not _curves.ContainsKey(key) Then
            Return Nothing
        End If

        Return CType(_curves.Item(key), CurveItemBase)
    End Function 'ItemNoException


    ''' <summary>
    ''' Does not dispose the curve. An unknown key leaves the list unchanged without an error.
    ''' </summary>
    Protected Sub Remove(ByVal key As String)
        _curves.Remove(key)
    End Sub

    ''' <summary>
    ''' Return true if the curve name is defined
    ''' </summary>
    Default Public ReadOnly Property ContainsKey(ByVal curveName As String) As Boolean
        Get
            Return _curves.ContainsKey(curveName)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return _curves.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _curves.Values.GetEnumerator
    End Function

#End Region

#Region "MemberData"

    Protected _curves As SortedList

#End Region ' MemberData

#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Disposes every curve still held, so curves removed earlier are not disposed here.
        If Not Me.disposedValue Then
            If disposing Then
                If _curves IsNot Nothing Then
                    Dim curve As CurveItemBase
                    For Each curve In _curves.Values
                        curve.Dispose()
                    Next
                    _curves = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region ' IDisposable Support

    ' To detect redundant calls
    Private disposedValue As Boolean = False

End Class
