Imports System.Reflection
Imports System.Text
Imports System.Xml.Linq
Imports Solrato.X100.Evaluation.EvaluationManagement

''' <summary>
''' xUnit makes a new instance for each test, so each test has its own result folder, which Dispose
''' deletes.
''' </summary>
Public Class X100CalibFreeConcTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' A sample at conc injected at 5 and 100 ul/min on flow cell 2-1 and buffer blanks at both flows: 1:1 binding
    ' (ka 1e6, kd 1e-3, Rmax 2000) under partial mass transport, kt = tc flow^(1/3), tc from MW 50000, D 6e-11 m2/s at 25 C
    ' and the flow cell and constants of the item's .dll.config.
    Private Function MakeResultFile(conc As Double, Optional extraCycles As String = "") As String
        ' d rescales the given 6e-11 m2/s diffusion coefficient by fixed temperature and viscosity
        ' factors. tc then combines it with the molecular weight 50000 and the flow cell
        ' dimensions, so that kt = tc·flow^(1/3) for a flow in m3/s.
        Dim d = 1.002 * 298 * 0.00000000006 / (0.89 * 293)
        Dim tc = 0.81 * 0.98 * 50000 * 1000000000.0 * d ^ (2 / 3) / (0.00004 ^ (2 / 3) * (0.3 * 0.0005 * 0.0024) ^ (1 / 3))
        ' The header names the flow cell type, so the item can pick up its flow cell settings.
        Dim text As New StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf &
            "env ProcessingUnit=SolratoX100" & vbLf & "env ResulfFileTime=46005.25" & vbLf & "env InstrumentFlowCell=TYPE105" & vbLf & "env IFC_DefaultType=TYPE105" & vbLf)
        Dim cycle = 0
        ' The blank (concentration 0, sample "Buffer") comes first. Cycles 1 and 2 are therefore
        ' the blanks at 5 and 100 µl/min, and cycles 3 and 4 are the sample. Only the blank
        ' carries a Conc# keyword; the sample's concentration is what the fit must find.
        For Each c In {0.0, conc}
            For Each flow In {5, 100}
                cycle += 1
                ' Injection runs from 60 s to 150 s at the cycle's flow, and the curve ends at 250
                ' s.
                text.Append($"cycle {cycle}{vbLf}event 60 33 iSample 1;F{flow}{vbLf}event 150 34 F{flow}{vbLf}event 250 37 F{flow}{vbLf}" &
                    $"run 1 Cycle: {cycle}{vbLf}curve Sensorgram Fc=2-1{vbLf}keyword Fc = 2-1{vbLf}keyword AssayStepPurpose = Sample{vbLf}" &
                    $"keyword Temp = 25{vbLf}keyword Sample_1_Sample = {If(c = 0, "Buffer", "Protein X")}{vbLf}keyword Sample_1_Ligand = Antibody A{vbLf}" &
                    $"keyword Sample_1_MW# = 50000{vbLf}keyword Sample_1_D# = 6e-11{vbLf}{If(c = 0, "keyword Sample_1_Conc# = 0" & vbLf, "")}data{vbLf}")
                ' Dividing by 6e10 converts µl/min to m3/s (1 µl = 1e-9 m3, 1 min = 60 s).
                Dim kt = tc * (flow / 60000000000.0) ^ (1 / 3), ab = 0.0, h = 0.05
                ' This is 1:1 binding limited by mass transport, with ka 1e6 /(M s), kd 1e-3 /s
                ' and Rmax 2000 RU. The bulk concentration c (in M) applies only during injection.
                ' For the blank, c = 0 and the response stays at 0.
                Dim rate = Function(t As Double, r As Double) kt * (1000000.0 * If(t >= 60 AndAlso t < 150, c, 0) * (2000 - r) - 0.001 * r) / (kt + 1000000.0 * (2000 - r))
                ' One point per whole second from 0 to 250 s. Each point is written before the
                ' response is integrated on to the next second.
                For s = 0 To 250
                    text.Append($"{s} {ab.ToString(Globalization.CultureInfo.InvariantCulture)}{vbLf}")
                    ' Fourth-order Runge–Kutta with h = 0.05 s. The bound s + 1 − h/2 gives
                    ' exactly 20 steps per second, so rounding in t cannot add a 21st step.
                    For t As Double = s To s + 1 - h / 2 Step h
                        Dim k1 = rate(t, ab), k2 = rate(t + h / 2, ab + h / 2 * k1), k3 = rate(t + h / 2, ab + h / 2 * k2), k4 = rate(t + h, ab + h * k3)
                        ab += h / 6 * (k1 + 2 * k2 + 2 * k3 + k4)
                    Next
                Next
                text.Append("end" & vbLf)
            Next
        Next
        ' extraCycles is appended after the generated cycles, so its cycle numbers must follow on
        ' from 4.
        Return X100ItemTestRunner.MakeResultFile(_folder, text.ToString() & extraCycles)
    End Function

    ' Applies an evaluation method with the Calibration-free Concentration item (its predefined model with the parameters
    ' of the model file, results in nM) to a result file with the sample at 5 nM, runs andThen and returns the closed dialogs.
    Private Function ApplyMethod(andThen As Action(Of EvaluationManager, System.Windows.Forms.Form), Optional extraCycles As String = "", Optional answer As Func(Of System.Windows.Forms.Form, Boolean) = Nothing) As List(Of String)
        ' The model definition comes from an embedded resource in the models assembly next to the
        ' test assembly. Its Name and Parameters are copied into the method so they match what the
        ' item knows.
        Dim models = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(GetType(X100CalibFreeConcTests).Assembly.Location), "Solrato.X100.Evaluation.CalibFreeConcAnalysis.Models.dll"))
        Dim model = XElement.Load(models.GetManifestResourceStream("Solrato.X100.Evaluation.CalibFreeConcAnalysis.Models.CalibFreeConcOneToOne.xml"))
        ' 5e-9 M is the 5 nM the fit is expected to recover.
        Dim blr = MakeResultFile(0.000000005, extraCycles), method = Path.Combine(_folder, "cfca.evalmethod")
        ' The method holds one CalibrationFreeConc item working on reference-subtracted data,
        ' reporting in nM, with the predefined model.
        File.WriteAllText(method, New XElement("EvaluationMethod", New XElement("EvaluationItems", New XElement("EvaluationItem0", New XAttribute("ClassName", "CalibrationFreeConc"),
            New XElement("Version", 1), New XElement("ReferenceSubtractedData", True), New XElement("ConcentrationUnit", "nM"),
            New XElement("Model", New XAttribute("Name", model.Attribute("Name").Value), New XAttribute("Definition", "PreDefined"), model.Element("Parameters"))))).ToString())
        Return X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.OpenMethod(main, method, True)
                ' Opening the method must have made exactly this one item before andThen runs.
                Assert.Equal({"CalibrationFreeConc 1"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
                andThen(manager, main)
            End Sub, answer)
    End Function

    ' The item's XML export: the sample's row as column name and value.
    Private Function ExportedRow(manager As EvaluationManager) As Dictionary(Of String, String)
        ' Each export goes to a new uniquely named file, so repeated exports in one test do not
        ' overwrite each other.
        Dim export = Path.Combine(_folder, Guid.NewGuid().ToString() & ".xml")
        manager.ExportToXML(export)
        Dim table = XElement.Load(export).Descendants("Table").Single()
        ' Header names come from the table's elements whose local name starts with "Column", in
        ' document order.
        Dim columns = table.Elements().Where(Function(e) e.Name.LocalName.StartsWith("Column")).Select(Function(e) e.Value).ToList()
        ' The Data text must split into exactly one non-empty line, whose fields are tab-separated
        ' in the same order as the columns.
        Dim row = Assert.Single(table.Element("Data").Value.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)).Split(ControlChars.Tab)
        ' Header names are paired with row fields by position; a duplicate header name would make
        ' ToDictionary throw.
        Return columns.Select(Function(c, i) New KeyValuePair(Of String, String)(c, row(i))).ToDictionary(Function(p) p.Key, Function(p) p.Value)
    End Function

    ' The blanks (result file and cycle) subtracted from the sample's curves, as "#file-cycle".
    Private Shared Function BlanksUsed(manager As EvaluationManager) As String()
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim item = manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single()
        Dim curveSet = item.GetType().GetProperty("CurveSet", flags).GetValue(item)
        ' Only the first series is read, through the GetSeries overload that takes an Integer.
        Dim series = curveSet.GetType().GetMethod("GetSeries", flags, Nothing, {GetType(Integer)}, Nothing).Invoke(curveSet, {0})
        Dim value = Function(curve As Object, name As String) curve.GetType().GetProperty(name, flags).GetValue(curve).ToString()
        ' Each curve left after cutting is reported as "#" followed by its blank file number, "-"
        ' and its blank cycle.
        Return DirectCast(series.GetType().GetMethod("GetCurvesAfterCut", flags).Invoke(series, Nothing), ArrayList).Cast(Of Object)().
            Select(Function(c) "#" & value(c, "BlankFileNumberForSubtraction") & "-" & value(c, "BlankCycleForSubtraction")).ToArray()
    End Function

    ' Fitting the flow-rate series (5 and 100 ul/min, blank subtracted) recovers the sample's known concentration.
    <Fact>
    Public Sub MethodFitOfFlowRateSeriesRecoversKnownConcentration()
        Dim dialogs = ApplyMethod(
            Sub(manager, main)
                Dim row = ExportedRow(manager)
                Assert.Equal("Protein X", row("Sample"))
                Assert.Equal("Completed", row("Fit status"))
                ' A precision of 2 means the fitted value rounded to two decimals must equal 5.00.
                Assert.Equal(5.0, Double.Parse(row("Conc (nM)"), Globalization.CultureInfo.InvariantCulture), 2)
            End Sub)
        Assert.Empty(dialogs)
    End Sub

    ' A saved evaluation opens again with the item's series, fit, concentration and the blanks subtracted.
    <Fact>
    Public Sub SavedEvaluationOpensWithFittedConcentration()
        Dim evaluation = Path.Combine(_folder, "cfca.x100eval")
        ' Saving and opening an evaluation file run inside this fixture, with the evaluation user
        ' set as the current user.
        Using New DatabaseServerFixture()
            Solrato.X100.SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(Solrato.X100.SecurityManagement.SecurityManager.ApplicationType.Evaluation)
            Dim dialogs = ApplyMethod(
                Sub(manager, main)
                    Dim fitted = ExportedRow(manager)
                    ' Blank cycles 1 and 2 of result file 1, one for each flow rate, are expected
                    ' both before saving and after reopening.
                    Assert.Equal({"#1-1", "#1-2"}, BlanksUsed(manager))
                    Assert.True(manager.SaveFileAs(Nothing, evaluation))
                    manager.CloseFile()
                    manager.OpenFile(main, evaluation)

                    ' The whole exported row, concentration and fit status included, must match
                    ' what was exported before saving.
                    Assert.Equal(fitted, ExportedRow(manager))
                    Assert.Equal({"#1-1", "#1-2"}, BlanksUsed(manager))
                End Sub)
            Assert.Empty(dialogs)
        End Using
    End Sub

    ' A saved evaluation whose item names a model this computer lacks fails to open, naming the model.
    <Fact>
    Public Sub SavedEvaluationWithUnknownModelFailsNamingIt()
        Dim evaluation = Path.Combine(_folder, "cfca.x100eval"), failure As String = Nothing
        Using New DatabaseServerFixture()
            Solrato.X100.SecurityManagement.SecurityManager.Instance.CheckUserAndSetCurrentUser(Solrato.X100.SecurityManagement.SecurityManager.ApplicationType.Evaluation)
            ApplyMethod(
                Sub(manager, main)
                    Assert.True(manager.SaveFileAs(Nothing, evaluation))
                    manager.CloseFile()
                    ' Code page 28591 maps each byte to one character and back, so every byte
                    ' outside the replaced model name is written back unchanged.
                    Dim latin1 = Encoding.GetEncoding(28591)
                    File.WriteAllBytes(evaluation, latin1.GetBytes(latin1.GetString(File.ReadAllBytes(evaluation)).Replace("Calibration-free concentration 1:1", "Calibration-free concentration 2:1")))
                    manager.OpenFile(main, evaluation)
                    ' After the failed open, no file is left open.
                    Assert.False(manager.IsFileOpen)
                End Sub, "",
                Function(dialog)
                    ' Only dialogs with a private _messageText field are answered here; the text
                    ' is kept and the dialog closed. Other dialogs get False.
                    Dim text = dialog.GetType().GetField("_messageText", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If text Is Nothing Then Return False
                    failure = CStr(text.GetValue(dialog))
                    dialog.Close()
                    Return True
                End Function)
        End Using
        Assert.StartsWith("Model 'Calibration-free concentration 2:1' not found.", failure)
    End Sub

    ' A method naming a model this computer lacks makes no item and lists the model as not found; the file stays open.
    <Fact>
    Public Sub MethodWithUnknownModelListsItAsNotFound()
        ' This method names a model without a Parameters element.
        Dim method = Path.Combine(_folder, "unknown.evalmethod"), blr = MakeResultFile(0.000000005), failure As String = Nothing
        File.WriteAllText(method, New XElement("EvaluationMethod", New XElement("EvaluationItems", New XElement("EvaluationItem0", New XAttribute("ClassName", "CalibrationFreeConc"),
            New XElement("Version", 1), New XElement("ReferenceSubtractedData", True), New XElement("ConcentrationUnit", "nM"),
            New XElement("Model", New XAttribute("Name", "Calibration-free concentration 2:1"), New XAttribute("Definition", "PreDefined"))))).ToString())
        X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.OpenMethod(main, method, False)
                Assert.True(manager.IsFileOpen)
                Assert.Empty(manager.EvaluationItems)
            End Sub,
            Function(dialog)
                ' Only the failure dialog is answered. Its text box holds the list of models not
                ' found.
                If dialog.Text <> "Evaluation Method Failure" Then Return False
                failure = dialog.Controls.Find("_textBox", True).Single().Text
                dialog.Close()
                Return True
            End Function)
        Assert.Contains("Model 'Calibration-free concentration 2:1' not found", failure)
    End Sub

    ' Reloading the data as active curves when the file has only reference-subtracted ones falls back to those, still
    ' from sample cycles only: a conditioning cycle of another sample makes no series.
    <Fact>
    Public Sub ReloadFallingBackToOtherCurveTypeReadsSampleCyclesOnly()
        ' Cycle 5 follows the four generated cycles. It is a Conditioning cycle of another sample,
        ' with 251 zero points from 0 to 250 s.
        Dim conditioning = "cycle 5" & vbLf & "event 60 33 iSample 1;F5" & vbLf & "event 150 34 F5" & vbLf & "run 1 Cycle: 5" & vbLf & "curve Sensorgram Fc=2-1" & vbLf &
            "keyword Fc = 2-1" & vbLf & "keyword AssayStepPurpose = Conditioning" & vbLf & "keyword Temp = 25" & vbLf & "keyword Sample_1_Sample = Protein Y" & vbLf &
            "keyword Sample_1_Ligand = Antibody A" & vbLf & "keyword Sample_1_MW# = 50000" & vbLf & "keyword Sample_1_D# = 6e-11" & vbLf & "data" & vbLf & String.Concat(Enumerable.Range(0, 251).Select(Function(t) t & " 0" & vbLf)) & "end" & vbLf
        ApplyMethod(
            Sub(manager, main)
                Dim item = manager.EvaluationItems.Cast(Of EvaluationItemBase)().Single()
                ' Invoke writes a ByRef argument back into this array, so args(0) shows the flag
                ' the method set.
                Dim args As Object() = {False}
                Assert.True(CBool(item.GetType().GetMethod("DisposeAndReInitData", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, args)))
                Assert.True(CBool(args(0)))
                Dim curveSet = item.GetType().GetProperty("CurveSet", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(item)
                ' Exactly one series means the Conditioning cycle of Protein Y added none.
                Assert.Equal(1, CInt(curveSet.GetType().GetProperty("NumberOfSeries").GetValue(curveSet)))
            End Sub, conditioning)
    End Sub

End Class
