' Hosts a parameter grid, three charts (one van't Hoff, two Eyring) with matching read-only rich
' text boxes and message labels, and a linear/non-linear fitting selector, and exposes them
' through properties so an owning object can fill them. Mouse-move, mouse-up and custom-menu
' events from all three charts, and changes of the fitting selector, are raised again as this
' control's own events, so the owner handles them in one place. Init must be called after
' construction and before the grid is used, because FormatGrid works through the wrapper passed to
' Init and hooks the row colouring onto the grid. Every event handler catches its own exceptions
' and shows them in a dialog on the parent form instead of letting them propagate.
Partial Friend Class ThermodynamicsUserControl

    Private _gridWrapper As Solrato.X100.SharedModules.Grid.GridDataBoundWrapper
    Private _calculationTemperature As Double


    'Global variables used when setting the appearance of the grid
    Private Const COL_FIRST As Integer = 0
    ''' <summary>
    ''' FormatGrid gives row 0 a height of 27 and every column a default width of 80.
    ''' </summary>
    Private Const HEIGHT_FIRST_HEADER As Integer = 27
    Private Const DEFAULT_COLUMN_WIDTH As Integer = 80
    ''' <summary>
    ''' SetBackgroundColourOfRow paints grid rows 6 and 12 gray as separators, so adding or moving
    ''' rows in the grid's data means updating these indices.
    ''' </summary>
    Private Const FIRST_ROW_SEPARATOR As Integer = 6
    Private Const SECOND_ROW_SEPARATOR As Integer = 12

    ''' <summary>
    ''' The combo box items, the result-mode label text and the comparison in the selection handler
    ''' all use these strings, so they stay consistent only while they are changed here.
    ''' </summary>
    Friend Const FITTING_LINEAR As String = "Linear"
    Friend Const FITTING_NON_LINEAR As String = "Non-linear"

#Region "Public event"
    Friend Event UpdateEvaluation()
    'Chart events are raised to inform the thermodynamics implememntation to handle the various events.
    Friend Event ChartMouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent)
    Friend Event ChartCustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent)
    Friend Event MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent)
    ''' <summary>
    ''' isLinear is True only when the selected item's text equals FITTING_LINEAR; any other
    ''' selection gives False.
    ''' </summary>
    Friend Event FittingChangedEvent(ByVal sender As Object, ByVal isLinear As Boolean)
#End Region

    Friend Property CalculationTemperature() As Double
        Get
            Return _calculationTemperature
        End Get
        Set(ByVal Value As Double)
            _calculationTemperature = Value
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
        InitializeComponent()
        ' Only the two items are added and no selection is made, so FittingChangedEvent is not
        ' raised until a selection is made.
        _vantHoffFittingFunctionComboBox.Items.AddRange(New Object() {FITTING_LINEAR, FITTING_NON_LINEAR})
        ' The label starts as Linear; nothing in this control changes it afterwards.
        _vantHoffFittingFunctionLabel.Text = FITTING_LINEAR
    End Sub
#End Region 'Constructors

#Region "Properties"
    Friend Property VantHoffChart() As AxBchartLib.AxBchart
        Get
            Return _vantHoffChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _vantHoffChart = Value
        End Set
    End Property
    Friend Property EyringAssociationChart() As AxBchartLib.AxBchart
        Get
            Return _eyringAssociationChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _eyringAssociationChart = Value
        End Set
    End Property
    Friend Property EyringDisChart() As AxBchartLib.AxBchart
        Get
            Return _eyringDisChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _eyringDisChart = Value
        End Set
    End Property
    Friend Property EyringDisRichTextBox() As System.Windows.Forms.RichTextBox
        Get
            Return _eyringDissociationRichTextBox
        End Get
        Set(ByVal Value As System.Windows.Forms.RichTextBox)
            _eyringDissociationRichTextBox = Value
        End Set
    End Property
    Friend Property EyringAssociationRichTextBox() As System.Windows.Forms.RichTextBox
        Get
            Return _eyringAssociationRichTextBox
        End Get
        Set(ByVal Value As System.Windows.Forms.RichTextBox)
            _eyringAssociationRichTextBox = Value
        End Set
    End Property
    Friend Property VantHoffRichTextBox() As System.Windows.Forms.RichTextBox
        Get
            Return _vantHoffRichTextBox
        End Get
        Set(ByVal Value As System.Windows.Forms.RichTextBox)
            _vantHoffRichTextBox = Value
        End Set
    End Property
    Friend Property ParameterGrid() As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
        Get
            Return _parameterGrid
        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid)
            _parameterGrid = Value
        End Set
    End Property
    Friend Property MessageEyringAssPlotLabel() As System.Windows.Forms.Label
        Get
            Return _messageEyringAssPlotLabel
        End Get
        Set(ByVal Value As System.Windows.Forms.Label)
            _messageEyringAssPlotLabel = Value
        End Set
    End Property
    Friend Property MessageEyringDissPlotLabel() As System.Windows.Forms.Label
        Get
            Return _messageEyringDissPlotLabel
        End Get
        Set(ByVal Value As System.Windows.Forms.Label)
            _messageEyringDissPlotLabel = Value
        End Set
    End Property
    Friend Property MessageVantHoffPlotLabel() As System.Windows.Forms.Label
        Get
            Return _messageVantHoffPloLabel
        End Get
        Set(ByVal Value As System.Windows.Forms.Label)
            _messageVantHoffPloLabel = Value
        End Set
    End Property
#End Region 'Properties

#Region "Init"
    ''' <summary>
    ''' Create and Edit show the combo box so the fitting can be chosen, and Result shows only the
    ''' label; any other mode leaves both controls as the designer set them.
    ''' </summary>
    Friend Sub Init(ByVal gridWrapper As Solrato.X100.SharedModules.Grid.GridDataBoundWrapper, ByVal evalMode As Integer)
        _gridWrapper = gridWrapper
        FormatGrid()
        FormatRichTextBoxes()
        Select Case evalMode
            Case Thermodynamics.EvaluationMode.Create, Thermodynamics.EvaluationMode.Edit
                FormatFittingFunctionControl(False)

            Case Thermodynamics.EvaluationMode.Result
                FormatFittingFunctionControl(True)
        End Select
    End Sub

    Private Sub FormatGrid()
        With _gridWrapper
            .RemoveYellowishColorToneInHeaders()
            .EnableAddNewRow(False)
            .SetBorderStyle(BorderStyle.FixedSingle)
            .SetBackgroundColour(Color.White)
            .DisableDragAndDrop()
            ' Column 0 is hidden.
            .HideColumn(COL_FIRST)
            .SetLeftButtonForSelection()
            .AllowResizeToFit(True)
            ' Row 0 gets the taller height.
            .SetRowHeight(HEIGHT_FIRST_HEADER, 0)
            .SetDefaultColumnWidth(DEFAULT_COLUMN_WIDTH)
            .SetGridDisabled(Nothing)
            .TurnOffSorting()
            .DisableDragAndDrop()
            .DisableDragColumns()
            .ColumnsResizePreventZeroSizeColumns = True
            .SetToCopyRowsAndHeaders()
            .EventShowContextMenu()
            .Grid.WantTabKey = False
        End With

        ' The handler is added on every call, so each further Init call adds another subscription
        ' to the same event.
        AddHandler _parameterGrid.PrepareViewStyleInfo, AddressOf SetBackgroundColourOfRow
    End Sub
    Private Sub FormatRichTextBoxes()
        _vantHoffRichTextBox.ReadOnly = True
        _eyringAssociationRichTextBox.ReadOnly = True
        _eyringDissociationRichTextBox.ReadOnly = True
    End Sub
    ''' <summary>
    ''' True shows the fixed label and hides the combo box; False does the opposite, so exactly one
    ''' of the two is visible.
    ''' </summary>
    Private Sub FormatFittingFunctionControl(ByVal resultMode As Boolean)
        _vantHoffFittingFunctionLabel.Visible = resultMode
        _vantHoffFittingFunctionComboBox.Visible = Not resultMode
    End Sub
#End Region 'Init

#Region "Event handlers"

    ''' <summary>
    ''' The chart that raised the event is passed on as sender, which is how the owner tells the
    ''' three charts apart.
    ''' </summary>
    Private Sub Chart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) _
    Handles _vantHoffChart.MouseMoveEvent, _eyringDisChart.MouseMoveEvent, _eyringAssociationChart.MouseMoveEvent
        Try
            RaiseEvent MouseMoveEvent(sender, e)
        Catch exception As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub
    Private Sub EvaluationChart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) _
    Handles _vantHoffChart.CustomMenu, _eyringDisChart.CustomMenu, _eyringAssociationChart.CustomMenu
        Try
            RaiseEvent ChartCustomMenu(sender, e)
        Catch exception As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try

    End Sub
    Private Sub EvaluationChart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) _
    Handles _vantHoffChart.MouseUpEvent, _eyringDisChart.MouseUpEvent, _eyringAssociationChart.MouseUpEvent
        Try
            RaiseEvent ChartMouseUpEvent(sender, e)
        Catch exception As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    Private Sub SetBackgroundColourOfRow(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridPrepareViewStyleInfoEventArgs)
        Try
            ' For example, row 6 or row 12 is drawn gray, while rows 5, 7 and 13 keep their normal
            ' style; only the drawn style changes, not the data.
            If e.RowIndex = FIRST_ROW_SEPARATOR Or e.RowIndex = SECOND_ROW_SEPARATOR Then
                e.Style.BackColor = Color.Gray
            End If
        Catch exception As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    Private Sub _fittingFunctionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _vantHoffFittingFunctionComboBox.SelectedIndexChanged
        Try
            ' If the selection is cleared, SelectedItem is Nothing and ToString throws, and the
            ' catch below shows that as a dialog instead of raising the event.
            If _vantHoffFittingFunctionComboBox.SelectedItem.ToString = FITTING_LINEAR Then
                RaiseEvent FittingChangedEvent(sender, True)
            Else
                RaiseEvent FittingChangedEvent(sender, False)
            End If
        Catch exception As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub

    ''' <summary>
    ''' Each resize resets the splitters to fixed proportions, so a position the user dragged is
    ''' lost on the next resize.
    ''' </summary>
    Private Sub ThermodynamicsUserControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Layout is suspended so the splitter changes are applied together rather than one
            ' relayout per assignment.
            Me.SuspendLayout()
            ' The Double results are converted to Integer by rounding: a width of 1000 gives a
            ' minimum of 200 on each side and a split position of 500.
            _verticalSplitter.MinExtra = Me.Width / 5
            _verticalSplitter.MinSize = Me.Width / 5
            _verticalSplitter.SplitPosition = Me.Width / 2
            ' A height of 600 likewise gives minimums of 120 and a split position of 300 for the
            ' left column.
            _leftHorisontalSplitter.MinExtra = Me.Height / 5
            _leftHorisontalSplitter.MinSize = Me.Height / 5
            _leftHorisontalSplitter.SplitPosition = Me.Height / 2
            ' The right column copies the left splitter's values so both columns' upper and lower
            ' panes line up.
            _rightHorisontalSplitter.MinExtra = _leftHorisontalSplitter.MinExtra
            _rightHorisontalSplitter.MinSize = _leftHorisontalSplitter.MinSize
            _rightHorisontalSplitter.SplitPosition = _leftHorisontalSplitter.SplitPosition
            Me.ResumeLayout()
        Catch exception As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try

    End Sub

    Private Sub _parameterGrid_DrawCellDisplayText(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellDisplayTextEventArgs) _
    Handles _parameterGrid.DrawCellDisplayText
        Try
            ' The comparison ignores case, so "nan" and "NAN" also show as N/A; only the displayed
            ' text changes, not the cell value.
            If String.Compare(e.DisplayText, "NaN", True) = 0 Then
                'Change to N/A when cells contain the value NaN
                e.DisplayText = "N/A"
            End If
        Catch exception As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), exception)
        End Try
    End Sub
#End Region 'Event handlers
End Class
