Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.EvaluationManagement

' The S200 Solvent Correction item (037) as the S200 program runs it: the Data panel's Solvent Correction button
' (EvaluationManager.CreateEvaluationItem "SolventCorrection") on a result file with a solvent correction cycle and a
' sample cycle, its dialog answered with OK.
Public Class S200SolventCorrectionTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' The known bulk response of the reference-subtracted curve Fc=2-1 to a reference response x.
    Private Shared Function Bulk(x As Double) As Double
        Return 0.0001 * x * x + 0.05 * x + 1
    End Function

    ' Cycle 1 (solvent correction): five DMSO levels 10 s apart, reference responses -250 to 300 RU read by the report
    ' points solvent_1 to solvent_5, Fc=2-1 responding with Bulk. Cycle 2 (sample): an injection from 10 s to 25 s with a
    ' reference bulk of 150 RU and a binding of 40 RU on Fc=2-1.
    Private Function MakeResultFile() As String
        Dim levels = {-250.0, -120, 40, 160, 300}
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf & "env ProcessingUnit=SolratoS200" & vbLf & "env ResulfFileTime=46005.25" & vbLf)
        Dim curve = Sub(name As String, purpose As String, reportPoints As String, last As Integer, response As Func(Of Integer, Double))
                        text.Append("curve " & name & vbLf & "keyword AssayStepPurpose = " & purpose & vbLf & reportPoints & "data" & vbLf)
                        For t = 0 To last
                            text.Append(t & " " & response(t).ToString(Globalization.CultureInfo.InvariantCulture) & vbLf)
                        Next
                        text.Append("end" & vbLf)
                    End Sub
        Dim level = Function(t As Integer) If(t >= 10 AndAlso t < 60 AndAlso t Mod 10 > 0 AndAlso t Mod 10 < 9, levels(t \ 10 - 1), 0.0)
        Dim solventPoints = "rpoint 5 2 1 Baseline" & vbLf & String.Concat(Enumerable.Range(1, 5).Select(Function(k) "rpoint " & 10 * k + 5 & " 2 0 solvent_" & k & vbLf))
        text.Append("cycle 1" & vbLf)
        For k = 1 To 5
            text.Append("event " & 10 * k & " 33 iSolvent " & k & ";F30" & vbLf & "event " & 10 * k + 8 & " 34 F30" & vbLf)
        Next
        text.Append("run 1 Cycle: 1" & vbLf)
        curve("Fc=1", "Solvent correction", solventPoints, 60, Function(t) 100 + level(t))
        curve("Fc=2-1", "Solvent correction", solventPoints, 60, Function(t) If(level(t) = 0, 0, Bulk(level(t))))
        text.Append("cycle 2" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 25 34 F30" & vbLf & "run 1 Cycle: 2" & vbLf)
        curve("Fc=1", "Sample", "rpoint 5 2 1 Baseline" & vbLf, 40, Function(t) If(t > 10 AndAlso t <= 25, 250, 100))
        curve("Fc=2-1", "Sample", "rpoint 5 2 1 Baseline" & vbLf, 40, Function(t) If(t > 10 AndAlso t <= 25, 40 + Bulk(150), If(t > 25, 40, 0)))
        Return S200ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' The sample's "Fc=2-1 corr" keeps the binding of 40 RU and loses the bulk of Bulk(150) RU during the injection.
    <Fact>
    Public Sub SolventCorrectionRemovesKnownBulkOffset()
        Dim shown As New List(Of String), answered As Boolean
        S200ItemTestRunner.Run(MakeResultFile(),
            Sub(manager, main)
                Dim item = manager.CreateEvaluationItem(main, "SolventCorrection")
                Assert.True(item IsNot Nothing, String.Join(" | ", shown))
                Dim reader = DirectCast(GetType(EvaluationItemBase).GetField("_dataReader", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(item), DataReader)
                Dim selection As New DataSelection
                selection.AddCurveType(CurveType.CorrectedSensorgram)
                Dim corrected = Assert.Single(reader.GetCurves(selection).Cast(Of CurveItem)())
                Assert.Equal("Fc=2-1 corr", corrected.Name)
                Assert.Equal(2, corrected.Cycle.CycleNumber)
                Dim x As Double() = Nothing, y As Double() = Nothing
                corrected.GetArrays(x, y)
                Assert.Equal(Enumerable.Range(0, 41).Select(Function(t) If(t > 10, 40.0, 0.0)).ToArray(), y.Select(Function(v) System.Math.Round(v, 3)).ToArray())
            End Sub,
            Function(dialog)
                If dialog.Text = "Solvent Correction" AndAlso Not answered Then
                    answered = True
                    Dim ok = dialog.Controls.Find("_okButton", True).OfType(Of Button)().Single()
                    dialog.BeginInvoke(New Action(AddressOf ok.PerformClick))
                    Return True
                End If
                shown.Add(dialog.Text & ": " & String.Join(" ", AllControls(dialog).Select(Function(c) c.Text)))
                Return False
            End Function)
        Assert.Empty(shown)
    End Sub

End Class
