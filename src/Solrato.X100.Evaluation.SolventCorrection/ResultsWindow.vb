' Shows the results of a solvent correction in an MDI child window: a grid of correction curves, a
' chart of those curves and, when some sensorgrams fall outside range, a second tab listing them.
' The constructor lets the SolventCorrection instance set up both grids and the chart, and
' UpdateResults fills them and rearranges the layout. UpdateChart fills two hashtables that map
' chart curve and cursor IDs, and the chart mouse-move handler reads them to choose tooltips, so
' tooltips work only after UpdateResults has run. Print turns the chart into a metafile and copies
' the rows of both grids into report table rows.
Imports Solrato.Data.DataConnectionManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.SensorgramCommon
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.SharedModules.Splitter
Imports Microsoft.Win32

Imports System.IO
Imports System.Resources
Imports System.Drawing.Imaging

Imports BchartLib
Imports AxBchartLib

''' -----------------------------------------------------------------------------
''' Project	 : SolventCorrection
''' Class	 : ResultsWindow
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Shows results of solvent correction.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Friend Class ResultsWindow
    Inherits MDIChildBaseForm

#Region " Constructors/destructor and declarations "

    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Friend Sub New(ByVal solventCorrectionInstance As SolventCorrection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The GotFocus handler is attached with AddHandler, so only windows built through this
        ' constructor have it.
        AddHandler _chart.GotFocus, AddressOf _bChart_GotFocus

        ' This must be assigned first, because every following setup call goes through it.
        _solventCorrection = solventCorrectionInstance
        Icon = _solventCorrection.Icon
        Me.Text = _solventCorrection.Name
        ' Both wrappers get Nothing as their second argument, and SolventCorrection then sets up
        ' their columns for the Results mode.
        _curvesGridWrapper = New Solrato.X100.SharedModules.Grid.GridWrapper(_curvesGrid, Nothing)
        _solventCorrection.InitGrid(_curvesGridWrapper, WindowMode.Results)
        _outsideGridWrapper = New Solrato.X100.SharedModules.Grid.GridWrapper(_outsideGrid, Nothing)
        _solventCorrection.InitSensorgramsOutsideRangeGrid(_outsideGridWrapper)
        _solventCorrection.InitChart(_chart, WindowMode.Results)
        ' Both maps start empty and are filled only by UpdateChart inside UpdateResults.
        _chartCurveMapping = New Hashtable()
        _chartCursorMapping = New Hashtable()
        _leftMouseButtonDown = False
        _toolTip = New ToolTip()
        Me.Size = New Size(800, 600)
    End Sub

#End Region

#Region " Public methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Updates window with curves and data.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub UpdateResults()
        ' Layout is suspended while _curvesPanel moves between the form and the first tab page, so
        ' the docking is applied once at ResumeLayout.
        Me.SuspendLayout()
        _curvesPanel.Dock = DockStyle.Fill
        _tabControl.Dock = DockStyle.Fill
        ' With out-of-range sensorgrams, the panel is hosted in the first tab so the second tab
        ' can be reached; without them, the tab control is hidden and the panel sits directly on
        ' the form. Removing a control that is not in the collection does nothing, so repeated
        ' calls in either state are harmless.
        If _solventCorrection.SensorgramsOutsideRange Then
            _tabControl.Visible = True
            Me.Controls.Remove(_curvesPanel)
            _tabControl.TabPages(0).Controls.Add(_curvesPanel)
        Else
            _tabControl.Visible = False
            _tabControl.TabPages(0).Controls.Remove(_curvesPanel)
            Me.Controls.Add(_curvesPanel)
        End If
        Me.ResumeLayout()
        _solventCorrection.FillGrid(_curvesGridWrapper)
        ' The two mapping hashtables are passed in here so the chart can record which curve and
        ' cursor IDs it created, for use by the tooltip lookup.
        _solventCorrection.UpdateChart(_chart, _solventCorrection.SolventCorrectionCurves(), True, _chartCurveMapping, _chartCursorMapping, False)
        If _solventCorrection.SensorgramsOutsideRange Then
            _solventCorrection.UpdateSensorgramsOutsideRangeGrid(_outsideGridWrapper)
        Else
            ' Clearing the rows keeps out-of-date entries from being shown or printed after the
            ' condition goes away.
            _outsideGrid.RowCount = 0
        End If
        ' The grid is sized to the sum of its column widths, plus 2, plus the vertical scroll bar,
        ' so all columns fit when the bar appears; for example, columns of 50, 70 and 80 with a
        ' 17-pixel bar give 200 + 2 + 17 = 219.
        _curvesGrid.Width = _curvesGrid.ColWidths.GetTotal(1, _curvesGrid.ColCount) + 2 + SystemInformation.VerticalScrollBarWidth
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Shows window.
    ''' </summary>
    ''' <param name="MDIParent">Potential parent window.</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Sub Show(ByVal MDIParent As System.Windows.Forms.Form)
        ' MdiParent is set before Show so the window opens as a child of the given form.
        Me.MdiParent = MDIParent
        Me.Show()
        Me.Focus()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Closes window.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Sub Close()
        ' The reference to the SolventCorrection is dropped before the base close runs.
        _solventCorrection = Nothing
        MyBase.Close()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handles the print preparation.
    ''' </summary>
    ''' <param name="e">Information used when preparing a report section.</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------		
    Friend Sub Print(ByVal e As PrepareReportSectionEventArgs)
        ' The reference device context is needed only to create the metafile and is disposed right
        ' after.
        Dim refDC As ReferenceDC = e.GetReferenceDC

        ' The chart is drawn into an in-memory enhanced metafile, sized by the report variable
        ' "Chart"; note that height is passed before width.
        Dim hMetafile As Integer = BChart5.cChartCreateMemEMF(_chart.lChart, refDC.DC, e.GetVariableProperty("Chart", VariableProperties.Height), e.GetVariableProperty("Chart", VariableProperties.Width))
        refDC.Dispose()
        ' With deleteEmf set to True, the Metafile owns the returned handle and releases it when
        ' it is disposed.
        e.Variables.SetVariable("Chart", New Metafile(New IntPtr(hMetafile), True))

        ' Fill report
        Dim tableRowItem As TableRowItem
        ' Grid rows start at 1, and each one becomes a report row tagged
        ' "SolventCorrectionCurves"; Included is "Yes" only when the check cell equals
        ' GRID_CHECKED.
        With _curvesGrid
            For row As Integer = 1 To .RowCount
                tableRowItem = e.TableRows.AddTableRow()
                tableRowItem.SetColumnVariable("CurvesGrid.TableName", "SolventCorrectionCurves")
                If Convert.ToString(.Item(row, COL_CHECK).CellValue) = GRID_CHECKED Then
                    tableRowItem.SetColumnVariable("CurvesGrid.Included", "Yes")
                Else
                    tableRowItem.SetColumnVariable("CurvesGrid.Included", "No")
                End If
                ' When the file column is hidden, an empty value is written so the report column
                ' still exists.
                If .Cols.Hidden(COL_FILE) Then
                    tableRowItem.SetColumnVariable("CurvesGrid.File", "")
                Else
                    tableRowItem.SetColumnVariable("CurvesGrid.File", .Item(row, COL_FILE).Text)
                End If
                tableRowItem.SetColumnVariable("CurvesGrid.Cycle", .Item(row, COL_CYCLE).Text)
                tableRowItem.SetColumnVariable("CurvesGrid.Curve", .Item(row, COL_CURVE).Text)
                ' FormattedText is used so the report shows Chi2 and Y0 as formatted in the grid,
                ' not as raw values.
                tableRowItem.SetColumnVariable("CurvesGrid.Chi2", .Item(row, COL_CHI2).FormattedText)
                tableRowItem.SetColumnVariable("CurvesGrid.Y0", .Item(row, COL_Y0).FormattedText)
            Next
        End With
        ' A blank row separates the two tables, and then each out-of-range row is added with only
        ' File, Cycle and Curve set.
        If _solventCorrection.SensorgramsOutsideRange Then
            tableRowItem = e.TableRows.AddTableRow()
            tableRowItem.SetColumnVariable("CurvesGrid.TableName", "")
            tableRowItem.SetColumnVariable("CurvesGrid.Included", "")
            tableRowItem.SetColumnVariable("CurvesGrid.Cycle", "")
            tableRowItem.SetColumnVariable("CurvesGrid.Curve", "")
            tableRowItem.SetColumnVariable("CurvesGrid.Chi2", "")
            tableRowItem.SetColumnVariable("CurvesGrid.Y0", "")
            With _outsideGrid
                For row As Integer = 1 To .RowCount
                    tableRowItem = e.TableRows.AddTableRow()
                    tableRowItem.SetColumnVariable("CurvesGrid.TableName", "SensorgramsOutsideRange")
                    ' Columns 2, 3 and 4 are the ones SensorgramOutsideRangeItem.DisplayInGrid
                    ' fills with file index, cycle number and curve name.
                    If .Cols.Hidden(2) Then
                        tableRowItem.SetColumnVariable("CurvesGrid.File", "")
                    Else
                        tableRowItem.SetColumnVariable("CurvesGrid.File", .Item(row, 2).Text)
                    End If
                    tableRowItem.SetColumnVariable("CurvesGrid.Cycle", .Item(row, 3).Text)
                    tableRowItem.SetColumnVariable("CurvesGrid.Curve", .Item(row, 4).Text)
                Next
            End With
        End If

    End Sub

#End Region

#Region " Properties "

    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _solventCorrection.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _solventCorrection.ClassDisplayName
        End Get
    End Property

#End Region

#Region " Private methods "

    Private Sub _chart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
        Try
            ' The flag is set only for button 1; any other button clears it, and the mouse-move
            ' handler skips tooltips while it is set.
            If e.button = 1 Then _leftMouseButtonDown = True Else _leftMouseButtonDown = False
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The tooltip source is tried in order: a data point under the mouse, then a curve, then a
    ''' cursor; otherwise the tooltip is cleared.
    ''' </summary>
    Private Sub _chart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _chart.MouseMoveEvent

        Dim pointItem As IbcPointItem = Nothing
        Try
            If _leftMouseButtonDown Then Exit Sub
            ' cPt2Point fills pointItem by reference when a point is hit and leaves it Nothing
            ' otherwise.
            BChart5.cPt2Point(_chart.lChart, e.x, e.y, pointItem)

            ' These statics keep their values across calls, and starting at MinValue makes the
            ' first move always count. Each branch resets the tooltip only when the position has
            ' changed.
            Static lastX As Integer = Integer.MinValue
            Static lastY As Integer = Integer.MinValue

            Dim itemPoint As Integer
            Dim itemCurve As Integer
            Dim curveIndex As Integer
            Dim itemCrv As Integer
            Dim itemCursor As Integer
            Dim curveItemHelper As SolventCorrectionCurveItem

            If Not pointItem Is Nothing Then
                itemPoint = pointItem.ItemData
                ' The point's Tag holds the curve index as text, and ItemData holds the point
                ' index passed to PointToolTip; a non-numeric Tag throws and goes to the error
                ' dialog.
                curveIndex = Integer.Parse(pointItem.Tag)
                curveItemHelper = _solventCorrection.GetSolventCorrectionCurve(curveIndex)
                If lastX <> e.x OrElse lastY <> e.y Then
                    _toolTip.SetToolTip(_chart, curveItemHelper.PointToolTip(itemPoint))
                    lastX = e.x
                    lastY = e.y
                End If
            Else
                ' A result above zero is a chart curve ID, which _chartCurveMapping turns into a
                ' SolventCorrection curve index.
                itemCrv = BChart5.cPt2Crv(_chart.lChart, e.x, e.y, itemCurve)
                If itemCrv > 0 Then
                    curveIndex = _chartCurveMapping(itemCrv)
                    curveItemHelper = _solventCorrection.GetSolventCorrectionCurve(curveIndex)
                    If lastX <> e.x OrElse lastY <> e.y Then
                        _toolTip.SetToolTip(_chart, curveItemHelper.ToolTip())
                        lastX = e.x
                        lastY = e.y
                    End If
                Else
                    itemCursor = BChart5.cPt2Cursor(_chart.lChart, e.x, e.y)
                    If itemCursor > 0 Then
                        If lastX <> e.x OrElse lastY <> e.y Then
                            ' The cursor map stores the tooltip text itself, not an index.
                            _toolTip.SetToolTip(_chart, _chartCursorMapping(itemCursor))
                            lastX = e.x
                            lastY = e.y
                        End If
                    Else
                        If lastX <> e.x OrElse lastY <> e.y Then
                            _toolTip.SetToolTip(_chart, "")
                            lastX = e.x
                            lastY = e.y
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _chart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _chart.MouseUpEvent
        Try
            ' Any button release clears the flag, so tooltips start again after a drag.
            _leftMouseButtonDown = False
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _tabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tabControl.SelectedIndexChanged
        ' The help topic follows the selected tab.
        SolventCorrection.ShowHelpTopic(Me, GetHelpTopic, False)
    End Sub

    ''' <summary>
    ''' Returns Nothing when neither known tab is selected, or after an exception has been shown.
    ''' </summary>
    Private Function GetHelpTopic() As String
        Try
            If _tabControl.SelectedTab Is _curvesTabPage Then
                Return Global.Solrato.X100.Evaluation.SolventCorrection.HelpTopic.ResultsCurves
            ElseIf _tabControl.SelectedTab Is _outsideTabPage Then
                Return Global.Solrato.X100.Evaluation.SolventCorrection.HelpTopic.ResultsOutsideRange
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Function

#End Region

#Region "TopicHandling"
    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            ' The topic chosen for the current tab is converted to its string form.
            Return SolventCorrection.HelpTopicToString(GetHelpTopic)
        End Get
    End Property
#End Region

#Region " Member variables "

    Private _solventCorrection As SolventCorrection
    Private _curvesGridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper
    Private _outsideGridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper
    ''' <summary>
    ''' Maps a chart curve ID to an index accepted by GetSolventCorrectionCurve.
    ''' </summary>
    Private _chartCurveMapping As Hashtable
    ''' <summary>
    ''' Maps a chart cursor ID to its tooltip text.
    ''' </summary>
    Private _chartCursorMapping As Hashtable
    ''' <summary>
    ''' Shared by the three mouse handlers: set on button-1 down, cleared on up, and read on move.
    ''' </summary>
    Private _leftMouseButtonDown As Boolean
    Private _toolTip As ToolTip

#End Region

End Class
