Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid

' A selection made with the mouse in a grid, read by the code that acts on it: the X100 Binding Analysis item's (008)
' cycle table, run through 010's manager by X100ItemTestRunner.
Public Class GridMouseSelectionTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' Four sample cycles, each with the report point Binding.
    Private Function MakeResultFile() As String
        Dim text As New StringBuilder("desc app Solrato Control Software" & vbLf & "env EnvironmentType=SolratoX100" & vbLf & "env ProcessingUnit=SolratoX100" & vbLf & "filetag ConcUnit=nM" & vbLf)
        For c = 1 To 4
            text.Append("cycle " & c & vbLf & "event 10 33 iSample 1;F30" & vbLf & "event 20 34 F30" & vbLf & "run 1 Cycle: " & c & vbLf &
                        "curve Sensorgram Fc=2" & vbLf & "keyword AssayStepPurpose = Sample" & vbLf & "keyword Sample_1_Sample = S" & c & vbLf &
                        "rpoint 5 2 1 Baseline" & vbLf & "rpoint 15 2 0 Binding" & vbLf & "data" & vbLf)
            For t = 0 To 30
                text.Append(t & " " & (100 + If(t > 10, 10 * c, 0)) & vbLf)
            Next
            text.Append("end" & vbLf)
        Next
        Return X100ItemTestRunner.MakeResultFile(_folder, text.ToString())
    End Function

    ' Pressing the left button on the first cycle of the cycle table and dragging down to the third selects the three
    ' cycles: the chart's settings hold them as "file-cycle" keys.
    <Fact>
    Public Sub DraggingOverCyclesSelectsThemAll()
        Dim blr = MakeResultFile()
        Dim selected As String() = Nothing
        Dim dialogs = X100ItemTestRunner.Run(blr,
            Sub(manager, main)
                manager.CreateEvaluationItem(main, "BindingAnalysis")
                Dim window = Assert.Single(main.MdiChildren)
                Dim grid = DirectCast(window.Controls.Find("_cycleGrid", True).Single(), GridControl)
                Dim mouse = Sub(name As String, row As Integer)
                                Dim r = grid.RangeInfoToRectangle(GridRangeInfo.Cell(row, 3))
                                GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid,
                                    {New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + r.Height \ 2, 0)})
                            End Sub
                mouse("OnMouseDown", 1)
                mouse("OnMouseMove", 2)
                mouse("OnMouseMove", 3)
                mouse("OnMouseUp", 3)
                Dim member = Function(o As Object, name As String) o.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
                Dim settings = member(member(window, "_barChartInstance"), "Settings")
                selected = DirectCast(member(settings, "SelectedCycles"), ArrayList).Cast(Of String)().ToArray()
            End Sub)
        Assert.Empty(dialogs)
        Assert.Equal({"1-1", "1-2", "1-3"}, selected)
    End Sub

End Class
