' Lets the user shift the injection start, and the injection end where one exists, for each Rmax
' subset by dragging vertical cursors on one chart per subset, then stores the shifts as
' adjustments. DoModal keeps the settings list, sizes the form, fills the subset list and builds
' the charts through CreateCharts. It then shows itself modally and, on OK, reads each chart's
' cursors back. All charts are stacked in one group box, and picking a list entry brings the
' matching chart to the front and refreshes the length label.
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.[Shared]

Friend Class AdjustInjectionStartDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    Private _adjustSettingsList As List(Of AdjustInjectionSettings)
    ''' <summary>
    ''' Matches _adjustSettingsList by index, so chart i belongs to settings entry i.
    ''' </summary>
    Private _chartList As List(Of KinChartControl)
    ''' <summary>
    ''' Set when an entry without an injection end still carried a nonzero stop adjustment, which
    ''' CreateCharts then zeroes.
    ''' </summary>
    Private _removeStopAdjustment As Boolean
    ''' <summary>
    ''' Composite format read from the designer text of the length label, because
    ''' UpdateLengthDisplay later overwrites that text.
    ''' </summary>
    Private _lengthFormat As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Friend Overloads Function DoModal(ByVal parent As Form, ByVal adjustSettingsList As List(Of AdjustInjectionSettings)) As DialogResult
        _adjustSettingsList = adjustSettingsList
        ' Must run before CreateCharts, whose UpdateLengthDisplay calls replace the label text
        ' this format comes from.
        _lengthFormat = _lengthLabel.Text

        Me.Text = "Adjust Injection Events"
        Me.Icon = parent.Icon
        Me.StartPosition = FormStartPosition.CenterParent

        'PeakView Dialog Rule 01-- Appropriately Sized Dialog
        Dim s As Rectangle = Screen.FromControl(Me).Bounds

        ' For example, a 1280x1024 screen gets 1024x768, while a 1024x768 screen gets 830x600
        ' because its width is not above 1100.
        If s.Width > 1100 And s.Height > 800 Then
            Me.Size = New Size(1024, 768)
        Else
            Me.Size = New Size(830, 600)
        End If

        'Show the subset list only if we have Rmax subsets
        _subsetGb.Visible = (adjustSettingsList.Count > 1)

        _subsetLb.BeginUpdate()
        Try
            _subsetLb.Items.Clear()
            For i As Integer = 0 To adjustSettingsList.Count - 1
                _subsetLb.Items.Add("Rmax " & i + 1)
            Next
            ' Needs at least one settings entry. The SelectedIndexChanged this raises returns
            ' early because _chartList is still Nothing.
            _subsetLb.SelectedIndex = 0
        Finally
            _subsetLb.EndUpdate()
        End Try

        CreateCharts()

        If Me.ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To _adjustSettingsList.Count - 1
                Dim settings As AdjustInjectionSettings = _adjustSettingsList(i)
                Dim chart As KinChartControl = _chartList(i)
                ' Index 0 is read as the start cursor and index 1 as the end cursor. For example,
                ' OriginalStart 120 with the cursor left at 123.5 gives StartAdjustment 3.5.
                settings.StartAdjustment = chart(0) - settings.OriginalStart
                If Not Double.IsNaN(settings.OriginalStop) Then
                    settings.StopAdjustment = chart(1) - settings.OriginalStop
                End If
            Next
        End If

        ' The settings objects were already changed when a stop adjustment was cleared, so OK is
        ' reported even after Cancel and the caller picks up that change.
        If _removeStopAdjustment Then
            Return System.Windows.Forms.DialogResult.OK
        End If

        Return Me.DialogResult
    End Function

    Private Sub CreateCharts()
        _chartList = New List(Of KinChartControl)
        _chartGroupBox.SuspendLayout()
        Try
            For i As Integer = 0 To _adjustSettingsList.Count - 1
                Dim settings As AdjustInjectionSettings = _adjustSettingsList(i)

                Dim chart As New KinChartControl
                AddHandler chart.VerticalCursorMoved, AddressOf _chart_VerticalCursorMoved
                _chartGroupBox.Controls.Add(chart)
                _chartList.Add(chart)
                BringChartToFront(i)

                chart.Dock = DockStyle.Fill
                ' Index passed to BringChartToFront matches the chart just added, which keeps the
                ' newest chart on top until the selection is restored after the loop.
                chart.Init("Time", "s", "Response", "RU", False)
                chart.ZoomLockVisible = False
                If _adjustSettingsList.Count > 0 Then
                    chart.Title = settings.SubSet.CurveName
                End If

                chart.CreateFixedHorizontalCursor(0, Color.Black)
                ' The cursor can move only 10 s either side of the original time, so a start of
                ' 120 limits it to 110 to 130. It opens at the existing adjustment.
                chart.CreateMoveableVerticalCursor(settings.OriginalStart, settings.StartAdjustment, settings.OriginalStart - 10, settings.OriginalStart + 10, Color.Blue, "Injection start")
                chart.CreateEventMarker(settings.OriginalStart)

                If Not Double.IsNaN(settings.OriginalStop) Then
                    _lengthPanel.Visible = True
                    _stopPanel.Visible = False
                    chart.CreateMoveableVerticalCursor(settings.OriginalStop, settings.StopAdjustment, settings.OriginalStop - 10, settings.OriginalStop + 10, Color.Blue, "Injection end")
                    chart.CreateEventMarker(settings.OriginalStop)
                    UpdateLengthDisplay(chart)
                Else
                    _lengthPanel.Visible = False
                    _stopPanel.Visible = True
                    ' Comparing with Double.Epsilon treats any nonzero adjustment as one to clear.
                    If System.Math.Abs(settings.StopAdjustment) > Double.Epsilon Then
                        ' Zero any previous adjustment
                        settings.StopAdjustment = 0
                        _removeStopAdjustment = True
                    End If
                End If

                chart.BeginUpdate()
                ' BeginUpdate and EndUpdate wrap the curve drawing so the chart redraws once.
                settings.SubSet.DisplayIncludedInChart(chart, Color.Empty, False, False)
                chart.EndUpdate()
            Next

            ' The loop left the last chart on top, so the selected chart is raised again here.
            BringChartToFront(_subsetLb.SelectedIndex)
            If Not Double.IsNaN(_adjustSettingsList(_subsetLb.SelectedIndex).OriginalStop) Then
                UpdateLengthDisplay(_chartList(_subsetLb.SelectedIndex))
            End If
        Finally
            _chartGroupBox.ResumeLayout()
        End Try
    End Sub

    Private Sub BringChartToFront(ByVal subsetIndex As Integer)
        _chartList(subsetIndex).BringToFront()
        ' The panels are raised after the chart so the chart, which fills the group box, does not
        ' hide them.
        _stopPanel.BringToFront()
        _lengthPanel.BringToFront()
    End Sub

    Private Sub UpdateLengthDisplay(ByVal chart As KinChartControl)
        ' For example, a start cursor at 120 and an end cursor at 180 format 60 into the label.
        _lengthLabel.Text = String.Format(_lengthFormat, chart(1) - chart(0))
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            MyBase.OnShown(e)
            ' Runs once the dialog is visible, so the message about the cleared end adjustment
            ' appears over it.
            If _removeStopAdjustment Then
                Util.EvalMessageBox(Me, "The previous adjustment of the injection end has been removed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#Region "Event handlers"

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.AdjustInjection)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _chart_VerticalCursorMoved(ByVal sender As KinChartControl, ByVal index As Integer)
        Try
            If _lengthPanel.Visible Then
                ' Uses the selected chart rather than the sender, since only the chart on top can
                ' be dragged.
                Dim chart As KinChartControl = _chartList(_subsetLb.SelectedIndex)
                UpdateLengthDisplay(chart)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _subsetLb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _subsetLb.SelectedIndexChanged
        Try
            ' Guards against the selection change raised in DoModal before CreateCharts has built
            ' the list.
            If _chartList Is Nothing Then
                Return
            End If
            BringChartToFront(_subsetLb.SelectedIndex)
            If Not Double.IsNaN(_adjustSettingsList(_subsetLb.SelectedIndex).OriginalStop) Then
                UpdateLengthDisplay(_chartList(_subsetLb.SelectedIndex))
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
