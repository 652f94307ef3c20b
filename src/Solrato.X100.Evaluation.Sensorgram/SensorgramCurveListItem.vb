' Fetches the curves for chosen cycles, curve names and cycle types from a DataReader, and keeps
' them sorted for enumeration. The constructor turns the "file-cycle" strings and curve names into
' a DataSelection and loads the matching curves. It copies them into its own list and sorts that
' list by file number, then cycle number, then name.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement

Friend Class SensorgramCurveListItem
   Implements IEnumerable

   Private _list As List(Of CurveItem)

   Friend Sub New(ByVal dataReader As DataReader, ByVal cycleNames As StringCollection, ByVal curveNames As StringCollection, ByVal cycleTypes As CycleASP)
      Dim dataSelection As New DataSelection
      Dim cycleString As String
      Dim stringEnum As StringEnumerator
      stringEnum = cycleNames.GetEnumerator()
      While stringEnum.MoveNext()
         cycleString = stringEnum.Current
         ' Each entry needs a dash with an integer on both sides; for example, "3-12" gives file 3
         ' and cycle 12. Without a dash, Substring(0, -1) throws, and a non-numeric part makes
         ' Integer.Parse throw.
         Dim fileNumber As Integer = Integer.Parse(cycleString.Substring(0, cycleString.IndexOf("-")))
         Dim cycleNumber As Integer = Integer.Parse(cycleString.Substring(cycleString.IndexOf("-") + 1))
         dataSelection.AddCycle(fileNumber, cycleNumber)
      End While

      Dim curveName As String
      stringEnum = curveNames.GetEnumerator()
      While stringEnum.MoveNext()
         curveName = stringEnum.Current
         dataSelection.AddCurve(curveName)
      End While

      dataSelection.AddCycleASP(cycleTypes)

      Dim list As List(Of CurveItem) = dataReader.GetCurves(dataSelection)

      ' The curves are copied into a new list so that sorting does not reorder the list the reader
      ' returned.
      _list = New List(Of CurveItem)
      For Each curve As CurveItem In list
         _list.Add(curve)
      Next
      _list.Sort(New SensorgramCurveComparer())
   End Sub

   Friend Function GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
      Return _list.GetEnumerator()
   End Function

   Private Class SensorgramCurveComparer : Implements IComparer(Of CurveItem)
      ''' <summary>
      ''' Name decides the order only when file and cycle numbers match. For example, (file 1, cycle
      ''' 2, "B") sorts before (file 1, cycle 3, "A"). String.CompareTo compares names
      ''' culture-sensitively.
      ''' </summary>
      Public Function Compare(ByVal x As CurveItem, ByVal y As CurveItem) As Integer Implements System.Collections.Generic.IComparer(Of CurveItem).Compare
         If x.Cycle.FileNumber <> y.Cycle.FileNumber Then
            Return x.Cycle.FileNumber.CompareTo(y.Cycle.FileNumber)
         ElseIf x.Cycle.CycleNumber <> y.Cycle.CycleNumber Then
            Return x.Cycle.CycleNumber.CompareTo(y.Cycle.CycleNumber)
         Else
            Return x.Name.CompareTo(y.Name)
         End If
      End Function
   End Class
End Class
