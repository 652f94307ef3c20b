Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.EvaluationDataManagement.UI
Imports Syncfusion.Windows.Forms.Grid

' Answers dialogs as a user does, for the dialog tests.
Friend Module DialogSteps

    ' Shows a dialog over an owner form and runs each step on the topmost shown form once its title starts with the step's
    ' text (and it was there at the tick before, so that it is fully shown), as a user answers nested dialogs; after 30 s
    ' every open form is closed so that a stuck dialog fails the test.
    Friend Function Drive(show As Func(Of Form, Object), ParamArray steps As Tuple(Of String, Action(Of Form))()) As Object
        ' The queue is shared by the timer's handler and this method; it is checked after the
        ' dialog closes, so a step whose dialog never appeared fails the test.
        Dim queue As New Queue(Of Tuple(Of String, Action(Of Form)))(steps)
        Dim deadline = DateTime.Now.AddSeconds(30)
        ' busy stays True from the moment a step is dequeued until its posted action starts, so no
        ' later tick dequeues a second step while the first is still waiting to run.
        Dim busy = False
        ' seen holds the topmost modal form found at the previous tick; a step runs only when the
        ' same form is found at two ticks in a row, which means at least one 100 ms interval after
        ' it appeared.
        Dim seen As Form = Nothing
        ' This is the Windows Forms timer, so Tick runs on the UI thread and keeps firing inside
        ' the message loop of each modal dialog that show opens.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   If DateTime.Now > deadline Then
                                       ' ToArray takes a copy first, because closing a form
                                       ' removes it from Application.OpenForms while the loop
                                       ' runs; with every form closed, each ShowDialog returns and
                                       ' the Assert below reports the steps left over.
                                       For Each f In Application.OpenForms.OfType(Of Form)().ToArray() : f.Close() : Next
                                   ElseIf queue.Count > 0 AndAlso Not busy Then
                                       ' The last visible modal form in OpenForms is taken as the
                                       ' innermost nested dialog, such as the message box over Add
                                       ' Custom Report Point.
                                       Dim top = Application.OpenForms.OfType(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                       Dim shown = top IsNot Nothing AndAlso top Is seen
                                       seen = top
                                       ' The title is matched by prefix, and only against the step
                                       ' at the head of the queue, so steps run strictly in order.
                                       If shown AndAlso top.Text.StartsWith(queue.Peek().Item1) Then
                                           Dim stepAction = queue.Dequeue().Item2
                                           busy = True
                                           ' The step is posted, not called, so the Tick handler
                                           ' returns first; a step that opens another modal dialog
                                           ' then blocks inside that dialog's own loop while the
                                           ' timer goes on driving it.
                                           top.BeginInvoke(Sub()
                                                               ' busy is cleared before the action runs, because
                                                               ' the action may block in a nested dialog whose
                                                               ' steps must still be dequeued meanwhile.
                                                               busy = False
                                                               stepAction(top)
                                                           End Sub)
                                       End If
                                   End If
                               End Sub
        ' The timer must already be running when show blocks in ShowDialog, or no step would ever
        ' run.
        timer.Start()
        Using timer
            ' The owner form is never shown; it only parents the dialog and is disposed after show
            ' returns.
            Using owner As New Form()
                Dim result = show(owner)
                Assert.Empty(queue)
                Return result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Brackets are needed because Step is a Visual Basic keyword.
    ''' </summary>
    Friend Function [Step](title As String, action As Action(Of Form)) As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(title, action)
    End Function

    Friend Function Find(Of T As Control)(form As Form, name As String) As T
        ' Find searches all nested controls, and Single throws when the name is missing or appears
        ' twice, so a renamed control fails the test at once.
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Friend Sub Click(form As Form, name As String)
        Find(Of Button)(form, name).PerformClick()
    End Sub

End Module

''' <summary>
''' Each test builds data from the Description text, opens a real dialog through Drive and then
''' checks what the dialog wrote back.
''' </summary>
Public Class EvaluationDataUITests

    ' Two sample cycles (Sample 1 injected at 10 s) with the curves of flow cells 1 and 2.
    Private Const Description As String =
        "env EnvironmentType=SolratoS200" & vbLf & "filetag ConcUnit=nM" & vbLf &
        "cycle 1" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 1" & vbLf &
        "curve Fc=1" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "keyword Sample_1_Sample = Analyte B" & vbLf & "keyword Sample_1_Conc# = 25" & vbLf &
        "data" & vbLf & "0 100" & vbLf & "10 100" & vbLf & "20 160" & vbLf & "30 150" & vbLf & "end" & vbLf &
        "curve Fc=2" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "keyword Sample_1_Sample = Analyte B" & vbLf & "keyword Sample_1_Conc# = 25" & vbLf &
        "data" & vbLf & "0 200" & vbLf & "10 200" & vbLf & "20 240" & vbLf & "30 230" & vbLf & "end" & vbLf &
        "cycle 2" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 2" & vbLf &
        "curve Fc=1" & vbLf & "sampled" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf &
        "keyword Sample_1_Sample = Analyte C" & vbLf & "keyword Sample_1_Conc# = 50" & vbLf &
        "data" & vbLf & "0 100" & vbLf & "10 100" & vbLf & "20 190" & vbLf & "30 170" & vbLf & "end" & vbLf

    <Fact>
    Public Sub KeywordTableEditIsSavedToTheCurves()
        Dim data = EvaluationDataTests.OpenMadeResultFile(Description)
        Dim table As New KeywordTable("", data.GetDataReader(), data.GetKeywordTableDataModifier(), False, New List(Of ImmobilizedLigand)())
        Dim result = Drive(Function(owner) table.ShowKeywordTableForm(owner),
            [Step]("Keyword Table", Sub(form)
                                        ' Types 75 into the Conc cell of cycle 2 and presses Finish.
                                        Dim grid = Find(Of GridDataBoundGrid)(form, "_keywordGrid")
                                        Dim view = grid.Binder.View
                                        ' The row is found by its Cycle value rather than its
                                        ' order, because the view may be sorted; cycle 2 has only
                                        ' the Fc=1 curve, so Single sees one match.
                                        Dim position = Enumerable.Range(0, view.Count).Single(Function(i) CInt(view(i)("Cycle")) = 2)
                                        ' Binder converts the view position and the field index
                                        ' into grid row and column indexes; the column is looked
                                        ' up as "Sample_1_Conc", while the file keyword is written
                                        ' "Sample_1_Conc#".
                                        grid.CurrentCell.MoveTo(grid.Binder.PositionToRowIndex(position), grid.Binder.FieldToColIndex(view.Table.Columns.IndexOf("Sample_1_Conc")))
                                        ' BeginEdit, setting the renderer text and EndEdit commit
                                        ' the text into the bound row as typing would.
                                        grid.CurrentCell.BeginEdit()
                                        grid.CurrentCell.Renderer.ControlText = "75"
                                        grid.CurrentCell.EndEdit()
                                        Click(form, "_finishButton")
                                    End Sub))
        Assert.Equal(DialogResult.OK, result)
        ' A fresh reader is taken so that the values come from the data as saved by Finish.
        Dim reader = data.GetDataReader()
        Assert.Equal("75", reader.GetCurve(1, 2, "Fc=1").GetKeyword(KeywordType.SampleConc, "Sample 1").Value)
        ' The Fc=2 curve at (1, 1) keeps 25, so the edit reached only the edited row.
        Assert.Equal("25", reader.GetCurve(1, 1, "Fc=2").GetKeyword(KeywordType.SampleConc, "Sample 1").Value)
        ' A keyword that is not in the edited cell keeps its value after the save.
        Assert.Equal("Sample", reader.GetCurve(1, 2, "Fc=1").KeyWords("AssayStepPurpose").Value)
    End Sub

    ' A numerical keyword without a value ("Null") is not saved as 0 when the table is finished.
    <Fact>
    Public Sub KeywordTableDoesNotSaveAMissingNumberAsZero()
        ' "Sample_1_Conc# = 50" appears once in Description, so only the Fc=1 curve of cycle 2
        ' loses its number.
        Dim data = EvaluationDataTests.OpenMadeResultFile(Description.Replace("Sample_1_Conc# = 50", "Sample_1_Conc# = Null"))
        Dim table As New KeywordTable("", data.GetDataReader(), data.GetKeywordTableDataModifier(), False, New List(Of ImmobilizedLigand)())
        Assert.Equal(DialogResult.OK, Drive(Function(owner) table.ShowKeywordTableForm(owner), [Step]("Keyword Table", Sub(form) Click(form, "_finishButton"))))
        ' The check only rules out "0"; any other value, empty included, passes.
        Assert.NotEqual("0", data.GetDataReader().GetCurve(1, 2, "Fc=1").GetKeyword(KeywordType.SampleConc, "Sample 1").Value)
    End Sub

    ' A chip's ligand name longer than the 30 characters a cell takes opens in Edit Chip Information and is kept on OK.
    <Fact>
    Public Sub ChipInformationOpensAndKeepsALongLigandName()
        ' 40 characters, 10 more than the 30 a cell takes.
        Dim name As New String("L"c, 40)
        Dim ligands As New List(Of ImmobilizedLigand) From {New ImmobilizedLigand(1, 2, name, 5000)}
        Using dialog As New ImmobilizedLigandsTableDialog()
            dialog.Init(ligands, Nothing)
            Assert.Equal(DialogResult.OK, Drive(Function(owner) dialog.ShowDialog(owner), [Step]("Edit Chip Information", Sub(form) Click(form, "_okButton"))))
        End Using
        ' The same list passed to Init is read back, so any change the dialog makes to the name on
        ' OK would show here.
        Assert.Equal(name, ligands.Single().ImmobilizedLigand)
    End Sub

    ''' <summary>
    ''' One time is returned for each curve that carries a "Late" point; Description has three
    ''' curves, two in cycle 1 and one in cycle 2.
    ''' </summary>
    Private Shared Function LateTimes(reader As DataReader) As Double()
        Return reader.GetReportPoints(New DataSelection()).Where(Function(p) p.Name = "Late").Select(Function(p) p.Time).ToArray()
    End Function

    <Fact>
    Public Sub CustomReportPointIsAddedEditedAndRemovedInTheDialog()
        Dim data = EvaluationDataTests.OpenMadeResultFile(Description)
        Dim reader = data.GetDataReader()
        ' Adds "Late", 25 s after cycle start, to cycles 1 and 2 (X100 form of the dialog).
        Dim points As New CustomReportPoints(reader, data.GetCustomRptDataModifier(), "")
        Dim added = Drive(Function(owner) points.ShowDialog(owner, ""),
            [Step]("Custom Report Points", Sub(form) Click(form, "_addButton")),
            [Step]("Add Custom Report Point", Sub(form)
                                                  Find(Of TextBox)(form, "_idTextBox").Text = "Late"
                                                  Find(Of TextBox)(form, "_timeTextBox").Text = "25"
                                                  Find(Of RadioButton)(form, "_selectedCyclesRadioButton").Checked = True
                                                  Dim cycles = Find(Of GridControl)(form, "_cycleGrid")
                                                  ' Column 1 of rows 1 and 2 ticks cycles 1 and 2; the
                                                  ' cell value is given as the text "True".
                                                  cycles(1, 1).CellValue = "True"
                                                  cycles(2, 1).CellValue = "True"
                                                  Click(form, "_okButton")
                                              End Sub),
            [Step]("Custom Report Points", Sub(form) Click(form, "_closeButton")))
        Assert.True(CBool(added))
        ' Three times of 25: both curves of cycle 1 and the one curve of cycle 2.
        Assert.Equal(New Double() {25, 25, 25}, LateTimes(reader))
        Dim settings = points.GetSettings()
        Assert.Contains("<Id>Late</Id>", settings)

        ' Moves it to 15 s, then deletes it (S200 form, as the program reopens it from the saved settings).
        Dim edited As Double() = Nothing, changed As Boolean
        ' The second instance is built from the saved settings text, and the overload with a
        ' Boolean sets changed, which is asserted below.
        points = New CustomReportPoints(reader, data.GetCustomRptDataModifier(), settings)
        Dim accepted = Drive(Function(owner) points.ShowDialog(owner, changed),
            [Step]("Custom Report Points", Sub(form) Click(form, "_editButton")),
            [Step]("Edit Custom Report Point [Late]", Sub(form)
                                                          Find(Of TextBox)(form, "_timeTextBox").Text = "15"
                                                          Click(form, "_okButton")
                                                      End Sub),
            [Step]("Custom Report Points", Sub(form)
                                               ' The times are read while the list is shown again
                                               ' after the edit, because by the end of Drive the
                                               ' point has been deleted.
                                               edited = LateTimes(reader)
                                               ' Delete asks for confirmation in a box titled
                                               ' "Solrato X100 Evaluation", which the next step
                                               ' answers with its OK button.
                                               Click(form, "_deleteButton")
                                           End Sub),
            [Step]("Solrato X100 Evaluation", Sub(form) form.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()),
            [Step]("Custom Report Points", Sub(form) Click(form, "_closeButton")))
        Assert.True(CBool(accepted))
        Assert.True(changed)
        Assert.Equal(New Double() {15, 15, 15}, edited)
        Assert.Empty(LateTimes(reader))
        ' After the delete, the settings text no longer contains the id at all.
        Assert.DoesNotContain("Late", points.GetSettings())
    End Sub

    <Fact>
    Public Sub CustomReportPointWithoutACyclePurposeSaysSoAndStaysOpen()
        Dim data = EvaluationDataTests.OpenMadeResultFile(Description)
        Dim reader = data.GetDataReader()
        Dim points As New CustomReportPoints(reader, data.GetCustomRptDataModifier(), "")
        Dim message As String = Nothing, header As String = Nothing
        ' OK with no purpose ticked (the checkbox cells untouched), then with the Sample purpose ticked.
        Dim added = Drive(Function(owner) points.ShowDialog(owner, ""),
            [Step]("Custom Report Points", Sub(form) Click(form, "_addButton")),
            [Step]("Add Custom Report Point", Sub(form)
                                                  Find(Of TextBox)(form, "_idTextBox").Text = "Late"
                                                  Find(Of TextBox)(form, "_timeTextBox").Text = "25"
                                                  Find(Of RadioButton)(form, "_allCyclesRadioButton").Checked = True
                                                  Click(form, "_okButton")
                                              End Sub),
            [Step]("Solrato X100 Evaluation", Sub(form)
                                                  ' The box's text is read from its non-public
                                                  ' msgbox_text field by reflection; when that field
                                                  ' is missing, ?. leaves message Nothing and the
                                                  ' assert below fails instead of throwing here.
                                                  message = CStr(form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(form))
                                                  ' Closing the box must return to Add Custom Report
                                                  ' Point, which stays open; the next step relies on
                                                  ' that title.
                                                  form.Close()
                                              End Sub),
            [Step]("Add Custom Report Point", Sub(form)
                                                  ' Row 1 of the cycle-type grid is the Sample
                                                  ' purpose, the one purpose every curve in
                                                  ' Description has.
                                                  Find(Of GridControl)(form, "_cycleTypeGrid")(1, 1).CellValue = "True"
                                                  Click(form, "_okButton")
                                              End Sub),
            [Step]("Custom Report Points", Sub(form)
                                               ' Row 0 is the header row, so this reads the title
                                               ' of the first data column.
                                               header = Find(Of GridControl)(form, "_grid")(0, 1).Text
                                               Click(form, "_closeButton")
                                           End Sub))
        Assert.Equal("Select at least one Cycle Purpose to apply the report point to.", message)
        Assert.True(CBool(added))
        ' All cycles were chosen and each of the three curves has the Sample purpose, so the point
        ' lands on all three.
        Assert.Equal(New Double() {25, 25, 25}, LateTimes(reader))
        Assert.Equal("Id", header)
    End Sub

End Class
