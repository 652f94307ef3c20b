' Shows a modal dialog where the user chooses the control samples, the curve model and the
' Response0 value for an adjustment, and previews the result on a "before" chart and an "after"
' chart. In Rmax mode the negative control and the after chart are hidden. ShowModal sets the
' mode-specific texts and layout. It then calls Initialize, which fills the combos from the shared
' AdjustmentForControls object and configures both charts through InitializeCharts. Each later
' user change is written into that object, followed by PerformAdjustment and then UpdateCharts.
' The _initializing flag stops event handlers from recalculating while controls are set in code.
' On OK the state of the enable check box is passed back through the ByRef isActive argument.
Imports Solrato.Help
Imports Solrato.ExceptionManagement
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.[Shared]


Friend Class AdjustmentSettingsForm

    ''' <summary>
    ''' Orientation used for the chart titles and the x-axis label; the y-axis label uses the
    ''' bottom-up constant below so it reads along the vertical axis.
    ''' </summary>
    Private Const _LABEL_ORIENTATION_HORIZONTAL As LabelOrientation = LabelOrientation.Horizontal
    Private Const _LABEL_ORIENTATION_VERTICAL As LabelOrientation = LabelOrientation.VerticalBottomUp

    ''' <summary>
    ''' Passed unchanged as the option value for both axes in every BChartRescale call.
    ''' </summary>
    Private Const AXIS_OPTIONS As Integer = 124

    ''' <summary>
    ''' First entry of both control combos; choosing it for the negative control stores an empty
    ''' NegativeControlName.
    ''' </summary>
    Private Const _EMPTY_TEXT As String = "[None]"
    Private Const _CALCULATING_MESSAGE As String = "Calculating"
    Private Const _TURNED_OFF_AFC_MESSAGE As String = "Adjustment for controls is turned off"
    Private Const _BEFORE_AFC_TITLE As String = "Before adjustment"
    Private Const _AFC_HELP_TOPIC_ENTRY As String = "Shared_AdjustmentForControls"
    Private Const _RMAX_TEXT As String = "Adjust Rmax for controls"
    Private Const _USE_RMAX_TEXT As String = "Use Adjust Rmax for controls. (Adjustments will apply to all series that use Control Rmax.)"
    Private Const _TURNED_OFF_RMAX_MESSAGE As String = "Adjust Rmax for controls is turned off"
    Private Const _BEFORE_RMAX_TITLE As String = "Control responses"
    Private Const _RMAX_HELP_TOPIC_ENTRY As String = "Shared_RmaxAdjustment"
    ''' <summary>
    ''' In Rmax mode this value is also subtracted from the message text box's Top, moving it up by
    ''' 10 units.
    ''' </summary>
    Private Const _RESPONSE_0_SCALE_FACTOR As Integer = 10

    'this number are not listed in the bchart ocx .bas file, they came from experimenting in the pre-adjustment software
    Private Enum LabelPosition As Short
        LeftTop = 0
        CenterTop = 1
        RightTop = 2
        LeftCenter = 3
        RightCenter = 4
        LeftBottom = 5
        CenterBottom = 6
        RightBottom = 7
        MiddleOfChart = 8
    End Enum

    ''' <summary>
    ''' Values for the chart's AxisId selector, so XAxis and Bottom share 0 and YAxis and Left share
    ''' 2; setting AxisId chooses the axis that the following Axis* property writes apply to.
    ''' </summary>
    Private Enum AxisPosition As Short
        XAxis = 0
        YAxis = 2
        Bottom = 0
        Top = 1
        Left = 2
        Right = 3
    End Enum

    Private Enum LabelOrientation As Short
        Horizontal = 0
        VerticalTopDown = 1
        UpSideDown = 2
        VerticalBottomUp = 3
    End Enum

    ''' <summary>
    ''' Declared but not referenced in this class.
    ''' </summary>
    Private Enum AxisScaleType As Short
        Manual = 0
        Adjust = 1
        Incremental = 2
        User = 3
    End Enum

    ''' <summary>
    ''' Bit flags combined with Or, so IncludeHidden Or ForceIntegerScale sends 1 Or 2 = 3 to
    ''' AxisAutoScale.
    ''' </summary>
    Private Enum AxisAutoScaleStyle
        VisiblePoints = 0
        IncludeHidden = 1
        ForceIntegerScale = 2
        PointMarker = 4
        PointLabel = 8
        InitializeAutoScale = 16
        AddMargin = 32
        IncludeCursors = 64
        IncludeAreaSelections = 128
    End Enum

