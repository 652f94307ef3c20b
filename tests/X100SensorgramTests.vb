Imports System.Reflection
Imports System.Windows.Forms
Imports Solrato.Data.DataManagementBase
Imports Solrato.X100.Evaluation.EvaluationManagement

' The X100 Sensorgram item (006), run through 010's manager by X100ItemTestRunner.
Public Class X100SensorgramTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder, made unique by a new Guid. The result file and any
    ''' saved method are written there, and Dispose removes the folder.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    ' Two sample cycles of flow cell 2, injection from 10 s to 20 s, report points "Baseline" (5 s) and "Binding" (25 s);
    ' cycle 2 serves as the blank.
    Private Const Cycles As String =
        "desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf & "env ResulfFileTime=46005.25" & vbLf &
        "cycle 1" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 1" & vbLf &
        "curve Sensorgram Fc=2" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf & "rpoint 5 2 1 Baseline" & vbLf & "rpoint 25 2 0 Binding" & vbLf &
        "data" & vbLf & "0 100" & vbLf & "5 100" & vbLf & "10 100" & vbLf & "20 160" & vbLf & "25 151" & vbLf & "30 150" & vbLf & "end" & vbLf &
        "cycle 2" & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: 2" & vbLf &
        "curve Sensorgram Fc=2" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf & "rpoint 5 2 1 Baseline" & vbLf & "rpoint 25 2 0 Binding" & vbLf &
        "data" & vbLf & "0 90" & vbLf & "5 90" & vbLf & "10 90" & vbLf & "20 100" & vbLf & "25 95" & vbLf & "30 95" & vbLf & "end" & vbLf

    ''' <summary>
    ''' Runs after each test and deletes the folder recursively, so saved methods go with it. The
    ''' check skips tests that never wrote a file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' Writes Cycles into _folder through the runner and returns its result, which Run then opens.
    ''' </summary>
    Private Function MakeResultFile() As String
        Return X100ItemTestRunner.MakeResultFile(_folder, Cycles)
    End Function

    ' Opens a Sensorgram item, sets its Sensorgram Adjustment dialog through setUp and answers it with OK (unless setUp
    ' answered it); then runs andThen (when given) and returns the points of the drawn curves of cycles 1 and 2 of the last Sensorgram window.
    Private Function AdjustedCurves(setUp As Action(Of Form), Optional andThen As Action(Of EvaluationManager, Form) = Nothing) As (X As Double(), Y As Double())()
        ' Filled inside the runner's callback and read only after Run has returned.
        Dim curves As New List(Of (X As Double(), Y As Double()))
        ' The dialog list Run returns is checked to be empty at the end. Any dialog the runner had
        ' to close on its own would fail the test.
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(),
            Sub(manager, main)
                Dim item = manager.CreateEvaluationItem(main, "Sensorgram")
                Assert.Equal("Sensorgram", item.Name)
                Dim window As Form = Assert.Single(main.MdiChildren)
                Dim formType = window.GetType()
                ' The non-public constructor is reached with Activator.CreateInstance(type, True).
                ' The handler must be attached to the same instance the window will show, so the
                ' test makes the dialog itself.
                Dim dialog = DirectCast(Activator.CreateInstance(formType.Assembly.GetType("Solrato.X100.Evaluation.Sensorgram.AdjustSensorgramDialog"), True), Form)
                ' Answered once the dialog's modal loop runs (each time it is shown).
                AddHandler dialog.VisibleChanged, Sub()
                                                      ' VisibleChanged also fires when the dialog hides.
                                                      ' Returning here keeps setUp from running a second
                                                      ' time on close.
                                                      If Not dialog.Visible Then Return
                                                      ' ShowDialog blocks the caller. Posting through
                                                      ' BeginInvoke defers setUp until the dialog's modal
                                                      ' message loop pumps, so the controls are live when
                                                      ' it runs.
                                                      dialog.BeginInvoke(New MethodInvoker(Sub()
                                                                                               setUp(dialog)
                                                                                               ' A setUp that pressed Cancel has already set
                                                                                               ' DialogResult, and OK must not override it.
                                                                                               If dialog.DialogResult = DialogResult.None Then Choose(dialog, "_okButton")
                                                                                           End Sub))
                                                  End Sub
                ' Planting the dialog in the window's field makes the menu command show this
                ' instance instead of one of its own.
                formType.GetField("_adjustSensorgramDialog", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(window, dialog)
                ' Returns only after the modal dialog has closed.
                ShowAdjustment(window)
                If andThen IsNot Nothing Then
                    andThen(manager, main)
                    ' OpenMethod in andThen can replace the window, so the curves are read from
                    ' whichever single MDI child remains.
                    window = Assert.Single(main.MdiChildren)
                End If
                curves.AddRange(DrawnCurves(window))
            End Sub)
        Assert.Empty(dialogs)
        Return curves.ToArray()
    End Function

    ''' <summary>
    ''' Clicking the Tools menu item shows the adjustment dialog modally, exactly as a user would.
    ''' </summary>
    Private Shared Sub ShowAdjustment(window As Form)
        DirectCast(window.GetType().GetField("_adjustSensorgramToolsMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), MenuItem).PerformClick()
    End Sub

    ' The points of the curves a Sensorgram window draws, by the form's map of chart curve ids to "file-cycle:curve".
    Private Shared Function DrawnCurves(window As Form) As List(Of (X As Double(), Y As Double()))
        Dim curves As New List(Of (X As Double(), Y As Double()))
        ' The chart's curves are read back point by point through BChart5, by chart curve id.
        Dim chart = DirectCast(window.Controls.Find("_bChart", True).Single(), AxBchartLib.AxBchart)
        Dim map = DirectCast(window.GetType().GetField("_chartIdToCurveId", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), Dictionary(Of Integer, String))
        ' Sorting by the "file-cycle:curve" string puts cycle 1 before cycle 2. That is what makes
        ' index 0 of the result cycle 1.
        For Each id In map.OrderBy(Function(kv) kv.Value).Select(Function(kv) kv.Key)
            ' When n is 0, Dim x(-1) yields empty arrays, so an emptied curve gives no points
            ' instead of an error.
            Dim n = BChart5.cCrvGetNoPts(chart.lChart, id)
            Dim x(n - 1) As Double, y(n - 1) As Double
            For i = 0 To n - 1
                BChart5.cCrvGetXY(chart.lChart, id, i, x(i), y(i))
            Next
            curves.Add((x, y))
        Next
        Return curves
    End Function

    ''' <summary>
    ''' Without text, this invokes the protected OnClick through reflection. It dispatches to the
    ''' control's override: a RadioButton gets checked, a CheckBox toggles, and a Button clicks.
    ''' Calling it twice on a CheckBox therefore unticks it.
    ''' </summary>
    Private Shared Sub Choose(dialog As Form, control As String, Optional text As String = Nothing)
        Dim found = dialog.Controls.Find(control, True).Single()
        If text Is Nothing Then
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(found, {EventArgs.Empty})
        Else
            Dim box = DirectCast(found, ComboBox)
            ' Single throws unless exactly one item starts with text. A missing or ambiguous entry
            ' therefore fails loudly.
            box.SelectedItem = box.Items.Cast(Of String)().Single(Function(i) i.StartsWith(text))
        End If
    End Sub

    ' Time zero at the injection start, response zero at "Baseline" and 100 at "Binding" (normalised).
    <Fact>
    Public Sub AdjustmentShiftsAndNormalisesCurves()
        ' Cycle 1 as a worked example. X shifts by the 10 s injection start, so 0..30 becomes
        ' -10..20. Y loses its Baseline of 100, giving 0,0,0,60,51,50. Normalising then scales by
        ' 100/51 so that Binding becomes 100.
        Dim curves = AdjustedCurves(Sub(dialog)
                                        Choose(dialog, "_xAdjustInjectionEventRadioButton")
                                        Choose(dialog, "_xAdjustInjectionEventComboBox", "Sample 1 start")
                                        Choose(dialog, "_yAdjustReportPointRadioButton")
                                        Choose(dialog, "_yAdjustReportPointComboBox", "Baseline")
                                        Choose(dialog, "_enableNormalizeCheckBox")
                                        Choose(dialog, "_y2AdjustReportPointComboBox", "Binding")
                                    End Sub)
        Assert.Equal({-10.0, -5, 0, 10, 15, 20}, curves(0).X)
        Assert.Equal({0.0, 0, 0, 6000 / 51, 100, 5000 / 51}, curves(0).Y, New RoundedComparer())
        ' Cycle 2 loses its Baseline of 90, giving 0,0,0,10,5,5. Scaling by 100/5 then gives 200
        ' at 20 s.
        Assert.Equal({0.0, 0, 0, 200, 100, 100}, curves(1).Y, New RoundedComparer())
    End Sub

    ' Blank subtraction with cycle 2 as the blank: every shown curve loses the blank's response.
    <Fact>
    Public Sub BlankSubtractionSubtractsBlankCurve()
        ' The item text starting "Cycle:1-2" picks cycle 2's curve as the blank.
        Dim curves = AdjustedCurves(Sub(dialog)
                                        Choose(dialog, "_enableBlankCheckBox")
                                        Choose(dialog, "_blankCurveComboBox", "Cycle:1-2   Curve:")
                                    End Sub)
        Assert.Equal({0.0, 5, 10, 20, 25, 30}, curves(0).X)
        ' Cycle 1 minus cycle 2 point by point: 100-90=10 and 160-100=60, then 151-95=56 and
        ' 150-95=55. Cycle 2 minus itself is zero throughout.
        Assert.Equal({10.0, 10, 10, 60, 56, 55}, curves(0).Y, New RoundedComparer())
        Assert.Equal({0.0, 0, 0, 0, 0, 0}, curves(1).Y, New RoundedComparer())
    End Sub

    ' Unticking blank subtraction clears the blank at once: after Cancel it stays off and the next chart update draws
    ' the curves as measured (with no error).
    <Fact>
    Public Sub UntickedBlankSubtractionStaysOffAfterCancel()
        ' setUp runs on every showing. The first showing ticks blank subtraction and picks the
        ' blank, then lets OK close it. The second showing, from andThen, unticks the box and then
        ' cancels.
        Dim ticked = False
        Dim curves = AdjustedCurves(Sub(dialog)
                                        Choose(dialog, "_enableBlankCheckBox")
                                        If ticked Then
                                            Choose(dialog, "_cancelButton")
                                        Else
                                            Choose(dialog, "_blankCurveComboBox", "Cycle:1-2   Curve:")
                                            ticked = True
                                        End If
                                    End Sub,
                                    Sub(manager, main)
                                        Dim window = main.MdiChildren.Single()
                                        ShowAdjustment(window)
                                        ' The chart is redrawn explicitly so the assertion sees
                                        ' the state left after the cancelled edit.
                                        window.GetType().GetMethod("UpdateChart", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, Nothing)
                                    End Sub)
        ' Cycle 1 as measured, with no blank subtracted.
        Assert.Equal({100.0, 100, 100, 160, 151, 150}, curves(0).Y, New RoundedComparer())
    End Sub

    ' A method saved from an adjusted Sensorgram, applied to the file again, makes a Sensorgram with the same adjustment.
    <Fact>
    Public Sub MethodKeepsAdjustment()
        Dim method = Path.Combine(_folder, "sensorgram.evalmethod")
        ' Only the Baseline shift is set. Cycle 1 minus 100 and cycle 2 minus 90 give the expected
        ' values below, and they are checked after the method has been reopened.
        Dim curves = AdjustedCurves(Sub(dialog)
                                        Choose(dialog, "_yAdjustReportPointRadioButton")
                                        Choose(dialog, "_yAdjustReportPointComboBox", "Baseline")
                                    End Sub,
                                    Sub(manager, main)
                                        manager.SaveMethod(method)
                                        ' Reopening replaces the items. That is why AdjustedCurves
                                        ' fetches the window again before reading curves.
                                        manager.OpenMethod(main, method, True)
                                        Assert.Equal({"Sensorgram"}, manager.EvaluationItems.Cast(Of EvaluationItemBase)().Select(Function(i) i.Name).ToArray())
                                        manager.ShowEvaluationItem(main, "Sensorgram")
                                    End Sub)
        Assert.Equal({0.0, 0, 0, 60, 51, 50}, curves(0).Y, New RoundedComparer())
        Assert.Equal({0.0, 0, 0, 10, 5, 5}, curves(1).Y, New RoundedComparer())
    End Sub

    ' Cut (chart menu) on a selection from 8 s to 22 s removes that range from every shown curve; Undo Cut brings it back.
    <Fact>
    Public Sub CutRemovesSelectedRangeAndUndoCutRestoresIt()
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "Sensorgram")
                Dim window As Form = Assert.Single(main.MdiChildren)
                Dim chart = DirectCast(window.Controls.Find("_bChart", True).Single(), AxBchartLib.AxBchart)
                Dim field = Function(name As String) window.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
                Dim menu = Sub(id As Integer) window.GetType().GetMethod("_bChart_CustomMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, {chart, New AxBchartLib._DBchartEvents_CustomMenuEvent(id)})
                ' The selection's x range runs from 8 s to 22 s and so covers the points at 10 s
                ' and 20 s. It is stored in _selectionId so that the menu handler acts on it.
                field("_selectionId").SetValue(window, BChart5.cSelACreate(chart.lChart, 8, 200, 22, 0, 1, 4, 1, 4))
                ' The menu index is a static member, so it is read with GetValue(Nothing).
                menu(CInt(field("MENU_CUT_INDEX").GetValue(Nothing)))
                ' Only the points outside 8–22 s are left: 0, 5, 25 and 30.
                Assert.All(DrawnCurves(window), Sub(c) Assert.Equal({0.0, 5, 25, 30}, c.X))
                menu(CInt(field("MENU_UNDO_CUT_INDEX").GetValue(Nothing)))
                Assert.All(DrawnCurves(window), Sub(c) Assert.Equal({0.0, 5, 10, 20, 25, 30}, c.X))
            End Sub)
        Assert.Empty(dialogs)
    End Sub

    ' Cut on a selection from -1 s to 31 s takes every point of the curves: their report points are no longer valid.
    <Fact>
    Public Sub CutOfTheWholeCurveLeavesNoValidReportPoint()
        Dim dialogs = X100ItemTestRunner.Run(MakeResultFile(),
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "Sensorgram")
                Dim window As Form = Assert.Single(main.MdiChildren)
                Dim chart = DirectCast(window.Controls.Find("_bChart", True).Single(), AxBchartLib.AxBchart)
                Dim field = Function(name As String) window.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
                ' The range from -1 s to 31 s encloses every sample time from 0 to 30.
                field("_selectionId").SetValue(window, BChart5.cSelACreate(chart.lChart, -1, 200, 31, 0, 1, 4, 1, 4))
                window.GetType().GetMethod("_bChart_CustomMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, {chart, New AxBchartLib._DBchartEvents_CustomMenuEvent(CInt(field("MENU_CUT_INDEX").GetValue(Nothing)))})
                Dim shown = DirectCast(field("_displayedCurves").GetValue(window), IEnumerable).Cast(Of CurveItemBase)().ToList()
                ' Without this check, Assert.All would pass trivially on an empty list.
                Assert.NotEmpty(shown)
                Assert.All(shown, Sub(c) Assert.DoesNotContain(c.ReportPoints.Cast(Of ReportPointItemBase)(), Function(r) r.IsValid))
            End Sub)
        Assert.Empty(dialogs)
    End Sub

    ''' <summary>
    ''' Compares within 0.001, because values such as 6000/51 are not exact in floating point.
    ''' </summary>
    Private Class RoundedComparer
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(a As Double, b As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return System.Math.Abs(a - b) < 0.001
        End Function
        Public Overloads Function GetHashCode(v As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            ' A constant hash keeps any two values that Equals treats as equal from being split by
            ' their hashes.
            Return 0
        End Function
    End Class

End Class
