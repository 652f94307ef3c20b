' FitControl holds a fit chart and a residuals chart above a tab control, with a splitter between
' them. The tab control has pages for a report grid and a parameters grid, plus an optional
' residuals page and an optional QC page that carries five QCResultControl slots. Init must run
' before anything else: it sets up both charts' axes, builds a wrapper and a context menu for each
' grid, and selects the first tab. Until then the wrapper properties return Nothing. Both grids
' share one setup routine, one handler that blocks pasting and one right-click handler that
' attaches each grid's own menu. Zooming either chart carries the X range over to the other chart
' while the residuals page is in the tab control.
Partial Public Class FitControl

    Private _parametersGridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper
    Private _reportGridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper
    Private _parametersGridContextMenu As System.Windows.Forms.ContextMenu
    Private _reportGridContextMenu As System.Windows.Forms.ContextMenu

    Friend Sub Init()
        ' The main chart starts with empty X labels here; SetChartMode fills them in for the
        ' chosen mode.
        Me._chart.Init("", "", "Response", "RU", False) ' this IS necessary - do not trust GUI form designer
        Me._chart.ZoomLockVisible = False
        Me._residualsChart.Init("Time", "s", "Response", "RU", False)
        Me._residualsChart.ZoomLockVisible = False

        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.BorderUpAndBottom

        ' The wrappers created here are what ParametersGridWrapper and ReportGridWrapper return,
        ' so those properties stay Nothing until Init has run.
        Me._parametersGridWrapper = New Solrato.X100.SharedModules.Grid.GridWrapper(Me._parametersGrid, Nothing)
        ' The menu is filled by InitGrid but not assigned to the grid there; Grid_MouseDown
        ' attaches it when the grid is right-clicked.
        Me._parametersGridContextMenu = New System.Windows.Forms.ContextMenu()
        InitGrid(Me._parametersGridWrapper, Me._parametersGridContextMenu)

        Me._reportGridWrapper = New Solrato.X100.SharedModules.Grid.GridWrapper(Me._reportGrid, Nothing)
        Me._reportGridContextMenu = New System.Windows.Forms.ContextMenu()
        InitGrid(Me._reportGridWrapper, Me._reportGridContextMenu)

        ' Index 0 is the report page unless ShowQCTabPage has already put the QC page in front.
        SelectReportTab()
    End Sub

    ''' <summary>
    ''' Applies one common set of look and behaviour settings to either grid. Because they sit
    ''' between BeginUpdate and EndUpdate, the grid repaints once at the end, and Refresh then
    ''' redraws it with the final settings.
    ''' </summary>
    Private Sub InitGrid(ByVal gridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper, ByVal gridContextMenu As System.Windows.Forms.ContextMenu)

        With gridWrapper.Grid
            .BeginUpdate()
            'grid settings
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .DefaultColWidth = 50
            ' cell format
            .TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.None
            ' background
            .Model.Properties.BackgroundColor = Color.White

            gridWrapper.RemoveYellowishColorToneInHeaders()

            ' this is needed because of a bug in GridDropDown which makes the parent grid invisible if not set to true
            .HorizontalThumbTrack = True
            .VerticalThumbTrack = True
            ' hide current cell (grey frame)
            .ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
            ' AND NOT clears only the PageKeys flag and leaves every other controller option as it
            ' was.
            .ControllerOptions = .ControllerOptions And Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.PageKeys
            ' tab key
            .WantTabKey = True
            ' disable CommandStack (current cell navigation by clicking in a cell)
            .CommandStack.Enabled = False
            ' draw focus rectangle only in the current cell
            .ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.VisibleWhenGridFocused

            ' disable cutting out cells
            .Model.CutPaste.ClipboardFlags = .Model.CutPaste.ClipboardFlags Or Syncfusion.Windows.Forms.Grid.GridCutPasteFlags.NoClear
            ' make sure that users do not copy anything into the table where they shouldn't
            .Model.TableStyle.Enabled = False

            ' ensure that mouse right button click does not select any cells
            .SelectCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.Left

            ' The copy/paste entries go into the supplied menu. Pasting itself is still refused by
            ' Grid_ClipboardCanPaste.
            gridWrapper.AddCopyPasteMenu(gridContextMenu, True, False, False, False, True)

            .EndUpdate()
            .Refresh()
        End With
    End Sub

    Friend Sub Clear()
        ClearChart()
        ClearResidualsChart()
        ' set all columns to non visible
        Me._reportGrid.ColCount = 0
        Me._parametersGrid.ColCount = 0
    End Sub

    Friend Sub ClearChart()
        Me._chart.Clear()
    End Sub

    Friend Sub ClearResidualsChart()
        Me._residualsChart.Clear()
    End Sub

    Friend Sub SelectReportTab()
        Me._tabControl.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Any mode other than Kinetics or Affinity leaves the current X labels in place.
    ''' </summary>
    Friend Sub SetChartMode(ByVal mode As EnumsAndHelp.KineticsAffinityMode)
        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                Me._chart.SetXAxisLabels("Time", "s")
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                Me._chart.SetXAxisLabels("Concentration", "M")
        End Select
    End Sub


    Friend Sub ParentFormVisibleChanged()
        Me._chart.ParentFormVisibleChanged()
        Me._residualsChart.ParentFormVisibleChanged()
    End Sub
