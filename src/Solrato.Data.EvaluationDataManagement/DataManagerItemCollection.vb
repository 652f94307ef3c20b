''' <summary>
''' Holds the loaded DataManagerItem objects in insertion order. It hands them out by a one-based
''' file number, enumerates them, and disposes each one when disposed.
''' </summary>
Public Class DataManagerItemCollection
    Implements IEnumerable, IDisposable

#Region "Declarations"

    Private _dataManagers As New List(Of DataManagerItem)

#End Region

#Region "Constructors"

    Friend Sub New()
    End Sub

#End Region

#Region "Methods"

    Friend Sub Add(ByVal dataManager As DataManagerItem)
        _dataManagers.Add(dataManager)
    End Sub

    Public Function Item(ByVal fileNumber As Integer) As DataManagerItem
        ' File numbers are one-based. With two items, 1 and 2 return the first and second, while 0
        ' or 3 return Nothing instead of throwing.
        If fileNumber < 1 Or fileNumber > _dataManagers.Count Then Return Nothing
        Return _dataManagers(fileNumber - 1)
    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property Count() As Integer
        Get
            Return _dataManagers.Count
        End Get
    End Property

#End Region

#Region "Interface IEnumerable"

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _dataManagers.GetEnumerator
    End Function

#End Region

#Region "Interface IDisposable"

    Friend Sub Dispose() Implements System.IDisposable.Dispose
        For Each item As DataManagerItem In _dataManagers
            item.Dispose()
        Next
    End Sub

#End Region

End Class