#Region "Variables"
    ''' <summary>
    ''' Shared model that every handler writes the chosen settings into, and that performs the
    ''' adjustment and draws the curves.
    ''' </summary>
    Private _adjustmentForControls As AdjustmentForControls
    ''' <summary>
    ''' True while controls are being filled in code, so change handlers skip their
    ''' PerformAdjustment/UpdateCharts pass.
    ''' </summary>
    Private _initializing As Boolean
    Private _mode As AdjustmentForControlsMode

    ''' <summary>
    ''' Optional confirmation callback for OK, asked only when no accept question was given.
    ''' </summary>
    Private _confirmAdjustmentDelegate As Func(Of Boolean)

    Private _tooltip As New ToolTip
    ''' <summary>
    ''' Set by MouseDown only for the left button (button code 1); it makes MouseMove drag the
    ''' selected cursor instead of updating tooltips.
    ''' </summary>
    Private _leftMouseButtonDown As Boolean
    ''' <summary>
    ''' In read-only mode OK is hidden, Cancel reads "Close", and cursor dragging is blocked in the
    ''' mouse handlers.
    ''' </summary>
    Private _openReadOnly As Boolean
    ' Tooltip tables
    Private _ToolTipOriginalTable As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Both tables are rebuilt on every UpdateCharts and filled by the model; they map the curve
    ''' value returned by cPt2Crv to the tooltip shown when hovering that curve.
    ''' </summary>
    Private _ToolTipAdjustedTable As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Question asked on OK before accepting; if it is Nothing or empty, the question is skipped.
    ''' </summary>
    Private _acceptQuestion As String
    Private _turnedOffMessage As String
    Private _beforeTitle As String
    Private _helpTopicEntry As String
    Private _legendVisible As Boolean
    ''' <summary>
    ''' Id of the chart cursor grabbed by MouseDown; MouseUp resets it to -1 once the drag is
    ''' applied, and only positive values count as a grabbed cursor.
    ''' </summary>
    Private _currentCursorId As Integer

    Private _yAxisNumberFormat As String
    ''' <summary>
    ''' Names of the charts drawn with real data since ShowModal started; RescaleChart forces a
    ''' zoom-in only for charts in this list.
    ''' </summary>
    Private _chartsUpdatedAtLeastOnce As List(Of String)

#End Region

    Public Sub New(ByVal adjustmentForControls As AdjustmentForControls)
        MyBase.New()

        ' Raised around InitializeComponent so change events raised while the designer sets
        ' control values do no adjustment work.
        _initializing = True

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _adjustmentForControls = adjustmentForControls
        _initializing = False
    End Sub

    '
    'Shows the form as a modal one with the ShowDialog method. Returns with DialogResult:OK or DialogResult:Cancel
    '

    Friend Function ShowModal(ByVal parentForm As Form, ByVal formIcon As Icon, ByRef isActive As Boolean, ByVal reportPointName As String, ByVal responseType As String, _
                              ByVal variable As String, ByVal xLabel As XAxisLabel, ByVal yAxisLabel As String, ByVal yAxisUnit As String, ByVal yAxisNumberFormat As String, _
                              ByVal openReadonly As Boolean, Optional ByVal acceptQuestion As String = Nothing, Optional ByVal mode As AdjustmentForControlsMode = AdjustmentForControlsMode.AdjustmentForControls, _
                              Optional ByVal confirmAdjustmentDelegate As Func(Of Boolean) = Nothing) As DialogResult
        ' Sets up mode and state before Initialize fills the controls and before any handler can
        ' run. Charts are emptied after the dialog closes, and isActive is written back only when
        ' the result is OK, so Cancel or Close leaves the caller's value unchanged.
        Icon = formIcon
        _acceptQuestion = acceptQuestion
        Dim adjMessage As String = ""
        _mode = mode
        ' Checking the enable box below raises CheckedChanged; with this flag set, that handler
        ' only updates the enabled state and does not recalculate.
        _initializing = True
        _yAxisNumberFormat = yAxisNumberFormat
        _openReadOnly = openReadonly

        _confirmAdjustmentDelegate = confirmAdjustmentDelegate

        ' A fresh list per call means the first chart draw of this session never forces a zoom-in.
        _chartsUpdatedAtLeastOnce = New List(Of String)

        Select Case mode
            Case AdjustmentForControlsMode.AdjustmentForControls
                _turnedOffMessage = _TURNED_OFF_AFC_MESSAGE
                _beforeTitle = _BEFORE_AFC_TITLE
                _helpTopicEntry = _AFC_HELP_TOPIC_ENTRY
                _legendVisible = False
            Case AdjustmentForControlsMode.RmaxAdjustment
                _turnedOffMessage = _TURNED_OFF_RMAX_MESSAGE
                _beforeTitle = _BEFORE_RMAX_TITLE
                _helpTopicEntry = _RMAX_HELP_TOPIC_ENTRY
                ' Rmax mode shows one chart, so the form shrinks to five sixths of its width (900
                ' becomes 750). The original chart grows by half (400 becomes 600). The message
                ' box is shifted left by the gap between the two charts so it sits over the
                ' remaining chart.
                Width = 5 * Width \ 6
                Text = _RMAX_TEXT
                _useAdjustmentCheckBox.Text = _USE_RMAX_TEXT
                _negativeControlLabel.Visible = False
                _negativeControlCombo.Visible = False
                _adjustedChart.Visible = False
                _originalChart.Width = (3 * _originalChart.Width) \ 2
                _legendVisible = True
                _messageTextBox.Left -= _adjustedChart.Left - _originalChart.Left
                _messageTextBox.Width = (3 * _messageTextBox.Width) \ 2
                _messageTextBox.Top -= _RESPONSE_0_SCALE_FACTOR
        End Select

        ' If Initialize fails (no control samples, or any exception while filling controls), the
        ' dialog is never shown and Cancel is returned.
        If Not Initialize(reportPointName, responseType, variable, xLabel, yAxisLabel, yAxisUnit) Then
            ShowModal = DialogResult.Cancel
            Exit Function
        End If

        If (isActive) Then
            _useAdjustmentCheckBox.Checked = True
        Else
            _useAdjustmentCheckBox.Checked = False
            ' Disabling the settings also clears both charts and shows the "turned off" message in
            ' them.
            SetEnableStatus(False, openReadonly)
        End If

        UpdateResponse0Display()

        ' The flag is cleared before the first adjustment so later user changes go through their
        ' handlers. The initial adjustment runs without a message box because the dialog is not
        ' visible yet.
        _initializing = False

        If (isActive) Then
            adjMessage = PerformAdjustment(showMessage:=False)
            UpdateCharts(adjMessage)

        End If
        ' Set before showing; OK and Cancel change the result through okButton_Click and Close
        ' while the dialog is open.
        DialogResult = DialogResult.OK
        ShowDialog(parentForm)
        ' Drawn curves, points and cursors are removed once the dialog closes, so nothing remains
        ' on the chart controls after the modal session.
        ClearChart(_originalChart)
        ClearChart(_adjustedChart)

        If DialogResult = DialogResult.OK Then
            isActive = _useAdjustmentCheckBox.Checked
        End If

        Return DialogResult

    End Function

