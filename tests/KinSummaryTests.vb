Imports System.Reflection
Imports Solrato.S200.Evaluation.KineticsAffinity

' Kinetics Summary (part 039): its data (KineticData, a Friend class of the program) as File > Open and Append File fill
' and, when the read is cancelled or fails, undo it.
Public Class KinSummaryTests

    ' Two fits loaded (IDs 1 and 2, as AppendFile numbers them from 1), then an append that is cancelled after reading a
    ' third: Sweep removes only the appended fit.
    <Fact>
    Public Sub CancelledAppendKeepsTheLoadedFits()
        Dim type = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(GetType(KinSummaryTests).Assembly.Location), "Solrato.S200.KinSummary.exe")).GetType("Solrato.S200.Evaluation.KinSummary.KineticData", True)
        Dim data = Activator.CreateInstance(type, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {Nothing}, Nothing)
        Dim fits = DirectCast(type.GetField("_modelFits", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(data), List(Of ModelFit))
        fits.AddRange({Fit(1), Fit(2)})
        type.GetMethod("Mark", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(data, Nothing)
        fits.Add(Fit(3))
        type.GetMethod("Sweep", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(data, Nothing)
        Assert.Equal({1, 2}, fits.Select(Function(f) f.ID))
    End Sub

    Private Shared Function Fit(id As Integer) As ModelFit
        Dim result As New ModelFit()
        GetType(ModelFit).GetField("_id", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(result, id)
        Return result
    End Function

End Class
