Imports System.Reflection
Imports System.Text
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.EvaluationManagement

' The X100 Solvent Correction item (024), run through 010's manager by X100ItemTestRunner.
Public Class X100SolventCorrectionTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' The known bulk response of the reference-subtracted curve Fc=2-1 to a reference response x.
    Private Shared Function Bulk(x As Double) As Double
        Return 0.0001 * x * x + 0.05 * x + 1
    End Function

    ' One cycle for each of solventOffsets. A solvent correction cycle (an offset) has five DMSO levels 10 s apart,
    ' reference responses -250 to 300 RU read by the report points solvent_1 to solvent_5, and Fc=2-1 responding with
    ' Bulk plus the offset. A sample cycle (Nothing) has an injection from 10 s to 25 s with a reference bulk of 150 RU
    ' and a binding of 40 RU on Fc=2-1.
    Private Function MakeResultFile(ParamArray solventOffsets As Double?()) As String
        Dim levels = {-250.0, -120, 40, 160, 300}
        Dim text As New StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf)
        Dim curve = Sub(name As String, purpose As String, reportPoints As String, last As Integer, response As Func(Of Integer, Double))
                        text.Append("curve Sensorgram " & name & vbLf & "keyword AssayStepPurpose = " & purpose & vbLf & reportPoints & "data" & vbLf)
                        For t = 0 To last
                            text.Append(t & " " & response(t).ToString(Globalization.CultureInfo.InvariantCulture) & vbLf)
                        Next
                        text.Append("end" & vbLf)
                    End Sub
        Dim level = Function(t As Integer) If(t >= 10 AndAlso t < 60 AndAlso t Mod 10 > 0 AndAlso t Mod 10 < 9, levels(t \ 10 - 1), 0.0)
        Dim solventPoints = "rpoint 5 2 1 Baseline" & vbLf & String.Concat(Enumerable.Range(1, 5).Select(Function(k) "rpoint " & 10 * k + 5 & " 2 0 solvent_" & k & vbLf))
        Dim samplePoints = "rpoint 5 2 1 Baseline" & vbLf & "rpoint 20 2 0 Binding" & vbLf
        For c = 1 To solventOffsets.Length
            Dim offset = solventOffsets(c - 1)
            text.Append("cycle " & c & vbLf)
            If offset.HasValue Then
                For k = 1 To 5
                    text.Append("event " & 10 * k & " 33 iSolvent " & k & ";F30" & vbLf & "event " & 10 * k + 8 & " 34 F30" & vbLf)
                Next
                text.Append("run 1 Cycle: " & c & vbLf)
                curve("Fc=1", "Solvent correction", solventPoints, 60, Function(t) 100 + level(t))
                curve("Fc=2-1", "Solvent correction", solventPoints, 60, Function(t) If(level(t) = 0, 0, Bulk(level(t)) + offset.Value))
            Else
                text.Append("event 10 33 iSample 1;F30" & vbLf & "event 25 34 F30" & vbLf & "run 1 Cycle: " & c & vbLf)
                curve("Fc=1", "Sample", samplePoints, 40, Function(t) If(t > 10 AndAlso t <= 25, 250, 100))
                curve("Fc=2-1", "Sample", samplePoints, 40, Function(t) If(t > 10 AndAlso t <= 25, 40 + Bulk(150), If(t > 25, 40, 0)))
            End If
        Next
        Return X100ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Applies a method holding a solvent correction to blr, as the program applies a chosen method; returns the
    ' corrected curves' names and responses (rounded) by cycle number.
    Private Function CorrectedCurves(blr As String) As Dictionary(Of Integer, (Name As String, Y As Double()))
        Dim method = Path.Combine(_folder, "solvent.evalmethod")
        File.WriteAllText(method, "<EvaluationMethod><EvaluationItems><EvaluationItem0 ClassName=""SolventCorrection""><SolventCorrection /></EvaluationItem0></EvaluationItems></EvaluationMethod>")
        Dim corrected As Dictionary(Of Integer, (Name As String, Y As Double())) = Nothing
        Dim dialogs = X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.OpenMethod(main, method, True)
                Dim item = Assert.Single(manager.EvaluationItems.Cast(Of EvaluationItemBase)())
                Assert.Equal("Solvent Correction", item.Name)
                Dim reader = DirectCast(GetType(EvaluationItemBase).GetField("_dataReader", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(item), DataReader)
                Dim selection As New DataSelection
                selection.AddCurveType(CurveType.CorrectedSensorgram)
                corrected = reader.GetCurves(selection).ToDictionary(Function(c) c.Cycle.CycleNumber, Function(c) (c.Name, Responses(c)))
            End Sub)
        Assert.Empty(dialogs)
        Return corrected
    End Function

    Private Shared Function Responses(curve As CurveItem) As Double()
        Dim x As Double() = Nothing, y As Double() = Nothing
        curve.GetArrays(x, y)
        Return y.Select(Function(v) System.Math.Round(v, 3)).ToArray()
    End Function

    ' The sample's Fc=2-1 is corrected by the curve fitted to the solvent cycle: "Fc=2-1 corr" keeps the binding of
    ' 40 RU and loses the bulk of Bulk(150) RU during the injection.
    <Fact>
    Public Sub SolventCorrectionRemovesKnownBulkOffset()
        Dim corrected = CorrectedCurves(MakeResultFile(0, Nothing))
        Assert.Equal(2, Assert.Single(corrected.Keys))
        Assert.Equal("Fc=2-1 corr", corrected(2).Name)
        Assert.Equal(Enumerable.Range(0, 41).Select(Function(t) If(t > 10, 40.0, 0.0)).ToArray(), corrected(2).Y)
    End Sub

    ' Each sample takes the solvent correction curve of the nearest solvent cycle: cycle 2 that of cycle 1 (bulk as
    ' the sample's), cycle 3 that of cycle 4, whose bulk is 5 RU higher.
    <Fact>
    Public Sub SamplesAreCorrectedByTheNearestSolventCycle()
        Dim corrected = CorrectedCurves(MakeResultFile(0, Nothing, Nothing, 5))
        Assert.Equal({2, 3}, corrected.Keys.OrderBy(Function(c) c).ToArray())
        Assert.Equal(40.0, corrected(2).Y(20))
        Assert.Equal(35.0, corrected(3).Y(20))
    End Sub

End Class
