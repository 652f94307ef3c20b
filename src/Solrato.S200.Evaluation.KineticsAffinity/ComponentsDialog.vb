' Shows the fitted kinetic model's components in a chart for curves the user picks from a
' multi-select list. InitForm adds one list row per included curve and keys each row with its
' zero-based subset index, file number and cycle number joined by colons. UpdateForm splits the
' selected keys back into those three numbers and calls the fit's DisplayComponents once per key,
' overlaying them on one chart. DoModal must store the fit before InitForm and UpdateForm run,
' because both read it.
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared

Friend Class ComponentsDialog

    ''' <summary>
    ''' Set only by DoModal and read by every other routine, so it must be assigned before the form
    ''' is built.
    ''' </summary>
    Private _fit As ModelKinetics
    Private _curveSelectBox As ItemPreviousNextSelectBox
    Private Const _COL_HEADER_KEY As String = "Key"
    Private Const _COL_HEADER_SUBSET As String = "Rmax"
    Private Const _COL_HEADER_FILE As String = "File"
    Private Const _COL_HEADER_CYCLE As String = "Cycle"
    Private Const _COL_HEADER_CURVE As String = "Curve"
    Private Const _COL_HEADER_CONC As String = "Concentration"
    ''' <summary>
    ''' Joins the key parts, e.g. "0:2:5" for subset 0, file 2, cycle 5; UpdateForm splits on the
    ''' first and last separator.
    ''' </summary>
    Private Const _KEY_SEPARATOR As Char = ":"c

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub DoModal(ByVal owner As Form, ByVal fit As ModelKinetics)
        _fit = fit
        InitForm(owner)
        UpdateForm()
        Me.ShowDialog(owner)
    End Sub
    Private Sub InitForm(ByVal owner As Form)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Components"
        Me.Icon = owner.Icon

        _chart.Init("Time", "s", "Response", "RU", False)
        _chart.DisplayLegend = True
        _chart.YAxisMargin = True

        _curveSelectBox = New ItemPreviousNextSelectBox(1, 0)
        _curveSelectBox.AllowMultiSelect = True

        _curveSelectBox.AddColumn(_COL_HEADER_KEY, False)
        _curveSelectBox.AddColumn(_COL_HEADER_SUBSET, True)
        _curveSelectBox.AddColumn(_COL_HEADER_FILE, True)
        _curveSelectBox.AddColumn(_COL_HEADER_CYCLE, True)
        _curveSelectBox.AddColumn(_COL_HEADER_CURVE, False)
        _curveSelectBox.AddColumn(_COL_HEADER_CONC, True)

        ' The key column stays hidden because it only serves as the row identity for selection;
        ' the Rmax and Curve columns add nothing with a single subset.
        _curveSelectBox.HideColumn(_COL_HEADER_KEY)
        If _fit.CurveSet.NoSubsets = 1 Then
            _curveSelectBox.HideColumn(_COL_HEADER_SUBSET)
        End If
        If KinAffSettings.OnlyOneResultFile Then
            _curveSelectBox.HideColumn(_COL_HEADER_FILE)
        End If
        If _fit.CurveSet.NoSubsets = 1 Then
            _curveSelectBox.HideColumn(_COL_HEADER_CURVE)
        End If

        Dim properties As Dictionary(Of String, Object)
        Dim key As String

        ' True until the first included curve is added, so exactly that row is preselected and the
        ' first UpdateForm has something to draw.
        Dim flag As Boolean = True

        ' Counts every subset, even one with no included curves, so keys hold the same zero-based
        ' index the fit uses; the Rmax column shows it one-based.
        Dim subsetNumber As Integer = 0
        For Each subset As SubSetItem In _fit.CurveSet
            For Each curve As KinCurveItem In subset
                If curve.Included Then
                    properties = New Dictionary(Of String, Object)
                    key = subsetNumber & _KEY_SEPARATOR & curve.FileNumber & _KEY_SEPARATOR & curve.CycleNumber
                    properties.Add(_COL_HEADER_KEY, key)
                    properties.Add(_COL_HEADER_SUBSET, subsetNumber + 1)
                    properties.Add(_COL_HEADER_FILE, curve.FileNumber)
                    properties.Add(_COL_HEADER_CYCLE, curve.CycleNumber)
                    properties.Add(_COL_HEADER_CURVE, subset.CurveName)
                    properties.Add(_COL_HEADER_CONC, curve.GetConcentration(0))
                    _curveSelectBox.AddItem(properties)

                    If flag Then
                        _curveSelectBox.SetSelection(key)
                        flag = False
                    End If

                End If
            Next
            subsetNumber += 1
        Next
    End Sub

    Private Sub UpdateForm()
        Dim sel As ArrayList = Me._curveSelectBox.GetSelection
        Dim subset As Integer
        Dim item As String
        Dim lastColon As Integer
        Dim firstColon As Integer
        Dim file As Integer
        Dim cycle As Integer

        ' The clear and all overlay drawing happen between BeginUpdate and EndUpdate, so the chart
        ' is refreshed once per selection change.
        _chart.BeginUpdate()
        _chart.Clear()
        ' For key "1:3:7" the first colon is at 1 and the last at 3, giving subset 1, file 3 from
        ' Substring(2, 1) and cycle 7.
        For Each key As String In sel
            firstColon = key.IndexOf(_KEY_SEPARATOR)
            lastColon = key.LastIndexOf(_KEY_SEPARATOR)
            subset = Int32.Parse(key.Substring(0, firstColon))
            file = Int32.Parse(key.Substring(firstColon + 1, lastColon - firstColon - 1))
            cycle = Int32.Parse(key.Substring(lastColon + 1))
            _fit.DisplayComponents(_chart, subset, file, cycle)
        Next
        _chart.EndUpdate()

        ' With one selection the label reuses the numbers parsed in the loop, e.g. "Rmax_2  File:
        ' 3  Cycle: 7" when there are several subsets and files; with none it stays empty.
        item = ""
        If sel.Count > 1 Then
            item = "(Overlay)"
        ElseIf sel.Count = 1 Then
            If _fit.CurveSet.NoSubsets > 1 Then
                item &= "Rmax_" & subset + 1 & "  "
            End If
            If KinAffSettings.MoreThanOneResultFile Then
                item &= "File: " & file & "  "
            End If
            item &= "Cycle: " & cycle
        End If
        _curveSelector.Text = item

    End Sub

    Private Sub _curveSelector_Click(ByVal caller As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType) Handles _curveSelector.Click
        Dim newSelection As ArrayList = Nothing
        Try

            Select Case clickType
                Case ItemPreviousNextClickType.NextClick
                    _curveSelectBox.SetSelection(ItemPreviousNextSelectType.SelectNext, newSelection)
                Case ItemPreviousNextClickType.PreviousClick
                    _curveSelectBox.SetSelection(ItemPreviousNextSelectType.SelectPrevious, newSelection)
                Case ItemPreviousNextClickType.DropDownClick
                    _curveSelectBox.DoModeless(_curveSelector.AlignmentControl, newSelection, caller.MinWidth)
            End Select

            ' Runs after any click type; UpdateForm rereads the selection from the select box, so
            ' the chart follows whichever branch changed it.
            UpdateForm()

        Catch ex As Exception
            ' Errors from changing the selection or drawing are shown in a dialog instead of
            ' leaving the event handler.
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Opens the Components help topic with this dialog as owner.
            ShowHelpTopic(Me, HelpTopic.Components)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
