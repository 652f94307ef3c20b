' A user control that hosts a tab control with parameter, report, residuals-chart, QC-result and
' optional export-data pages. After construction, Init must be called to wrap the three grids and
' give each a copy/paste context menu through the shared InitGrid; until then the wrappers and
' menus are Nothing. The tab setters insert or remove pages at fixed indexes, so the order of
' shown pages depends on which others are present. The event handlers block each grid's own
' clipboard paste and Delete key, attach the context menu on right-click, and forward the
' residuals chart's zoom as this control's Zoom event, showing any exception in a dialog instead
' of letting it propagate.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid

Public Class ResultAndParametersControl
    Inherits System.Windows.Forms.UserControl

#Region "fields"

    ''' <summary>
    ''' One menu per grid, built in Init and attached to its grid only on the first right-click in
    ''' Grid_MouseDown.
    ''' </summary>
    Private _parametersGridContextMenu As ContextMenu
    Private _reportGridContextMenu As ContextMenu
    Private _exportDataGridContextMenu As ContextMenu

    Private _parametersGridWrapper As GridWrapper
    Private _reportGridWrapper As GridWrapper
    Private _exportDataGridWrapper As GridWrapper
#End Region

#Region "ctor"

    ''' <summary>
    ''' The export page is removed right after the designer adds it, so a new control shows it only
    ''' once ShowExportDataTab(True) is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' BI19932: By default, don't show "Data for Export"
        ShowExportDataTab(False)
    End Sub

#End Region

#Region "events"

    ''' <summary>
    ''' Carries the residuals chart's zoom state to the owner; raised only from chart_Zoom.
    ''' </summary>
    Friend Delegate Sub ZoomEventHandler(ByVal sender As KinChartControl, ByVal zoom As Boolean)
    Friend Event Zoom As ZoomEventHandler

#End Region

#Region "properties"

    Public Property SelectedIndex() As Integer
        Get
            Return _tabControl.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            _tabControl.SelectedIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Adding the page twice is avoided by the Contains check, so repeated True or False
    ''' assignments are harmless.
    ''' </summary>
    Friend WriteOnly Property ShowResidualsTab() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                If Not (_tabControl.TabPages.Contains(_residualsTabPage)) Then
                    ' SuspendLayout and ResumeLayout bracket the change so the tab control lays
                    ' out once rather than during the insert.
                    _tabControl.SuspendLayout()
                    ' The QC page sits at index 0 when present, so residuals goes one slot
                    ' further: index 2 with QC shown, index 1 without it.
                    If _tabControl.TabPages.Contains(_qcTabPage) Then
                        _tabControl.TabPages.Insert(2, _residualsTabPage)
                    Else
                        _tabControl.TabPages.Insert(1, _residualsTabPage)
                    End If
                    _tabControl.ResumeLayout()
                End If
            Else
                If _tabControl.TabPages.Contains(_residualsTabPage) Then
                    _tabControl.SuspendLayout()
                    _tabControl.TabPages.Remove(_residualsTabPage)
                    _tabControl.ResumeLayout()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ResidualsChart() As KinChartControl
        Get
            Return _residualsChart
        End Get
    End Property

    Friend ReadOnly Property ParametersGrid() As GridControl
        Get
            Return _parametersGrid
        End Get
    End Property

    Friend ReadOnly Property ReportGrid() As GridControl
        Get
            Return _reportGrid
        End Get
    End Property

    Friend ReadOnly Property ParametersGridWrapper() As GridWrapper
        Get
            Return _parametersGridWrapper
        End Get
    End Property

    Friend ReadOnly Property ReportGridWrapper() As GridWrapper
        Get
            Return _reportGridWrapper
        End Get
    End Property

    Friend ReadOnly Property ExportDataGrid() As GridControl
        Get
            Return _exportDataGrid
        End Get
    End Property

    Friend ReadOnly Property ExportDataGridWrapper() As GridWrapper
        Get
            Return _exportDataGridWrapper
        End Get
    End Property

    ''' <summary>
    ''' Default indexer, so control(i) returns the QC result control i; only 0 through 4 are valid,
    ''' and any other index throws ArgumentException.
    ''' </summary>
    Default Public ReadOnly Property QCResultControl(ByVal index As Integer) As QCResultControl
        Get
            Select Case index
                Case 0
                    Return _qcResultControl0
                Case 1
                    Return _qcResultControl1
                Case 2
                    Return _qcResultControl2
                Case 3
                    Return _qcResultControl3
                Case 4
                    Return _qcResultControl4
                Case Else
                    Throw New ArgumentException("Invalid index.")
            End Select
        End Get
    End Property

    Public WriteOnly Property ShowQCTabPage() As Boolean
        Set(ByVal value As Boolean)

            ' The global ShowQualityControl flag can veto showing the page; when it is False,
            ' setting True still removes the page.
            value = (value And EvaluationManagement.EvaluationManager.ShowQualityControl)
            If value Then
                If Not (_tabControl.TabPages.Contains(_qcTabPage)) Then
                    _tabControl.SuspendLayout()
                    ' Inserted at index 0 so the QC page comes first whenever it is shown.
                    _tabControl.TabPages.Insert(0, _qcTabPage)
                    _tabControl.ResumeLayout()
                End If
            Else
                If _tabControl.TabPages.Contains(_qcTabPage) Then
                    _tabControl.SuspendLayout()
                    _tabControl.TabPages.Remove(_qcTabPage)
                    _tabControl.ResumeLayout()
                End If
            End If
        End Set
    End Property

