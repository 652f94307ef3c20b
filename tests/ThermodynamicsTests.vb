Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.KineticsAffinity

' The Thermodynamics item of part 038 as the S200 program runs it: kinetic screens made at several temperatures and
' fitted, then Evaluation > Create Thermodynamics imports their results (wizard: Next, Next, Finish).
Public Class ThermodynamicsTests
    Implements IDisposable

    ''' <summary>
    ''' R is the gas constant in J/(K mol), matching the J/mol units of the activation parameters
    ''' below; Rmax is the plateau response in RU used for every simulated curve.
    ''' </summary>
    Private Const R As Double = 8.314, Rmax As Double = 80.0
    ' Eyring activation parameters (J/mol, J/(K mol)) the data follow: ka = LP T exp(dS/R - dH/(RT)) with the item's LP.
    Private Const HAss As Double = 40000.0, SAss As Double = -15.0, HDiss As Double = 90000.0, SDiss As Double = 0.0, LP As Double = 20814479638.009052

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, so result files from different
    ''' tests never collide; Dispose removes it with its contents.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' Eyring rate at a temperature given in °C. For example, at 25 °C (298.15 K), ka ≈ 1.0e5 /(M
    ''' s) and kd ≈ 1.06e-3 /s, so KD = kd/ka ≈ 10.6 nM.
    ''' </summary>
    Private Shared Function Rate(h As Double, s As Double, celsius As Integer) As Double
        Dim t As Double = celsius + 273.15
        Return LP * t * System.Math.Exp(s / R - h / (R * t))
    End Function

    ' One 1:1 cycle per concentration and temperature (keyword Temp), analyte "A" over ligand "L" on Fc=2-1.
    Private Function MakeResultFile(temperatures As Integer()) As String
        ' Header for an S200 result file, with concentrations in nM; the cycles are appended after
        ' it.
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf & "env ProcessingUnit=SolratoS200" & vbLf & "env ResulfFileTime=46005.25" & vbLf & "filetag ConcUnit=nM" & vbLf)
        Dim cycle As Integer = 0
        ' The cycle counter keeps running across temperatures, so 5 temperatures × 5
        ' concentrations give cycles 1 to 25.
        For Each celsius In temperatures
            Dim ka As Double = Rate(HAss, SAss, celsius), kd As Double = Rate(HDiss, SDiss, celsius)
            For Each nM In {12.5, 25, 50, 100, 200}
                cycle += 1
                ' The nM value is scaled by 1e-9 to molar, matching ka in 1/(M s). For example, at
                ' 25 °C and 100 nM, ka·C ≈ 0.0100, kobs ≈ 0.0111 and req ≈ 72.4 RU.
                Dim kobs As Double = ka * nM * 0.000000001 + kd, req As Double = ka * nM * 0.000000001 * Rmax / kobs
                ' The event times match the curve below: injection at 60 s, its end at 180 s, and
                ' the end of the curve at 400 s. The concentration is written in invariant culture
                ' so it parses with a decimal point.
                text.Append(String.Format("cycle {0}" & vbLf & "event 60 33 iSample 1;F30" & vbLf & "event 180 34 F30" & vbLf & "event 400 37 F30" & vbLf & "run 1 Cycle: {0}" & vbLf &
                                          "curve Fc=2-1" & vbLf & "sampled" & vbLf & "keyword Fc = 2-1" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf & "keyword Temp = {1}" & vbLf &
                                          "keyword Sample_1_Sample = A" & vbLf & "keyword Sample_1_Conc# = {2}" & vbLf & "keyword Sample_1_Ligand = L" & vbLf & "data" & vbLf,
                                          cycle, celsius, nM.ToString(Globalization.CultureInfo.InvariantCulture)))
                ' 801 points at 0.5 s spacing. Response is zero up to the injection start. It
                ' rises toward req until 180 s, then decays by kd from the value reached at 180 s.
                For t As Double = 0 To 400 Step 0.5
                    Dim y As Double = If(t <= 60, 0, req * (1 - System.Math.Exp(-kobs * (System.Math.Min(t, 180) - 60))) * System.Math.Exp(-kd * System.Math.Max(0, t - 180)))
                    ' The "R" round-trip format writes y so that it parses back to exactly the
                    ' same Double.
                    text.Append(t.ToString(Globalization.CultureInfo.InvariantCulture) & " " & y.ToString("R", Globalization.CultureInfo.InvariantCulture) & vbLf)
                Next
                text.Append("end" & vbLf)
            Next
        Next
        Return S200ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Screens at 15 to 35 °C give KD = kd/ka, whose van't Hoff line has dH = HAss - HDiss = -50 kJ/mol and
    ' dS = SAss - SDiss = -15 J/(K mol); the Eyring association line gives back HAss.
    <Fact>
    Public Sub VantHoffGivesEnthalpyAndEntropyFromKDAtSeveralTemperatures()
        ' screenIndex is both the loop variable below and the value the dialog callback reads, so
        ' each screen's creation dialog picks the combo box entry at that index.
        Dim temperatures = {15, 20, 25, 30, 35}, screenIndex As Integer = 0, shown As New List(Of String)
        Dim values As New Dictionary(Of String, Double), rowHeights As Integer() = Nothing
        S200ItemTestRunner.Run(MakeResultFile(temperatures),
            Sub(manager, main)
                For screenIndex = 0 To temperatures.Length - 1
                    Dim screen = DirectCast(manager.CreateEvaluationItem(main, "KineticScreen"), ScreeningItemBase)
                    Assert.True(screen IsNot Nothing, String.Join(" | ", shown))
                    ' The fit uses a no-op progress callback. Its results are asserted right after
                    ' Run returns.
                    Call New ParallelFit(screen.ModelFits.Select(Function(f) New ParallelFitModel(f)).ToArray(), New ParallelFitProgress(Sub(m)
                                                                                                                                         End Sub), New ParallelFitCancellation()).Run()
                    ' Single requires exactly one model fit per screen.
                    Assert.True(screen.ModelFits.Single().HasResults)
                Next
                Dim item = manager.CreateEvaluationItem(main, "Thermodynamics")
                Assert.True(item IsNot Nothing, String.Join(" | ", shown))
                ' The private data set is read by reflection. It should hold one import row per
                ' screen, which is one per temperature.
                Dim data = DirectCast(item.GetType().GetField("_theDataSet", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(item), DataSet)
                Assert.Equal(temperatures.Length, data.Tables("Import Data Table").Rows.Count)
                For Each row As DataRow In data.Tables("Thermodynamics Data Table").Rows
                    ' Parameters without a value are skipped; a repeated name keeps the last
                    ' value.
                    If Not row.IsNull("Parameter Value") Then values(CStr(row("Parameter Name"))) = CDbl(row("Parameter Value"))
                Next
                ' The results window's parameter grid: rows 1 (ΔH°), 6 and 12 (the blank separators).
                Dim grid = DirectCast(main.MdiChildren.Last().Controls.Find("_thermodynamicsUserControl", True).Single().Controls.Find("_parameterGrid", True).Single(), Syncfusion.Windows.Forms.Grid.GridDataBoundGrid)
                rowHeights = {grid.Model.RowHeights(1), grid.Model.RowHeights(6), grid.Model.RowHeights(12)}
            End Sub,
            Function(dialog)
                Dim button As Button
                ' Screen creation dialogs get the temperature and Create. Every other dialog is
                ' treated as a wizard step.
                If TypeOf dialog Is CreateScreeningForm Then
                    DirectCast(dialog.Controls.Find("_temperatureComboBox", True).Single(), ComboBox).SelectedIndex = screenIndex
                    button = DirectCast(dialog.Controls.Find("_createButton", True).Single(), Button)
                Else
                    ' Thermodynamics wizard, Import step: Check All ticks the imported results.
                    Dim checkAll = dialog.Controls.Find("_checkAllButton", True).OfType(Of Button)().FirstOrDefault()
                    If checkAll IsNot Nothing AndAlso checkAll.Visible Then checkAll.PerformClick()
                    ' Concat lists the finish button first, so when a dialog has both buttons,
                    ' finish is the one clicked.
                    button = dialog.Controls.Find("_finishButton", True).Concat(dialog.Controls.Find("_nextButton", True)).OfType(Of Button)().FirstOrDefault()
                End If
                If button Is Nothing Then
                    ' When no button is found, the dialog's title, control texts and private
                    ' string fields are recorded in shown. The asserts then report them instead of
                    ' failing silently.
                    shown.Add(dialog.Text & ": " & String.Join(" ", dialog.Controls.Cast(Of Control)().Select(Function(c) c.Text)) & String.Join(" ", dialog.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(dialog)))))
                    Return False
                End If
                button.PerformClick()
                Return True
            End Function)
        ' Each expected value follows from the data constants: ΔH° = 40 − 90 = −50 kJ/mol, ΔS° =
        ' −15 − 0 = −15 J/(K mol), and the association ΔH‡ is HAss = 40 kJ/mol.
        Assert.Empty(shown)
        Assert.InRange(values("ΔH° [kJ/mol]"), -51.0, -49.0)
        Assert.InRange(values("ΔS° [J/(K*mol)]"), -18.0, -12.0)
        Assert.InRange(values("ΔH°‡ ass. [kJ/mol]"), 39.0, 41.0)
        ' Separator rows are shrunk to 1 pixel, the parameter rows keep their height.
        Assert.Equal({1, 1}, rowHeights.Skip(1))
        ' Any parameter row height from 15 to 100 pixels counts as kept, as opposed to the 1-pixel
        ' separators.
        Assert.InRange(rowHeights(0), 15, 100)
    End Sub

End Class
