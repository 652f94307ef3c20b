' Keeps report points in a list that is re-sorted by the points' own comparison (time first, then
' baseline points ahead of others) and finds them by name, ignoring case, with a linear scan.
' Adding rejects a Nothing name or a name already present in any casing. Removing an absent name
' does nothing. Disposing disposes every contained point and drops the list.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System

Public MustInherit Class ReportPointItemCollectionBase
    Implements IEnumerable, IDisposable

#Region " Member variables "

    Protected _reportPoints As New List(Of ReportPointItemBase)

#End Region

#Region " Constructor "

    Protected Sub New()
        'Nothing to do
    End Sub

#End Region

#Region " Public methods "

    Protected Sub Add(ByVal newReportPoint As ReportPointItemBase)

        If newReportPoint.Name Is Nothing Then Throw New ArgumentNullException("The report point name is a null reference")

        If ContainsKey(newReportPoint.Name) Then
            Throw New ArgumentException("A report point with the name """ & newReportPoint.Name & """ already exists in the collection.")
        End If

        _reportPoints.Add(newReportPoint)
        ' Sorting after each add keeps enumeration in time order. List.Sort is not stable, so
        ' points with equal time and equal baseline flag may come out in either relative order.
        _reportPoints.Sort()

    End Sub

    Default Public ReadOnly Property Item(ByVal reportPointName As String) As ReportPointItemBase
        Get

            If reportPointName Is Nothing Then Throw New ArgumentNullException("The report point name is a null reference")

            Dim rp As ReportPointItemBase = Me.ItemNoException(reportPointName)

            If rp Is Nothing Then Throw New KeyNotFoundException("The report point with the name """ & reportPointName & """ does not exist in the collection.")

            Return (rp)
        End Get
    End Property

Protected ReadOnly Property ItemNoException(ByVal reportPointName As String) As ReportPointItemBase
Get

For Each rp As ReportPointItemBase In _reportPoints
	' With ignoreCase True, "Base" and "base" are treated as the same key. Each lookup walks the
	' whole list, so its cost grows with the number of points.
	If String.Compare(rp.Name, reportPointName, True) = 0 Then Return rp
Next

Return Nothing

End Get
End Property


Public Function ContainsKey(ByVal reportPointName As String) As Boolean
Return (Me.ItemNoException(reportPointName) IsNot Nothing)
End Function

Protected Sub Remove(ByVal reportPointName As String)

If reportPointName Is Nothing Then Throw New ArgumentNullException("The report point name is a null reference")

Dim rp As ReportPointItemBase = Me.ItemNoException(reportPointName)

' Unlike Item, which throws KeyNotFoundException, a name that is not found is silently ignored
' here.
If rp Is Nothing Then Exit Sub

_reportPoints.Remove(rp)

End Sub

Public ReadOnly Property Count() As Integer
Get
Return _reportPoints.Count
End Get
End Property

#End Region

#Region " IEnumerable "
Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

' Yields points in sorted order. Calling Add or Remove during a For Each invalidates this
' enumerator.
Return _reportPoints.GetEnumerator

End Function
#End Region

#Region " IDisposable "
Private disposedValue As Boolean = False        ' To detect redundant calls

Protected Overridable Sub Dispose(ByVal disposing As Boolean)
If Not Me.disposedValue Then
If disposing Then
	If Not _reportPoints Is Nothing Then
		For Each rp As ReportPointItemBase In _reportPoints
			rp.Dispose()
		Next rp
		_reportPoints = Nothing
	End If
End If
End If
Me.disposedValue = True
End Sub

Public Sub Dispose() Implements IDisposable.Dispose
Dispose(True)
GC.SuppressFinalize(Me)
End Sub
#End Region

End Class