#End Region

#Region "methods"

    Friend Sub ClearResidualsChart()
        _residualsChart.Clear()
    End Sub

    ''' <summary>
    ''' Must run before the wrapper properties or the right-click menus are used, since they stay
    ''' Nothing until here.
    ''' </summary>
    Public Sub Init()
        _parametersGridWrapper = New GridWrapper(Me.ParametersGrid, Nothing)
        _parametersGridContextMenu = New ContextMenu
        InitGrid(_parametersGridWrapper, _parametersGridContextMenu)

        _reportGridWrapper = New GridWrapper(ReportGrid, Nothing)
        _reportGridContextMenu = New ContextMenu
        InitGrid(_reportGridWrapper, _reportGridContextMenu)

        _exportDataGridWrapper = New GridWrapper(ExportDataGrid, Nothing)
        _exportDataGridContextMenu = New ContextMenu
        InitGrid(_exportDataGridWrapper, _exportDataGridContextMenu)

    End Sub

    ''' <summary>
    ''' Adds the export page at the end of the current tabs; the Contains checks make repeated calls
    ''' no-ops.
    ''' </summary>
    Public Sub ShowExportDataTab(ByVal show As Boolean)
        If show Then
            If Not (_tabControl.TabPages.Contains(_exportDataPage)) Then
                _tabControl.SuspendLayout()
                _tabControl.TabPages.Add(_exportDataPage)
                _tabControl.ResumeLayout()
            End If
        Else
            If _tabControl.TabPages.Contains(_exportDataPage) Then
                _tabControl.SuspendLayout()
                _tabControl.TabPages.Remove(_exportDataPage)
                _tabControl.ResumeLayout()
            End If
        End If
    End Sub

#End Region

