' Hosts three ActiveX charts for ka, kd and KD beside a Syncfusion data-bound parameter grid,
' arranged by one vertical and two horizontal splitters. Init must be called after construction:
' it stores the grid wrapper, has FormatGrid style the grid through it, and adds the six read-only
' bound columns. Mouse-move, mouse-up and custom-menu events from all three charts are re-raised
' as this control's own events, so a host subscribes once instead of per chart. Every resize
' recomputes the splitter limits and positions from the control's current size.
Imports Solrato.S200.SharedModules.Grid

Friend Class OverViewUserControl
    Inherits System.Windows.Forms.UserControl

#Region "Private constants"

    ''' <summary>
    ''' Index of the grid column that FormatGrid hides.
    ''' </summary>
    Private Const COL_FIRST As Integer = 0
    ''' <summary>
    ''' Passed with row index 0 to SetRowHeight, giving that row a height of 27.
    ''' </summary>
    Private Const HEIGHT_FIRST_HEADER As Integer = 27
    Private Const DEFAULT_COLUMN_WIDTH As Integer = 80
    Private Const FIRST_ROW_SEPARATOR As Integer = 5
    Private Const SECOND_ROW_SEPARATOR As Integer = 11

#End Region

#Region "Fields"
    'Used for extra format of the grid
    Private _gridWrapper As GridDataBoundWrapper

#End Region

