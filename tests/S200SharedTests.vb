Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.XmlManagement

Public Class S200SharedTests

    ' Six cycles of curve Fc=2-1: relative response at report point Binding (over Baseline),
    ' concentration and molecular weight of sample 1. Concentration 0 marks the blanks (cycles 1, 3, 6);
    ' cycles 2 and 4 are control sample cycles of the control "Pos".
    Private Shared ReadOnly Cycles As Double(,) = {{10, 0, 0}, {50, 25, 200}, {20, 0, 0}, {90, 50, 200}, {120, 100, 400}, {30, 0, 0}}

    ' The six cycles above as a result file, opened.
    Private Shared Function OpenMadeResultFile() As DataReader
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf)
        For c = 0 To Cycles.GetLength(0) - 1
            text.Append("cycle " & (c + 1) & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: " & (c + 1) & vbLf &
                        "curve Sensorgram Fc=2-1" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = " & If(c Mod 2 = 1 AndAlso c < 4, "Control sample", "Sample") & vbLf &
                        "keyword Sample_1_Sample = " & If(c Mod 2 = 1 AndAlso c < 4, "Pos", "S" & c) & vbLf & "keyword Sample_1_Conc# = " & Cycles(c, 1) & vbLf &
                        "keyword Sample_1_MW# = " & Cycles(c, 2) & vbLf & "rpoint 5 2 1 Baseline" & vbLf & "rpoint 25 2 0 Binding" & vbLf & "data" & vbLf)
            For t = 0 To 30
                text.Append(t & " " & If(t < 15, 100, 100 + Cycles(c, 0)) & vbLf)
            Next
            text.Append("end" & vbLf)
        Next
        Return OpenResultFile(text.ToString())
    End Function

    ' Makes the .blr from its description with the BData2 stand-in's tool (bin/native/mkblr) and opens it.
    Private Shared Function OpenResultFile(ByVal description As String) As DataReader
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "run.txt"), description)
        Dim tool = Process.Start(New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(GetType(S200SharedTests).Assembly.Location), "native", "mkblr"),
                                                      """" & Path.Combine(folder, "run.txt") & """ """ & Path.Combine(folder, "run.blr") & """") With {.UseShellExecute = False})
        tool.WaitForExit()
        Assert.Equal(0, tool.ExitCode)
        Dim data As New EvaluationDataManager()
        data.OpenResultFile(Path.Combine(folder, "run.blr"))
        Return data.GetDataReader()
    End Function

    ' The report point adjustment of Binding (relative response) over all curves of the file.
    Private Shared Function NewAdjustment() As ReportPointAdjustment
        Return New ReportPointAdjustment(OpenMadeResultFile(), New DataSelection(), "Binding", ResponseType.RelativeResponse, Nothing)
    End Function

    ' Opens a saved adjustment of one type (as the evaluation does when it is opened) and returns the adjusted responses by cycle.
    Private Shared Function OpenSaved(ByVal adjustment As ReportPointAdjustment, ByVal type As AdjustmentType, ByVal settings As String) As Double()
        Dim message As String = ""
        adjustment.Open(New XmlSection("<rp><adjustmentSection0 adjustmentType=""" & type.ToString() & """><isActive>true</isActive>" & settings & "</adjustmentSection0></rp>"), False, message)
        Return Responses(adjustment)
    End Function

    Private Shared Function Responses(ByVal adjustment As ReportPointAdjustment) As Double()
        Return adjustment.CurrentAdjustment("Fc=2-1").PointItemsAdjusted.OrderBy(Function(p) p.CycleNumber).Select(Function(p) System.Math.Round(p.YValue, 3)).ToArray()
    End Function

    ' Runs action on the dialog named formName once it is shown (modal dialogs run their own message loop).
    Private Shared Sub WhenShown(ByVal formName As String, ByVal action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = formName)
                                   If form Is Nothing Then Return
                                   timer.Stop()
                                   action(form)
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    ' Blank subtraction turned on in its dialog with the blank (a sample name or "Sample Conc=0") and mode chosen; the adjusted responses.
    Private Shared Function SubtractBlanksInDialog(ByVal blank As String, ByVal mode As String) As Double()
        Dim adjustment = NewAdjustment()
        WhenShown("BlankSubtractionSettingsForm",
                  Sub(form)
                      Find(Of CheckBox)(form, "_useBlankSubtractionCheckBox").Checked = True
                      Find(Of ComboBox)(form, "_blankNameComboBox").SelectedItem = blank
                      Find(Of ComboBox)(form, "_blankSubtractionModeComboBox").SelectedItem = mode
                      Find(Of Button)(form, "_okButton").PerformClick()
                  End Sub)
        Using owner As New Form()
            Assert.Equal(DialogResult.OK, adjustment.OpenBlankSubtractionSettingsForm(owner, Nothing, ""))
        End Using
        Return Responses(adjustment)
    End Function

    <Fact>
    Public Sub BlankSubtractionDialogSubtractsAverageOfNearestBlanks()
        ' Blanks (concentration 0) are cycles 1, 3 and 6; cycle 5 takes the mean of blanks 3 and 6.
        Assert.Equal(New Double() {0, 35, 0, 65, 95, 0}, SubtractBlanksInDialog("Sample Conc=0", "Average Nearest Blanks"))
    End Sub

    <Fact>
    Public Sub BlankSubtractionBySampleUsesTheCyclesOfThatSample()
        ' The dialog offers the sample of the control sample cycles; Pos (cycles 2: 50 and 4: 90) is the blank,
        ' and cycle 1, before every blank, takes the first.
        Assert.Equal(New Double() {-40, 0, -30, 0, 30, -60}, SubtractBlanksInDialog("Pos", "Preceding Blank"))
    End Sub

    <Fact>
    Public Sub CaptureAdjustmentDividesByCaptureLevel()
        ' Capture 1 captures 300 - 100 = 200 between capture_baseline and Baseline; Binding, after Sample 1 starts, is 50 over Baseline.
        Dim text As New Text.StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoS200" & vbLf & "event 4 33 iCapture 1;F30" & vbLf & "event 6 34 F30" & vbLf &
                                           "event 14 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 1" & vbLf & "curve Sensorgram Fc=2-1" & vbLf & "sampled" & vbLf & "rpoint 3 2 1 capture_baseline" & vbLf &
                                           "rpoint 12 2 1 Baseline" & vbLf & "rpoint 25 2 0 Binding" & vbLf & "data" & vbLf)
        For t = 0 To 30
            text.Append(t & " " & If(t < 6, 100, If(t < 15, 300, 350)) & vbLf)
        Next
        Dim adjustment As New ReportPointAdjustment(OpenResultFile(text.ToString() & "end" & vbLf), New DataSelection(), "Binding", ResponseType.RelativeResponse, Nothing)
        Assert.True(adjustment.PerformCaptureAdjustment(""))
        Assert.Equal(New Double() {0.25}, Responses(adjustment))
    End Sub

    <Fact>
    Public Sub MWAdjustmentDividesByMolecularWeight()
        Dim adjustment = NewAdjustment()
        Assert.True(adjustment.PerformMWAdjustment(""))
        Dim adjusted = Responses(adjustment)
        Assert.Equal(25, adjusted(1))
        Assert.Equal(45, adjusted(3))
        Assert.Equal(30, adjusted(4))
        Assert.Equal("100*RU/Da", adjustment.ResponseUnit)
    End Sub

    <Fact>
    Public Sub MedianFilteringSubtractsWindowMedian()
        Dim adjustment = NewAdjustment()
        ' Window of 5 points; the range keeps every response.
        Dim adjusted = OpenSaved(adjustment, AdjustmentType.MedianFiltering,
                                 "<lowerRangeLimit>-1000</lowerRangeLimit><upperRangeLimit>1000</upperRangeLimit><windowWidth>5</windowWidth>")
        ' Cycles 1 to 3 take the median of cycles 1 to 5 (50), cycles 4 to 6 that of cycles 2 to 6 (50).
        Assert.Equal(New Double() {-40, 0, -30, 40, 70, -20}, adjusted)
    End Sub

    <Fact>
    Public Sub AdjustmentForControlsDialogScalesToFittedPositiveControl()
        Dim adjustment = NewAdjustment()
        WhenShown("AdjustmentSettingsForm",
                  Sub(form)
                      Find(Of CheckBox)(form, "_useAdjustmentCheckBox").Checked = True
                      Find(Of ComboBox)(form, "_positiveControlCombo").SelectedItem = "Pos"
                      Find(Of Button)(form, "_okButton").PerformClick()
                  End Sub)
        Using owner As New Form()
            Assert.Equal(DialogResult.OK, adjustment.OpenAFCSettingsForm(owner, Nothing, New ArrayList From {"Fc=2-1"}, "Cycle", "Response", "RU", "F1", "", False))
        End Using
        ' The line through the controls (cycle 2: 50, cycle 4: 90) is 20 * cycle + 10; responses become percent of it.
        Assert.Equal(New Double() {33.333, 100, 28.571, 100, 109.091, 23.077}, Responses(adjustment))
    End Sub

    <Fact>
    Public Sub AnnotationsEditedInDialogAreSavedToIniFile()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim first As New Annotation(Guid.NewGuid(), "Outlier")
        first.Comments.Add(New Comment(Guid.NewGuid(), "Air bubble"))
        Dim annotations As New List(Of Annotation) From {first, New Annotation(Guid.NewGuid(), "Checked")}
        ' The dialog: delete the second annotation, save to the preferences and press OK.
        WhenShown("EditAnnotationsForm",
                  Sub(form)
                      Dim tree = Find(Of TreeView)(form, "_annotationsTreeView")
                      tree.SelectedNode = tree.Nodes(1)
                      Find(Of Button)(form, "_deleteButton").PerformClick()
                      Find(Of CheckBox)(form, "_globalSaveCheckBox").Checked = True
                      Find(Of Button)(form, "_okButton").PerformClick()
                  End Sub)
        Using owner As New Form()
            Assert.True(AnnotationHandler.EditAndUpdateAnnotations(folder, owner, annotations, Nothing, False))
        End Using
        Assert.Equal(New String() {"Outlier"}, annotations.Select(Function(a) a.Value).ToArray())
        AnnotationHandler.GetPreferenceAnnoations(folder)
        Dim saved = AnnotationHandler.GlobalAnnotations.Single()
        Assert.Equal(first.Id, saved.Id)
        Assert.Equal("Air bubble", saved.Comments.Single().Value)
    End Sub

End Class