#Region "Init Charts"

    ''' <summary>
    ''' Fills the combos and the model radio buttons from the model's current settings and
    ''' configures the charts. Returns False after a warning when no control names are available,
    ''' and also returns False silently on any exception.
    ''' </summary>
    Private Function Initialize(ByVal reportPointName As String, ByVal responseType As String, ByVal variable As String, ByVal xLabel As XAxisLabel, ByVal yAxisLabel As String, ByVal yAxisUnit As String) As Boolean
        _reportPointLabel.Text = "Report point: " & reportPointName
        _responseTypeLabel.Text = "Response type: " & responseType
        _variableLabel.Text = "Variable: " & variable
        Try


            StartPosition = FormStartPosition.CenterParent
            Dim controlNames As ArrayList
            controlNames = _adjustmentForControls.GetControlSampleNames

            ' The empty entry is added before the sample names, so index 0 always means no
            ' control.
            _negativeControlCombo.Items.Add(_EMPTY_TEXT)
            _positiveControlCombo.Items.Add(_EMPTY_TEXT)
            If controlNames Is Nothing Then
                ' The control sample names could not be retrieved, fail
                EvalMessageBox("There are no included control samples", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            For Each controlName As String In controlNames
                _positiveControlCombo.Items.Add(controlName)
                _negativeControlCombo.Items.Add(controlName)
            Next

            ' Each saved name is selected when present. Otherwise index 0 is selected, which for
            ' the negative combo is "[None]": for example, with no saved negative control,
            ' "[None]" is chosen and NegativeControlName is stored as "".
            If (_positiveControlCombo.Items.Count > 0) Then
                If (_adjustmentForControls.positiveControlName <> "") Then
                    _positiveControlCombo.SelectedItem = _adjustmentForControls.positiveControlName
                Else
                    'Set the first item in each of the combo boxes and set the default
                    'negative control to be an empty item
                    _positiveControlCombo.SelectedIndex = 0
                    _adjustmentForControls.positiveControlName = _positiveControlCombo.Text
                End If


                If (_adjustmentForControls.NegativeControlName <> "") Then
                    _negativeControlCombo.SelectedItem = _adjustmentForControls.NegativeControlName
                Else
                    _negativeControlCombo.SelectedIndex = 0
                    If _negativeControlCombo.Text.Equals(_EMPTY_TEXT) Then
                        _adjustmentForControls.NegativeControlName = ""
                    Else
                        _adjustmentForControls.NegativeControlName = _negativeControlCombo.Text
                    End If
                End If

            End If
            ' Any model other than Linear is shown as polynomial.
            Select Case _adjustmentForControls.Model
                Case Model.Linear
                    _linearRadioButton.Checked = True
                Case Else
                    _polynomialRadioButton.Checked = True
            End Select

            ' Runs after the negative control name is settled, since Response0 is offered only
            ' when no negative control is chosen.
            SetResponse0Visibility()

            InitiateToolTip()
            InitializeCharts(reportPointName, responseType, xLabel, yAxisLabel, yAxisUnit)
            ' Read-only sessions can only be closed, which yields a non-OK result so isActive is
            ' not written back.
            If _openReadOnly Then
                _okButton.Visible = False
                _cancelButton.Text = "Close"
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both charts use the control's select-then-set pattern: assigning AxisId or LabelId picks
    ''' which axis or label the following property writes change, so the order of these lines
    ''' matters. The two blocks differ only in the titles and in the y-axis label text.
    ''' </summary>
    Private Sub InitializeCharts(ByVal reportPointName As String, ByVal responseType As String, ByVal xLabel As XAxisLabel, ByVal yAxisLabel As String, ByVal yAxisUnit As String)
        With _originalChart
            .AutoZoom = True
            .DlgScale = 1
            .DlgGridlines = 1
            .DlgLegend = 1

            .AxisId = AxisPosition.XAxis
            .AxisAutoScale = AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Left
            .AxisAutoScale = AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Right
            .AxisAutoScale = AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale

            ' Leaves the x axis selected after the per-axis auto-scale settings.
            .AxisId = AxisPosition.XAxis

            'Set chart title
            .LabelId = LabelPosition.CenterTop
            .LabelOrientation = _LABEL_ORIENTATION_HORIZONTAL
            .LabelText = _beforeTitle & " " & _adjustmentForControls.CurveNameLabel
            .LabelId = LabelPosition.CenterBottom
            .LabelOrientation = _LABEL_ORIENTATION_HORIZONTAL
            ' The x-axis label text is set only for Cycle and FileAndCycle. It stays hidden until
            ' SetOriginalChartLabels(True) turns it on after a successful draw.
            If xLabel = XAxisLabel.Cycle Then
                .LabelText = "Cycle"
            ElseIf xLabel = XAxisLabel.FileAndCycle Then
                .LabelText = "File & Cycle"
            End If
            .LabelVisible = False


            .LabelId = LabelPosition.LeftCenter
            .LabelOrientation = _LABEL_ORIENTATION_VERTICAL
            ' A caller-supplied y label wins; otherwise the label is built from response type and
            ' report point, for example "Ct - Point A".
            If String.IsNullOrEmpty(yAxisLabel) Then
                .LabelText = responseType & " - " & reportPointName
            Else
                .LabelText = yAxisLabel
            End If

            .LabelVisible = True

            ' The unit text sits at the top-left corner above the y axis.
            .LabelId = LabelPosition.LeftTop
            .LabelOrientation = LabelOrientation.Horizontal
            .LabelText = yAxisUnit
            .LabelVisible = True

            ' Note. Next line is essential
            ' from 2.1 release note
            ' NOTE: The TabStop property should be set to false. When true, the keyboard can bring up the data cursor used on the graph (in a picture box control), preventing form change.
            .TabStop = False

        End With
        With _adjustedChart
            .AutoZoom = True
            .DlgScale = 1
            .DlgGridlines = 1
            .DlgLegend = 1

            .AxisId = AxisPosition.XAxis
            .AxisAutoScale = AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Left
            .AxisAutoScale = AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale
            .AxisId = AxisPosition.Right
            .AxisAutoScale = AxisAutoScaleStyle.IncludeHidden Or AxisAutoScaleStyle.ForceIntegerScale

            .AxisId = AxisPosition.XAxis

            'Set chart title
            .LabelId = LabelPosition.CenterTop
            .LabelOrientation = _LABEL_ORIENTATION_HORIZONTAL
            .LabelText = "After adjustment " & _adjustmentForControls.CurveNameLabel
            .LabelId = LabelPosition.CenterBottom
            .LabelOrientation = _LABEL_ORIENTATION_HORIZONTAL
            If xLabel = XAxisLabel.Cycle Then
                .LabelText = "Cycle"
            ElseIf xLabel = XAxisLabel.FileAndCycle Then
                .LabelText = "File & Cycle"
            End If
            .LabelVisible = False


            .LabelId = LabelPosition.LeftCenter
            .LabelOrientation = _LABEL_ORIENTATION_VERTICAL
            ' The after chart always builds its y label from response type and report point,
            ' without any caller label or unit label.
            .LabelText = responseType & " - " & reportPointName & " - Adjusted"
            .LabelVisible = True

            ' Note. Next line is essential
            ' from 2.1 release note
            ' NOTE: The TabStop property should be set to false. When true, the keyboard can bring up the data cursor used on the graph (in a picture box control), preventing form change.
            .TabStop = False

        End With
    End Sub

    ''' <summary>
    ''' Removes every curve, point and cursor from the chart, then rescales. Any negative return
    ''' code from the chart library is raised as a BChartException naming the failing call.
    ''' </summary>
    Private Sub ClearChart(ByVal chart As AxBchartLib.AxBchart)
        Dim bcRet As Integer
        bcRet = cCrvDeleteAll(chart.lChart)
        If bcRet < 0 Then
            Throw New BChartException("cCrvDeleteAll", bcRet)
        End If

        bcRet = cPointRemoveAll(chart.lChart)
        If bcRet < 0 Then
            Throw New BChartException("cPointRemoveAll", bcRet)
        End If

        bcRet = cCursorDeleteAll(chart.lChart)
        If bcRet < 0 Then
            Throw New BChartException("cCursorDeleteAll", bcRet)
        End If
        RescaleChart(chart)
    End Sub

    Private Sub RescaleChart(ByVal chart As AxBchartLib.AxBchart)

        'Only zoom in if the chart have already been updated at least once
        Dim forceZoomIn As Boolean = _chartsUpdatedAtLeastOnce.Contains(chart.Name) AndAlso _zoomLockCheckBox.Checked

        BChart5Util.BChartRescale(chart, forceZoomIn, AXIS_OPTIONS, AXIS_OPTIONS)

    End Sub

    ''' <summary>
    ''' True shows the normal title and axis labels and hides the centered message. False hides the
    ''' axis labels and shows the message in the middle of the chart, while the top title keeps its
    ''' current visibility. AutoRedraw is switched off during the batch so the chart repaints once
    ''' at the end.
    ''' </summary>
    Private Sub SetOriginalChartLabels(ByVal showChartAxisLabels As Boolean, ByVal message As String)
        Dim labelFont As Font
        If showChartAxisLabels Then
            With _originalChart
                .AutoRedraw = False
                'turn off large text
                .LabelId = LabelPosition.MiddleOfChart
                .LabelVisible = False

                'then turn on proper axis labels.
                .LabelId = LabelPosition.CenterTop
                .LabelVisible = True
                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = True
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = True
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = True
                .AutoRedraw = True
            End With
        Else
            'turn off axis labels...turn on large text
            With _originalChart
                .AutoRedraw = False
                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = False
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = False
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = False
                .LabelId = LabelPosition.MiddleOfChart
                labelFont = New Font("Tahoma", 10)
                .LabelFont = labelFont
                .LabelOrientation = 0
                .LabelVisible = True
                .LabelText = message

                ' The legend is shown on the message view only in Rmax mode, following the value
                ' set in ShowModal.
                .LegendVisible = _legendVisible
                .AutoRedraw = True

            End With
        End If
    End Sub

    ''' <summary>
    ''' Same switch as for the original chart, with one extra choice: when showInMessageBox is set,
    ''' the message goes into the overlay text box instead of the chart's centered label. The text
    ''' box is hidden again whenever axis labels are shown.
    ''' </summary>
    Private Sub SetAdjustedChartLabels(ByVal showChartAxisLabels As Boolean, ByVal message As String, showInMessageBox As Boolean)
        Dim labelFont As Font
        'The message area is only available if showChartAxisLabels = false
        _messageTextBox.Visible = showInMessageBox

        If showChartAxisLabels Then
            With _adjustedChart
                .AutoRedraw = False
                'turn off large text
                .LabelId = LabelPosition.MiddleOfChart
                .LabelVisible = False
                'The message area is only available if showChartAxisLabels = false
                _messageTextBox.Visible = False

                'then turn on proper axis labels.
                .LabelId = LabelPosition.CenterTop
                .LabelVisible = True
                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = True
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = True
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = True
                .AutoRedraw = True
            End With
        Else
            'turn off axis labels...turn on large text
            With _adjustedChart
                .AutoRedraw = False
                'need to turn off labels that will not be displayed.
                'if we don't turn these labels off, they will be displayed side by side with the large text

                .LabelId = LabelPosition.CenterBottom
                .LabelVisible = False
                .LabelId = LabelPosition.LeftCenter
                .LabelVisible = False
                .LabelId = LabelPosition.LeftTop
                .LabelVisible = False

                If showInMessageBox Then
                    ' Multi-line messages are left-aligned so their lines stay readable; a single
                    ' line is centered.
                    If message.Contains(Environment.NewLine) Then
                        _messageTextBox.TextAlign = HorizontalAlignment.Left

                    Else
                        _messageTextBox.TextAlign = HorizontalAlignment.Center
                    End If
                    _messageTextBox.Text = message
                Else


                    .LabelId = LabelPosition.MiddleOfChart
                    labelFont = New Font("Tahoma", 10)
                    .LabelFont = labelFont
                    .LabelOrientation = 0
                    .LabelVisible = True
                    .LabelText = message
                End If
                .LegendVisible = False

                .AutoRedraw = True
            End With
        End If
    End Sub
#End Region

#Region "Charts - update"
    ''' <summary>
    ''' Runs the model's adjustment with the current control names, Response0 and model. The model
    ''' returns its message through the function's own result variable, passed ByRef. A message box
    ''' appears only when requested, the adjustment is valid and the message is non-empty.
    ''' Exceptions are shown in a dialog and the function returns whatever message was set so far.
    ''' </summary>
    Private Function PerformAdjustment(Optional ByVal showMessage As Boolean = True) As String
        PerformAdjustment = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            _adjustmentForControls.PerformAdjustment(_adjustmentForControls.positiveControlName, _adjustmentForControls.NegativeControlName, _
                                        _adjustmentForControls.Response0WhenNoNegControlIsSelected, _adjustmentForControls.Model, PerformAdjustment)
            'If adjusment is done, has a message, and showing messages is requested, post a message.
            If showMessage AndAlso _adjustmentForControls.ValidAdjustment AndAlso Not PerformAdjustment.Length = 0 Then
                EvalMessageBox(PerformAdjustment, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Redraws both charts from the model's current result. The charts are cleared and show
    ''' "Calculating". The model then fills the charts and the new tooltip tables and reports
    ''' through updateoriginal and adjusted which charts received data. The after chart shows axis
    ''' labels only for a valid, drawn adjustment; otherwise the message goes into the text box.
    ''' </summary>
    Private Sub UpdateCharts(ByVal message As String)
        Dim adjusted As Boolean
        Dim updateoriginal As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor

            ClearChart(_originalChart)
            ClearChart(_adjustedChart)

            SetOriginalChartLabels(False, _CALCULATING_MESSAGE)
            SetAdjustedChartLabels(False, _CALCULATING_MESSAGE, False)
            _ToolTipOriginalTable = New Dictionary(Of Integer, String)
            _ToolTipAdjustedTable = New Dictionary(Of Integer, String)
            ' The Boolean argument tells the model whether this is the Rmax mode.
            _adjustmentForControls.UpdateCharts(_originalChart, _adjustedChart, _ToolTipOriginalTable, _ToolTipAdjustedTable, _
                                                _mode = AdjustmentForControlsMode.RmaxAdjustment, updateoriginal, adjusted)
            SetOriginalChartLabels(True, "")
            If _adjustmentForControls.ValidAdjustment And adjusted Then
                SetAdjustedChartLabels(True, "", False)
            Else
                SetAdjustedChartLabels(False, message, True)
            End If
            ' Rescaling happens before the charts are marked as updated, so the first successful
            ' draw of a chart never forces a zoom-in; later redraws do when zoom lock is ticked.
            RescaleChart(_originalChart)
            RescaleChart(_adjustedChart)
            If updateoriginal Then
                SetChartAsUpdatedAtLeastOnce(_originalChart)
            End If
            If adjusted Then
                SetChartAsUpdatedAtLeastOnce(_adjustedChart)
            End If
            _originalChart.Refresh()
            _adjustedChart.Refresh()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region


#Region "Mouse"
    ''' <summary>
    ''' Converts pixel coordinates to the chart's point item under them. The point stays Nothing
    ''' when no point is there, which ChartMouseMoveEvent tests; a negative library code is raised.
    ''' </summary>
    Private Shared Sub CoordinatesToPoint(ByVal xCoordinate As Integer, ByVal yCoordinate As Integer, ByRef point As BchartLib.IbcPointItem, ByVal chart As AxBchartLib.AxBchart)
        Dim bcRet As Integer
        bcRet = cPt2Point(chart.lChart, xCoordinate, yCoordinate, point)
        If bcRet < 0 Then
            Throw New BChartException("cPt2Point", bcRet)
        End If
    End Sub
#End Region

#Region "Conditions"
    ''' <summary>
    ''' Three cases. Active and editable enables every setting. Active and read-only disables the
    ''' settings but keeps both charts enabled, so hover tooltips still work. Inactive clears the
    ''' charts, shows the "turned off" message and disables everything except the enable box, which
    ''' stays usable unless read-only.
    ''' </summary>
    Private Sub SetEnableStatus(ByVal isActive As Boolean, ByVal openReadonly As Boolean)
        If isActive And Not openReadonly Then
            _positiveControlCombo.Enabled = True
            _negativeControlCombo.Enabled = True
            _linearRadioButton.Enabled = True
            _polynomialRadioButton.Enabled = True
            _response0TextBox.Enabled = True
            _editSettingsButton.Enabled = True
            _originalChart.Enabled = True
            _adjustedChart.Enabled = True
            _zoomLockCheckBox.Enabled = True

        ElseIf isActive And openReadonly Then
            _useAdjustmentCheckBox.Enabled = False
            _positiveControlCombo.Enabled = False
            _negativeControlCombo.Enabled = False
            _linearRadioButton.Enabled = False
            _polynomialRadioButton.Enabled = False
            _response0TextBox.Enabled = False
            _editSettingsButton.Enabled = False
            _originalChart.Enabled = True
            _adjustedChart.Enabled = True
            _zoomLockCheckBox.Enabled = False

        ElseIf Not isActive Then
            ClearChart(_originalChart)
            ClearChart(_adjustedChart)
            SetOriginalChartLabels(isActive, _turnedOffMessage)
            SetAdjustedChartLabels(isActive, _turnedOffMessage, False)
            _useAdjustmentCheckBox.Enabled = Not openReadonly
            _positiveControlCombo.Enabled = False
            _negativeControlCombo.Enabled = False
            _linearRadioButton.Enabled = False
            _response0TextBox.Enabled = False
            _editSettingsButton.Enabled = False
            _polynomialRadioButton.Enabled = False
            _originalChart.Enabled = False
            _adjustedChart.Enabled = False
            _zoomLockCheckBox.Enabled = False
        End If
    End Sub

    Private Sub SetResponse0Visibility()
        ' The Response0 editor is offered only in adjustment-for-controls mode with no negative
        ' control chosen; Rmax mode never shows it.
        Dim isVisible As Boolean = _mode = AdjustmentForControlsMode.AdjustmentForControls AndAlso String.IsNullOrEmpty(_adjustmentForControls.NegativeControlName)

        _response0TextBox.Visible = isVisible
        _editSettingsButton.Visible = isVisible
    End Sub
#End Region
#Region "help functions"
    ''' <summary>
    ''' Returns the id of the chart cursor at the pixel position, or 0 when there is none. Callers
    ''' treat only positive ids as a hit, and negative codes are raised as BChartException.
    ''' </summary>
    Private Shared Function CoordinatesToCursor(ByVal chart As Integer, ByVal xCoordinate As Integer, ByVal yCoordinate As Integer) As Integer
        Dim cursorId As Integer
        cursorId = cPt2Cursor(chart, xCoordinate, yCoordinate)
        If cursorId < 0 Then
            Throw New BChartException("cPt2Cursor", cursorId)
        End If
        Return cursorId
    End Function

    Private Sub UpdateResponse0Display()
        ' Uses the y-axis number format and the current culture, so the box matches the chart's y
        ' values.
        _response0TextBox.Text = _adjustmentForControls.Response0WhenNoNegControlIsSelected.ToString(_yAxisNumberFormat, System.Globalization.NumberFormatInfo.CurrentInfo)
    End Sub

    Private Sub SetChartAsUpdatedAtLeastOnce(ByVal chart As AxBchartLib.AxBchart)
        ' Charts are tracked by control Name, so each chart appears at most once.
        If Not _chartsUpdatedAtLeastOnce.Contains(chart.Name) Then
            _chartsUpdatedAtLeastOnce.Add(chart.Name)
        End If
    End Sub

#End Region

#Region "Tooltip"


    Private Sub InitiateToolTip()
        ' Tooltips stay 5000 ms, appear after 1000 ms, and reappear after 500 ms when moving
        ' between controls.
        InitiateToolTipDelays(5000, 1000, 500)
    End Sub

    Private Sub InitiateToolTipDelays(ByVal autoPopDelay As Integer, ByVal initialDelay As Integer, ByVal reshowDelay As Integer)
        _tooltip.AutoPopDelay = autoPopDelay
        _tooltip.InitialDelay = initialDelay
        _tooltip.ReshowDelay = reshowDelay
    End Sub

    Private Sub SetTooltip(ByVal toolTipText As String, ByVal chart As AxBchartLib.AxBchart)
        _tooltip.SetToolTip(chart, toolTipText)
    End Sub

    Private Sub removeTooltip()
        _tooltip.RemoveAll()
    End Sub
#End Region

    ''' <summary>
    ''' Re-enabling runs and draws a new adjustment with messages. Unchecking only disables the
    ''' settings and shows the "turned off" message; setup-time changes only update the enabled
    ''' state.
    ''' </summary>
    Private Sub _useAdjustmentCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _useAdjustmentCheckBox.CheckedChanged
        Try
            SetEnableStatus(_useAdjustmentCheckBox.Checked, _openReadOnly)
            If _initializing OrElse Not _useAdjustmentCheckBox.Checked Then
                Exit Sub
            End If
            Dim message As String = ""
            message = PerformAdjustment(showMessage:=True)
            UpdateCharts(message)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _positiveControlCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _positiveControlCombo.SelectedIndexChanged
        Try
            Dim message As String = ""
            If Not _initializing Then
                ' The combo text goes into the model as it is, then the adjustment is recalculated
                ' and redrawn.
                _adjustmentForControls.positiveControlName = _positiveControlCombo.Text
                message = PerformAdjustment(showMessage:=True)
                UpdateCharts(message)
            Else
                Exit Sub
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _negativeControlCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _negativeControlCombo.SelectedIndexChanged
        Try
            If Not _initializing Then
                ' "[None]" is stored as an empty name. Visibility of Response0 is updated before
                ' recalculating, because the adjustment then depends on Response0 instead of a
                ' negative control.
                If (_negativeControlCombo.Text.Equals(_EMPTY_TEXT)) Then
                    _adjustmentForControls.NegativeControlName = ""
                Else
                    _adjustmentForControls.NegativeControlName = _negativeControlCombo.Text
                End If

                SetResponse0Visibility()
                Dim message As String = ""
                message = PerformAdjustment(showMessage:=True)
                UpdateCharts(message)
            Else
                Exit Sub
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Radio buttons use Click, not CheckedChanged, so setting Checked in Initialize does not
    ''' trigger a recalculation.
    ''' </summary>
    Private Sub _linearRadioButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _linearRadioButton.Click
        Try
            If Not _initializing Then
                _adjustmentForControls.Model = Model.Linear
                Dim message As String = ""
                message = PerformAdjustment(showMessage:=True)
                UpdateCharts(message)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _polynomialRadioButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _polynomialRadioButton.Click
        Try

            If Not _initializing Then
                _adjustmentForControls.Model = Model.Polynomial
                Dim message As String = ""
                message = PerformAdjustment(showMessage:=True)
                UpdateCharts(message)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        Dim message As String = "The adjustment could not be performed." & Environment.NewLine & "Please use valid settings or cancel the adjustment."
        Try
            ' OK is accepted when adjustment is off or the last adjustment is valid. The accept
            ' question is asked first, else the confirmation delegate. Answering No or getting
            ' False keeps the dialog open.
            If Not _useAdjustmentCheckBox.Checked OrElse _adjustmentForControls.ValidAdjustment Then

                If (_acceptQuestion <> Nothing) Then
                    If (EvalMessageBox(_acceptQuestion, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                        System.Windows.Forms.DialogResult.Yes) Then
                        DialogResult = DialogResult.OK
                        Me.Close()
                    End If
                ElseIf _confirmAdjustmentDelegate IsNot Nothing Then
                    If _confirmAdjustmentDelegate() Then
                        DialogResult = DialogResult.OK
                        Me.Close()
                    End If
                Else
                    DialogResult = DialogResult.OK
                    Me.Close()
                End If
            Else
                EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ends a cursor drag. If a cursor was grabbed, the new Response0 set during the drag is
    ''' applied by recalculating and redrawing. Auto-zoom, switched off in MouseDown, is restored so
    ''' normal zooming works again.
    ''' </summary>
    Private Sub _bchart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _originalChart.MouseUpEvent, _adjustedChart.MouseUpEvent
        Try
            _leftMouseButtonDown = False
            If _currentCursorId > 0 Then
                _currentCursorId = -1
                Dim message As String = ""
                message = PerformAdjustment(showMessage:=True)
                UpdateCharts(message)
            End If

            _originalChart.AutoZoom = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only a left press on a cursor of the original chart starts a drag; read-only sessions never
    ''' start one. Auto-zoom is turned off so the drag moves the cursor instead of drawing a zoom
    ''' box.
    ''' </summary>
    Private Sub _bchart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _originalChart.MouseDownEvent, _adjustedChart.MouseDownEvent
        Try
            If e.button = 1 Then
                _leftMouseButtonDown = True
            Else
                _leftMouseButtonDown = False
                Exit Sub
            End If

            If _openReadOnly Then
                Exit Sub
            End If

            Dim thisCursor As Integer
            thisCursor = CoordinatesToCursor(_originalChart.lChart, e.x, e.y)
            If thisCursor <= 0 Then
                Exit Sub
            End If
            _currentCursorId = thisCursor

            _originalChart.AutoZoom = False

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does two jobs. While a cursor is being dragged, it moves the cursor and stores the new y
    ''' value as Response0. Otherwise it sets the tooltip for whatever is under the pointer.
    ''' </summary>
    Private Sub ChartMouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _originalChart.MouseMoveEvent, _adjustedChart.MouseMoveEvent

        Dim bcCPoint As BchartLib.IbcPointItem = Nothing
        Dim pointItem As BchartLib.bcPointItem
        Dim bcRet As Integer
        Dim thisCursor As Integer

        Try
            'Convert form mouse coordinates to chart point coordinates....stored in bcCPoint
            Dim chart As AxBchartLib.AxBchart
            Dim curve As Integer
            chart = CType(sender, AxBchartLib.AxBchart)
            ' Static positions persist across calls and are shared by both charts. A tooltip is
            ' reset only when the pointer actually moved, so repeated events at the same spot do
            ' not flicker the tooltip.
            Static myMouseX As Integer = Int32.MinValue
            Static myMouseY As Integer = Int32.MinValue

            CoordinatesToPoint(e.x, e.y, bcCPoint, chart)
            pointItem = CType(bcCPoint, BchartLib.bcPointItem)

            ' A positive result is treated as the id of the curve under the pointer and used as
            ' the key into the tooltip tables.
            bcRet = cPt2Crv(chart.lChart, e.x, e.y, curve)
            ' The resize cursor shows when hovering a draggable cursor; thisCursor stays 0 on the
            ' after chart and in read-only mode.
            If sender Is _originalChart AndAlso Not _openReadOnly Then
                'Get existing cursor for the mouse coordinates
                thisCursor = CoordinatesToCursor(_originalChart.lChart, e.x, e.y)
                If thisCursor > 0 Then
                    Me.Cursor = Cursors.SizeNS
                Else
                    Me.Cursor = Cursors.Default
                End If

            End If


            If _leftMouseButtonDown Then
                If sender Is _originalChart AndAlso _currentCursorId > 0 Then
                    Me.Cursor = Cursors.SizeNS

                    ' Convert form mouse coordinates to user and logical (IASData) coordinates
                    Dim bcUserX, bcUserY As Double
                    ' Converts the device (pixel) position to user (data) coordinates, so bcUserY
                    ' is in the same units as Response0.
                    _originalChart.DP2UP(e.x, e.y, bcUserX, bcUserY)

                    'Exit if the cursor cannot be moved
                    If cCursorMove(_originalChart.lChart, _currentCursorId, bcUserX, bcUserY) < 0 Then
                        Exit Sub
                    End If

                    ' Only the model value and the text box change during the drag; the adjustment
                    ' itself is recalculated on MouseUp.
                    _adjustmentForControls.Response0WhenNoNegControlIsSelected = CSng(bcUserY)

                    'Set the new coordinates in the textbox
                    UpdateResponse0Display()
                End If

            ElseIf bcRet = 0 AndAlso thisCursor = 0 AndAlso pointItem Is Nothing Then
                If myMouseX <> e.x OrElse myMouseY <> e.y Then
                    _tooltip.SetToolTip(chart, "")
                    myMouseX = e.x
                    myMouseY = e.y
                End If
            ElseIf pointItem IsNot Nothing AndAlso DirectCast(pointItem, BchartLib.IbcPointItem).ItemData = 1 Then
                If myMouseX <> e.x OrElse myMouseY <> e.y Then
                    _tooltip.SetToolTip(chart, DirectCast(DirectCast(pointItem, BchartLib.IbcPointItem).Data, BchartLib.IbcPointData).Label)
                    myMouseX = e.x
                    myMouseY = e.y
                End If
            ElseIf bcRet > 0 Then
                If myMouseX <> e.x OrElse myMouseY <> e.y Then
                    'mouse is over curve
                    If chart Is _originalChart Then
                        _tooltip.SetToolTip(chart, _ToolTipOriginalTable(bcRet))
                    Else
                        _tooltip.SetToolTip(chart, _ToolTipAdjustedTable(bcRet))
                    End If
                    myMouseX = e.x
                    myMouseY = e.y
                End If
            ElseIf thisCursor > 0 Then
                'Cursor is selected
                If myMouseX <> e.x OrElse myMouseY <> e.y Then
                    ' Hovering the Response0 cursor shows its current value, for example "Y =
                    ' 12.50" with format "0.00".
                    Dim tooltipText As String = String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "Y = {0:" & _yAxisNumberFormat & "}", _adjustmentForControls.Response0WhenNoNegControlIsSelected)
                    _tooltip.SetToolTip(chart, tooltipText)
                    myMouseX = e.x
                    myMouseY = e.y
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


#Region "Response 0 controls"
    ''' <summary>
    ''' Opens the Response0 editor. If it is cancelled or the value is unchanged, nothing is
    ''' recalculated. Otherwise the new value is stored, shown in the text box, and the adjustment
    ''' is rerun and redrawn.
    ''' </summary>
    Private Sub _editSettingsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _editSettingsButton.Click
        Try

            Using editSettingsForm As New AdjustmentEditSettingsForm
                editSettingsForm.Response0 = _adjustmentForControls.Response0WhenNoNegControlIsSelected
                editSettingsForm.NumberFormat = _yAxisNumberFormat
                If editSettingsForm.DoModal(Me) <> System.Windows.Forms.DialogResult.OK OrElse editSettingsForm.Response0 = _adjustmentForControls.Response0WhenNoNegControlIsSelected Then
                    Exit Sub
                End If
                _adjustmentForControls.Response0WhenNoNegControlIsSelected = editSettingsForm.Response0
            End Using
            UpdateResponse0Display()
            Dim message As String = ""
            message = PerformAdjustment(showMessage:=True)
            UpdateCharts(message)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

#Region "Help"
    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
        Try
            ' The topic follows the mode chosen in ShowModal.
            HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, _helpTopicEntry)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

End Class
