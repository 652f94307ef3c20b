' Abstract base for a named group of KinCurveItem curves that the group owns: Init and Dispose
' both dispose the curves it holds. The constructor only creates an empty list. Derived classes
' populate _curves and call Init to reset the name and drop old curves first. Each curve's
' Included flag drives the counts, the cycle-name outputs and the optional included-only
' comparison. Enumeration hands out the list's own enumerator.
Imports System.Collections.Specialized

Public MustInherit Class SubSetItem
 Implements IEnumerable(Of KinCurveItem)
 Implements IDisposable

 Protected _curves As List(Of KinCurveItem)
 Protected _curveName As String

#Region "IDisposable Support"
 Protected disposedValue As Boolean = False        ' To detect redundant calls

 ''' <summary>
 ''' Protected, so only derived classes can create a subset.
 ''' </summary>
 Protected Sub New()
  _curves = New List(Of KinCurveItem)
 End Sub

 ''' <summary>
 ''' Curves are disposed before Clear because the subset owns them. Clearing alone would leave them
 ''' undisposed.
 ''' </summary>
 Protected Sub Init(ByVal curveName As String)

  For Each curve As KinCurveItem In _curves
   curve.Dispose()
  Next

  _curves.Clear()

  _curveName = curveName

 End Sub

 Friend ReadOnly Property CurveName() As String
  Get
   Return _curveName
  End Get
 End Property

 ''' <summary>
 ''' Only the first curve matching both file number and cycle number is changed. The return value
 ''' reports whether any curve matched.
 ''' </summary>
 Friend Function SetCurveIncludeState(ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal includeState As Boolean) As Boolean

  For Each crv As KinCurveItem In _curves
   If crv.FileNumber = fileIndex And crv.CycleNumber = cycleNumber Then
    crv.Included = includeState
    Return True
   End If
  Next

  Return False

 End Function

 Friend Sub SetAllCurvesIncludeState(ByVal newIncludeState As Boolean)

  For Each crv As KinCurveItem In _curves
   crv.Included = newIncludeState
  Next

 End Sub

 Friend ReadOnly Property Count() As Integer
  Get
   Return _curves.Count
  End Get
 End Property

 Friend ReadOnly Property NumberOfIncludedCurves() As Integer
  Get
   Dim count As Integer = 0

   For Each curve As KinCurveItem In _curves
    If curve.Included Then
     count = count + 1
    End If
   Next

   Return count
  End Get
 End Property

 ''' <summary>
 ''' For included cycles "A" and "C" this yields "A;C". With none included, or no curves at all, it
 ''' yields "".
 ''' </summary>
 Friend Function AllIncludedCycleNames() As String

  Dim s As String = ""

  For Each crv As KinCurveItem In _curves
   If crv.Included Then
    s = s & crv.CycleName & ";"
   End If
  Next

  If s = "" Then
   Return ""
  Else
   ' Drops the trailing ";" added after the last name.
   s = s.Substring(0, s.Length - 1)
   Return s
  End If

 End Function

 Public Function AllIncludedCycleNamesCollection() As StringCollection
  Dim returnValue As New StringCollection

  For Each crv As KinCurveItem In _curves
   If crv.Included Then
    returnValue.Add(crv.CycleName)
   End If
  Next

  Return returnValue
 End Function


 Protected Sub UpdateInjectionStartAndStopAdjustment(ByVal startAdjustmentDelta As Double, ByVal stopAdjustmentDelta As Double)

  For Each curve As KinCurveItem In _curves
   curve.UpdateInjectionStartAndStopAdjustment(startAdjustmentDelta, stopAdjustmentDelta)
  Next

 End Sub

 ''' <summary>
 ''' Uses set equality, so curve order and duplicates are ignored and equality comes from
 ''' KinCurveItem's own Equals and GetHashCode. With onlyIncluded, each side is filtered by its own
 ''' Included flags.
 ''' </summary>
 Friend Overridable Function ContainsEqualCurvesAs(ByVal subSet As SubSetItem, ByVal onlyIncluded As Boolean) As Boolean

  If onlyIncluded Then
   Return New HashSet(Of KinCurveItem)((From c As KinCurveItem In Me._curves Where c.Included).ToList).SetEquals( _
    New HashSet(Of KinCurveItem)((From c As KinCurveItem In subSet._curves Where c.Included).ToList))
  Else
   Return New HashSet(Of KinCurveItem)(Me._curves).SetEquals(New HashSet(Of KinCurveItem)(subSet._curves))
  End If

 End Function

 Friend Overridable Function CreateCurveHashSet() As HashSet(Of KinCurveItem)
  Return New HashSet(Of KinCurveItem)(_curves)
 End Function

 ''' <summary>
 ''' Curves added or removed while an enumeration is in progress make the list enumerator throw.
 ''' </summary>
 Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
  Return _curves.GetEnumerator()
 End Function

 Public Function GetEnumerator1() As IEnumerator(Of KinCurveItem) Implements IEnumerable(Of KinCurveItem).GetEnumerator
  Return _curves.GetEnumerator()
 End Function

 ' IDisposable
 Protected Overridable Sub Dispose(ByVal disposing As Boolean)
  If Not Me.disposedValue Then
   If disposing Then
    For Each e As KinCurveItem In _curves
     e.Dispose()
    Next
   End If
  End If
  Me.disposedValue = True
 End Sub

#Region " IDisposable Support "
 ' This code added by Visual Basic to correctly implement the disposable pattern.
 Public Sub Dispose() Implements IDisposable.Dispose
  ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
  Dispose(True)
  GC.SuppressFinalize(Me)
 End Sub
#End Region

#End Region

End Class