#Region "helper methods"

    ''' <summary>
    ''' Applies the same look, read-only behaviour and copy/paste menu to each grid; BeginUpdate and
    ''' EndUpdate hold off painting until every setting is applied.
    ''' </summary>
    Private Shared Sub InitGrid(ByVal gridWrapper As GridWrapper, ByVal gridContextMenu As ContextMenu)
        With gridWrapper.Grid
            .BeginUpdate()
            .BorderStyle = BorderStyle.FixedSingle
            ' Columns start 50 pixels wide unless a caller sets widths later.
            .DefaultColWidth = 50

            .TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right

            .DefaultGridBorderStyle = GridBorderStyle.Solid
            .Model.Properties.BackgroundColor = Color.White

            gridWrapper.RemoveYellowishColorToneInHeaders()

            ' Set option for vertical and horizontal scrollbar
            .HorizontalThumbTrack = True
            .VerticalThumbTrack = True

            ' Disable in-place editing
            .ActivateCurrentCellBehavior = GridCellActivateAction.None

            ' Deactivate mouse over effect
            .ControllerOptions = .ControllerOptions And Not GridControllerOptions.MouseOver

            ' User can enter Tabs
            .WantTabKey = True

            ' No Undo/Redo
            .CommandStack.Enabled = False

            ' Always draw current cell border
            ' BI 7179: The current cell border is significant when a stroke is drawn
            .ShowCurrentCellBorderBehavior = GridShowCurrentCellBorder.AlwaysVisible

            ' Text and style flags are added to the existing clipboard flags, not replacing them,
            ' so copied cells carry their formatting as well as their values.
            .Model.CutPaste.ClipboardFlags = .Model.CutPaste.ClipboardFlags Or _
                                             GridDragDropFlags.Text Or _
                                             GridDragDropFlags.Styles

            .Model.TableStyle.Enabled = False


            ' Don't allow columns to be selected with the mouse
            .SelectCellsMouseButtonsMask = MouseButtons.Left

            ' The menu is filled here but only assigned to the grid in Grid_MouseDown.
            gridWrapper.AddCopyPasteMenu(gridContextMenu, True, False, False, False, True)

            ' Resume layout
            .EndUpdate()
            ' Refresh repaints once with every setting above in force.
            .Refresh()

        End With
    End Sub

#End Region

#Region "event handlers"

    ''' <summary>
    ''' Marking the event handled with Result False refuses the grid's built-in paste on all three
    ''' grids.
    ''' </summary>
    Private Sub Grid_ClipboardCanPaste(ByVal sender As Object, ByVal e As GridCutPasteEventArgs) _
        Handles _parametersGrid.ClipboardCanPaste, _reportGrid.ClipboardCanPaste, _exportDataGrid.ClipboardCanPaste
        Try
            ' Disable grid internal clipboard pasting
            e.Handled = True
            e.Result = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Left and middle clicks return at once; a right-click assigns the matching menu. Before Init
    ''' has run, the menu field is still Nothing, so Nothing is assigned.
    ''' </summary>
    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles _parametersGrid.MouseDown, _reportGrid.MouseDown, _exportDataGrid.MouseDown
        Try
            If e.Button <> MouseButtons.Right Then
                Exit Sub
            End If

            If sender Is Me._parametersGrid Then
                Me._parametersGrid.ContextMenu = Me._parametersGridContextMenu
            End If
            If sender Is Me._reportGrid Then
                Me._reportGrid.ContextMenu = Me._reportGridContextMenu
            End If
            If sender Is Me._exportDataGrid Then
                Me._exportDataGrid.ContextMenu = Me._exportDataGridContextMenu
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Zoom is forwarded only while the tab control has at least three pages; with, for example,
    ''' just two pages shown, the event is dropped.
    ''' </summary>
    Private Sub chart_Zoom(ByVal sender As KinChartControl, ByVal zoom As Boolean) Handles _residualsChart.Zoom
        Try
            ' An exception was raised by the event handler
            'because .TabPages(3) does not exist, then
            'don't proceed if the chart is not visible, for Export Data page
            If _tabControl.TabPages.Count < 3 Then Exit Sub

            ' Listeners receive the original chart as sender, not this control.
            RaiseEvent Zoom(sender, zoom)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles _parametersGrid.KeyDown, _reportGrid.KeyDown, _exportDataGrid.KeyDown
        Try
            ' Marking Delete handled stops the grid from clearing the selected cells, keeping the
            ' grids read-only from the keyboard.
            If e.KeyCode = Keys.Delete Then
                e.Handled = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

#End Region

End Class