#Region "Properties"
    Friend Property KaChart() As AxBchartLib.AxBchart
        Get
            Return _kaChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _kaChart = Value
        End Set
    End Property

    Friend Property KdChart() As AxBchartLib.AxBchart
        Get
            Return _kdChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _kdChart = Value
        End Set
    End Property

    Friend Property KbigDChart() As AxBchartLib.AxBchart
        Get
            Return _kBigDChart
        End Get
        Set(ByVal Value As AxBchartLib.AxBchart)
            _kBigDChart = Value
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

    Friend ReadOnly Property VerticalSplitter() As Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Get
            Return _verticalSplitter
        End Get
    End Property

    Friend ReadOnly Property LeftHorisontalSplitter() As Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Get
            Return _leftHorisontalSplitter
        End Get
    End Property

    Friend ReadOnly Property RightHorisontalSplitter() As Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Get
            Return _rightHorisontalSplitter
        End Get
    End Property

    ''' <summary>
    ''' Returns the same grid instance as ParameterGrid, but without a setter.
    ''' </summary>
    Friend ReadOnly Property Grid() As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
        Get
            Return _parameterGrid
        End Get
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Safe to call more than once: FormatGrid reapplies its formatting on every call, while the
    ''' columns are added only the first time.
    ''' </summary>
    Friend Sub Init( _
        ByVal gridWrapper As GridDataBoundWrapper, _
        ByVal evalMode As Integer)

        'Keep reference to gridwrapper
        _gridWrapper = gridWrapper
        FormatGrid()

        ' Only the "Evaluation" mapping is checked, and it stands for all six columns because they
        ' are always added together; this stops a repeated Init from duplicating them.
        If Not _parameterGrid.GridBoundColumns.Contains("Evaluation") Then
            Dim colEvaluation As New Syncfusion.Windows.Forms.Grid.GridBoundColumn
            colEvaluation.HeaderText = "Evaluation"
            colEvaluation.MappingName = "Evaluation"
            colEvaluation.ReadOnly = True

            Dim colTemperature As New Syncfusion.Windows.Forms.Grid.GridBoundColumn
            colTemperature.HeaderText = "Temperature (°C)"
            colTemperature.MappingName = "Temperature"
            colTemperature.ReadOnly = True

            Dim colDescription As New Syncfusion.Windows.Forms.Grid.GridBoundColumn
            colDescription.HeaderText = "Description"
            colDescription.MappingName = "Description"
            colDescription.ReadOnly = True

            Dim colka As New Syncfusion.Windows.Forms.Grid.GridBoundColumn
            colka.HeaderText = "ka (1/Ms)"
            colka.MappingName = "ka"
            colka.ReadOnly = True
            ' The Double value type and the "0.000E+0" format show numbers in scientific notation
            ' with three decimals, so 0.00012 displays as 1.200E-4; the same setup is used for kd
            ' and KD.
            colka.StyleInfo.CellValueType = GetType(Double)
            colka.StyleInfo.Format = "0.000E+0"

            Dim colkd As New Syncfusion.Windows.Forms.Grid.GridBoundColumn
            colkd.HeaderText = "kd (1/s)"
            colkd.MappingName = "kd"
            colkd.ReadOnly = True
            colkd.StyleInfo.CellValueType = GetType(Double)
            colkd.StyleInfo.Format = "0.000E+0"

            Dim colBigD As New Syncfusion.Windows.Forms.Grid.GridBoundColumn
            colBigD.HeaderText = "KD(M)"
            colBigD.MappingName = "KD"
            colBigD.ReadOnly = True
            colBigD.StyleInfo.CellValueType = GetType(Double)
            colBigD.StyleInfo.Format = "0.000E+0"

            ' The order of these Add calls sets the left-to-right column order in the grid.
            With _parameterGrid
                .GridBoundColumns.Add(colEvaluation)
                .GridBoundColumns.Add(colTemperature)
                .GridBoundColumns.Add(colDescription)
                .GridBoundColumns.Add(colka)
                .GridBoundColumns.Add(colkd)
                .GridBoundColumns.Add(colBigD)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Generic routine to format the grid with current Wrapper. Method could be moved to 
    ''' descandant class UserControl base but wrapper is defined here
    ''' </summary>
    Private Sub FormatGrid()

        ' Every step goes through the wrapper, so the wrapper's grid is the one that gets
        ' formatted.
        With _gridWrapper
            .RemoveYellowishColorToneInHeaders()
            .EnableAddNewRow(False)

            .SetBorderStyle(System.Windows.Forms.BorderStyle.FixedSingle)
            .SetBackgroundColour(System.Drawing.Color.White)
            .DisableDragAndDrop()

            .HideColumn(COL_FIRST)

            .SetLeftButtonForSelection()
            .AllowResizeToFit(True)

            ' Row 0 gets the HEIGHT_FIRST_HEADER height, and all other columns fall back to
            ' DEFAULT_COLUMN_WIDTH.
            .SetRowHeight(HEIGHT_FIRST_HEADER, 0)
            .SetDefaultColumnWidth(DEFAULT_COLUMN_WIDTH)

            .SetSortBehavior(Syncfusion.Windows.Forms.Grid.GridSortBehavior.SingleClick)

            .SetGridDisabled(Nothing)
            .SetToCopyRowsAndHeaders()
            .DisableDragAndDrop()
            .DisableDragColumns()
            ' Stops the user from dragging a column down to zero width, which would make it
            ' impossible to grab and widen again.
            .ColumnsResizePreventZeroSizeColumns = True

            .EventShowContextMenu()

            ' With WantTabKey off, pressing Tab moves focus out of the grid to the next control
            ' instead of moving between cells.
            .Grid.WantTabKey = False
        End With
    End Sub

    ''' <summary>
    ''' Serves all three charts; sender is the chart that raised the event, so subscribers can tell
    ''' them apart.
    ''' </summary>
    Private Sub _eyringAssociationChart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _kaChart.MouseMoveEvent, _kBigDChart.MouseMoveEvent, _kdChart.MouseMoveEvent
        RaiseEvent MouseMoveEvent(sender, e)
    End Sub

    ''' <summary>
    ''' Forwards the custom-menu request from any of the three charts, keeping the originating chart
    ''' as sender.
    ''' </summary>
    Private Sub EvaluationChart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _kaChart.CustomMenu, _kBigDChart.CustomMenu, _kdChart.CustomMenu
        RaiseEvent ChartCustomMenu(sender, e)
    End Sub

    ''' <summary>
    ''' Forwards mouse-up from any chart unchanged, so the host's handling is the same for all
    ''' three.
    ''' </summary>
    Private Sub EvaluationChart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _kaChart.MouseUpEvent, _kBigDChart.MouseUpEvent, _kdChart.MouseUpEvent
        RaiseEvent ChartMouseUpEvent(sender, e)
    End Sub

    ''' <summary>
    ''' Each resize recenters the splits, so any split position the user dragged is lost.
    ''' </summary>
    Private Sub OverViewUserControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Suspending layout batches the nine splitter property changes into a single layout pass.
        Me.SuspendLayout()

        'Reset all splitpositions
        Me._verticalSplitter.MinExtra = CInt(Me.Width / 5)
        Me._verticalSplitter.MinSize = CInt(Me.Width / 5)
        Me._verticalSplitter.SplitPosition = CInt(Me.Width / 2)

        ' The same rule applies to height: a height of 600 gives 120, 120 and 300.
        Me._leftHorisontalSplitter.MinExtra = CInt(Me.Height / 5)
        Me._leftHorisontalSplitter.MinSize = CInt(Me.Height / 5)
        Me._leftHorisontalSplitter.SplitPosition = CInt(Me.Height / 2)

        ' Copying the left splitter's values keeps the two horizontal splits level on both sides.
        Me._rightHorisontalSplitter.MinExtra = Me._leftHorisontalSplitter.MinExtra
        Me._rightHorisontalSplitter.MinSize = Me._leftHorisontalSplitter.MinSize
        Me._rightHorisontalSplitter.SplitPosition = Me._leftHorisontalSplitter.SplitPosition

        Me.ResumeLayout()
    End Sub

#Region "Events"
    Friend Event UpdateEvaluation()
    ''' <summary>
    ''' Raised by EvaluationChart_MouseUpEvent with the chart's own arguments.
    ''' </summary>
    Friend Event ChartMouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent)
    ''' <summary>
    ''' Raised by EvaluationChart_CustomMenu for any of the three charts.
    ''' </summary>
    Friend Event ChartCustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent)
    Friend Event SetStatusOfFinishButton(ByVal hasValue As Boolean)
    ''' <summary>
    ''' Raised by _eyringAssociationChart_MouseMoveEvent for all three charts, not only the
    ''' association chart.
    ''' </summary>
    Friend Event MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent)
#End Region

End Class