#Region "Properties"

    Friend WriteOnly Property ShowResidualsTab() As Boolean
        Set(ByVal value As Boolean)
            ' The residuals page is inserted just after the report page. With QC shown the order
            ' becomes QC, report, residuals, so it goes at index 2; without QC it becomes report,
            ' residuals, so it goes at index 1. Contains keeps it from being added twice.
            If value = True Then
                If Not _tabControl.TabPages.Contains(_residualsTabPage) Then
                    If Me._tabControl.TabPages.Contains(Me._qcTabPage) Then
                        _tabControl.TabPages.Insert(2, _residualsTabPage)
                    Else
                        _tabControl.TabPages.Insert(1, _residualsTabPage)
                    End If
                End If
            Else
                If _tabControl.TabPages.Contains(_residualsTabPage) Then
                    _tabControl.TabPages.Remove(_residualsTabPage)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Chart() As KinChartControl
        Get
            Return Me._chart
        End Get
    End Property

    Friend ReadOnly Property ChartId() As Integer
        Get
            Return Me._chart.ChartId
        End Get
    End Property

    Friend ReadOnly Property ResidualsChartId() As Integer
        Get
            Return Me._residualsChart.ChartId
        End Get
    End Property

    Friend ReadOnly Property ParametersGrid() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return Me._parametersGrid
        End Get
    End Property

    Friend ReadOnly Property ReportGrid() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return Me._reportGrid
        End Get
    End Property

    Friend ReadOnly Property ParametersGridWrapper() As Solrato.X100.SharedModules.Grid.GridWrapper
        Get
            Return Me._parametersGridWrapper
        End Get
    End Property

    Friend ReadOnly Property ReportGridWrapper() As Solrato.X100.SharedModules.Grid.GridWrapper
        Get
            Return Me._reportGridWrapper
        End Get
    End Property

    Friend WriteOnly Property AutoRedraw() As Boolean
        Set(ByVal value As Boolean)
            ' Both charts always share one AutoRedraw setting.
            Me._chart.AutoRedraw = value
            Me._residualsChart.AutoRedraw = value
        End Set
    End Property

    Friend Property TabControlVisible() As Boolean
        Get
            Return Me._tabControl.Visible
        End Get
        Set(ByVal value As Boolean)
            ' The tab control and the splitter are hidden or shown together, and layout is
            ' recalculated once on ResumeLayout. The getter reads only the tab control.
            Me.SuspendLayout()
            Me._tabControl.Visible = value
            Me._splitter.Visible = value
            Me.ResumeLayout()
        End Set
    End Property

    Public ReadOnly Property TabControl() As System.Windows.Forms.TabControl
        Get
            Return Me._tabControl
        End Get
    End Property

    Public ReadOnly Property ResidualsChart() As KinChartControl
        Get
            Return Me._residualsChart
        End Get
    End Property

    Public WriteOnly Property ShowQCTabPage() As Boolean
        Set(ByVal value As Boolean)
            ' Showing QC rebuilds the whole page list in the fixed order QC, report, residuals,
            ' parameters. This adds the residuals page back even if ShowResidualsTab had removed
            ' it, so ShowResidualsTab has to be set again afterwards to hide it.
            If value = True Then
                If Not _tabControl.TabPages.Contains(_qcTabPage) Then
                    _tabControl.SuspendLayout()
                    _tabControl.TabPages.Clear()
                    _tabControl.TabPages.Add(_qcTabPage)
                    _tabControl.TabPages.Add(_reportTabPage)
                    _tabControl.TabPages.Add(_residualsTabPage)
                    _tabControl.TabPages.Add(_parametersTabPage)
                    _tabControl.ResumeLayout()
                End If
            Else
                ' Hiding QC removes only that page; the other pages keep their order.
                If _tabControl.TabPages.Contains(_qcTabPage) Then
                    ' Mono leaves the page that takes a removed selected page's place hidden.
                    If _tabControl.SelectedTab Is _qcTabPage Then _tabControl.SelectedTab = _reportTabPage
                    _tabControl.TabPages.Remove(_qcTabPage)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because this is the default property, fitControl(i) returns one of the five QC result slots.
    ''' Valid indexes are 0 to 4; any other value throws ArgumentException.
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

#End Region

    ''' <summary>
    ''' One handler serves both grids. Setting Handled to True with Result False refuses every
    ''' paste, so clipboard data never reaches either grid.
    ''' </summary>
    Private Sub Grid_ClipboardCanPaste(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCutPasteEventArgs) Handles _parametersGrid.ClipboardCanPaste, _reportGrid.ClipboardCanPaste
        Try
            e.Handled = True
            e.Result = False
        Catch ex As Exception
            ' Errors from the handler are shown in a dialog owned by the containing form instead
            ' of escaping into the grid's event dispatch.
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _parametersGrid.MouseDown, _reportGrid.MouseDown
        Try
            ' Left and middle clicks return at once; only a right click attaches a menu.
            If e.Button <> MouseButtons.Right Then
                Return
            End If

            ' sender decides which grid gets which menu, so each grid only ever receives its own
            ' menu.
            If sender Is _parametersGrid Then
                Me._parametersGrid.ContextMenu = Me._parametersGridContextMenu
            End If
            If sender Is _reportGrid Then
                Me._reportGrid.ContextMenu = Me._reportGridContextMenu
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both charts; sender is the chart that was zoomed, and the other chart is
    ''' the one that gets synchronized.
    ''' </summary>
    Private Sub chart_Zoom(ByVal sender As KinChartControl, ByVal zoom As Boolean) Handles _chart.Zoom, _residualsChart.Zoom
        Try
            ' if the residuals tab page is invisible, the residuals chart is not initialized => ignore zooming

            If Not _tabControl.TabPages.Contains(_residualsTabPage) Then
                Return
            End If

            Dim otherChart As KinChartControl

            If sender Is _chart Then
                otherChart = _residualsChart
            Else
                otherChart = _chart
            End If

            ' A chart whose X axis is fixed or log-scaled is left alone, so only a linear,
            ' auto-scaling X axis follows the other chart.
            If otherChart.XAxisAutoScale = False Then
                Return
            End If

            If otherChart.XAxisLogScale = True Then
                Return
            End If

            ' On zoom in, the other chart copies the sender's X range through SetXRange(sender).
            ' On zoom out, PopScale is called on the other chart instead.
            If zoom = True Then
                otherChart.SetXRange(sender)
            Else
                otherChart.PopScale()
            End If
        Catch ex As Exception
            ' This dialog gets any error thrown while the two charts are being synchronized.
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

End Class
