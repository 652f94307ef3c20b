' Combines a table/thumbnail view of model fits with two ranking charts: a KD plot for affinity
' screens and an on-off rate map for kinetic screens. Mode decides which of the two charts is
' drawn and shown. Data, view mode and column settings go to the table control, and the setters
' also pass view mode, columns and kinetic data to both charts. Events from the child views are
' raised again as this control's own events, with Me as sender. The sender argument then decides
' which of the other views gets refreshed, so the view that started a change is not refreshed
' again. Every handler catches its exceptions and shows them in a dialog instead of passing them
' on.
Partial Friend Class RankingScreeningControl

    Public Sub New()

        InitializeComponent()

        ' The tool strip is created by InitializeComponent, so the renderer can only be set after
        ' that call.
        _toolStrip.Renderer = New ScreeningToolStripRenderer

        ' Places the chart header, chart, separator and table before the control is first shown.
        LayoutContents()
    End Sub


    ' Represents the Thumbnail settings
    Public Property Settings() As ThumbnailSettings
        Get
            ' Only the table control uses the thumbnail settings; the charts never receive them.
            Return _tableScreeningControl.Settings
        End Get
        Set(ByVal value As ThumbnailSettings)
            _tableScreeningControl.Settings = value
        End Set
    End Property

    ' ThumbnailView displays a grid of thumbnails, one for each fit
    ' TableView displays a grid, one row per fit, and a section for each sensor within
    ' a column.

    Public Property ViewMode() As ScreeningViewMode
        Get
            Return _tableScreeningControl.ViewMode
        End Get
        Set(ByVal value As ScreeningViewMode)
            ' Setting the view mode on all three views keeps them showing the same kind of view.
            _tableScreeningControl.ViewMode = value
            _kadkdRankingPlot.ViewMode = value
            _kdRankingPlot.ViewMode = value
        End Set
    End Property

    ' Represents the current Mode
    Public Property Mode() As EnumsAndHelp.KineticsAffinityMode
        Get
            Return _tableScreeningControl.Mode
        End Get
        Set(ByVal value As EnumsAndHelp.KineticsAffinityMode)
            ' Mode is stored only on the table control. Setting it redraws nothing, so call Plot
            ' or UpdateView afterwards to show the matching chart.
            _tableScreeningControl.Mode = value
        End Set
    End Property

    ' Represents the displayed Columns
    Public Property Columns() As ColumnDefinitionList
        Get
            Return _tableScreeningControl.Columns
        End Get
        Set(ByVal value As ColumnDefinitionList)
            ' Both charts get the same list instance as the table, so later changes to Columns are
            ' seen by all three views.
            _tableScreeningControl.Columns = value
            _kadkdRankingPlot.PlotColumnSettings = value
            _kdRankingPlot.PlotColumnSettings = value
        End Set
    End Property

    ' Represents the displayed Kinetic Data
    Public Property KinData() As IKineticData
        Get
            Return _tableScreeningControl.KinData
        End Get
        Set(ByVal value As IKineticData)
            ' The getter reads the data back from the table control, so the table holds the data
            ' that the charts were given.
            _tableScreeningControl.KinData = value
            _kdRankingPlot.KinData = value
            _kadkdRankingPlot.KinData = value
        End Set
    End Property

    ''' <summary>
    ''' Each of these is raised with Me as sender. Any change to the underlying data is left to the
    ''' listeners.
    ''' </summary>
    Public Event ExcludeOrIncludeFit As EventHandler(Of ModelFitEventArgs)
    Public Event RestoreExcludedFits As EventHandler

    Public Event NoFitSelected As EventHandler
    Public Event FitSelected As EventHandler(Of ModelFitEventArgs)
    Public Event ViewDetails As EventHandler(Of ModelFitEventArgs)
    Public Event SelectionHasChangedStatus As EventHandler(Of SelectionEventArgs(Of FitStatus))
    Public Event AnnotationsChanged As EventHandler(Of ItemsChangedEventArgs)
    Public Event SelectionChanged As EventHandler(Of ItemsChangedEventArgs)
    Public Event NewArrangeOrder As EventHandler


    ' Reloads the data and then updates the grid, thumbnail and chart
    Public Sub UpdateView()
        ' Redraws the chart first, then the table. Passing the table as sender skips its own
        ' UpdateCurrent, because UpdateView has just refreshed it, and moves both charts to the
        ' current fit.
        Plot()
        _tableScreeningControl.UpdateView()

        ' Updates any other parts of the control that may be showing 
        ' the data or be concerned with the Current (e.g. the chart)
        UpdateCurrent(_tableScreeningControl)
    End Sub

    Public Sub Plot()
        ' The KD plot is given the data directly. The rate map is told its data changed and then
        ' redrawn. Any other Mode value draws neither chart.
        If Me.Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            _kdRankingPlot.PlotKineticData(KinData)
            _chartHeader.Caption = "KD Plot"
        End If
        If Me.Mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then
            _kadkdRankingPlot.KineticDataUpdated(True)
            _kadkdRankingPlot.UpdateChart()
            _chartHeader.Caption = "On-Off Rate Map"
        End If
        ' Shows or hides the charts after drawing, so the visible chart is already up to date.
        SetPlotVisibility(Me.Mode)
    End Sub

    ' Updates any other parts of the control that may be telling
    ' what the Current is (e.g. the table current color)
    Public Sub UpdateCurrent(ByVal sender As Object)
        ' Updates any other parts of the control that may be showing 
        ' the data or be concerned with the Current (e.g. the chart)
        If sender IsNot _tableScreeningControl Then
            ' A null sender refreshes all three views, which the column dialog relies on. Any
            ' other sender skips only the view that reported the change.
            _tableScreeningControl.UpdateCurrent()
        End If

        If sender IsNot _kdRankingPlot Then
            ' Charts only pick the current fit when data with a fit list exists. Without it they
            ' keep their present state.
            If KinData IsNot Nothing AndAlso KinData.ModelFits IsNot Nothing Then
                _kdRankingPlot.SelectModelFit(KinData.Current)
            End If
        End If

        If sender IsNot _kadkdRankingPlot Then
            If KinData IsNot Nothing AndAlso KinData.ModelFits IsNot Nothing Then
                _kadkdRankingPlot.SelectModelFit(KinData.Current)
            End If
        End If
    End Sub

    ' Updates any other parts of the control that may be telling
    ' what is selected (e.g. the thumbnail check boxes)
    Public Sub UpdateSelection(ByVal sender As Object)

        ' Only the table shows the full selection. The charts just pick out the current fit again.
        If sender IsNot _tableScreeningControl Then
            _tableScreeningControl.UpdateSelection()
        End If


        If sender IsNot _kdRankingPlot Then
            If KinData IsNot Nothing AndAlso KinData.ModelFits IsNot Nothing Then
                _kdRankingPlot.SelectModelFit(KinData.Current)
            End If
        End If
        If sender IsNot _kadkdRankingPlot Then
            If KinData IsNot Nothing AndAlso KinData.ModelFits IsNot Nothing Then
                _kadkdRankingPlot.SelectModelFit(KinData.Current)
            End If
        End If
    End Sub

    Public Sub UpdateColumns()
        _tableScreeningControl.UpdateColumns()
    End Sub

    Private Sub LayoutContents()
        If KinData IsNot Nothing AndAlso KinData.ModelFits IsNot Nothing Then
            Dim ok = KinData.ModelFits.Any(Function(p) p.HasResults)
        End If
        ' The table's bottom edge is read before anything moves and stays fixed. For example, a
        ' table bottom of 500 and a separator bottom of 200 give the table Top 201 and Height 299.
        Dim totalHeight = _tableScreeningControl.Bottom
        ' When the header is expanded, the separator sits 3 pixels below the chart. When it is
        ' collapsed, both charts are hidden and the separator moves up under the header, so the
        ' table grows.
        If _chartHeader.IsExpanded Then
            SetPlotVisibility(Me.Mode)
            _separatorPanel.Top = _kdRankingPlot.Bottom + 3
        Else
            _kdRankingPlot.Visible = False
            _kadkdRankingPlot.Visible = False
            _separatorPanel.Top = _chartHeader.Bottom + 3
        End If

        _tableScreeningControl.Top = _separatorPanel.Bottom + 1
        _tableScreeningControl.Height = totalHeight - _tableScreeningControl.Top
    End Sub

    Private Sub SetPlotVisibility(ByVal mode As EnumsAndHelp.KineticsAffinityMode)
        ' The chart matching the mode is shown only while the header is expanded, and the other
        ' chart is always hidden. Other mode values leave visibility as it is.
        If mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            _kdRankingPlot.Visible = _chartHeader.IsExpanded
            _kadkdRankingPlot.Visible = False
        End If
        If mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then
            _kadkdRankingPlot.Visible = _chartHeader.IsExpanded
            _kdRankingPlot.Visible = False
        End If
    End Sub

    Private Sub UpdateAreas(ByVal sender As Object)
        ' A chart change refreshes the table. A table change redraws the chart for the current
        ' Mode after copying the data-label setting from Columns into it.
        If sender Is _kdRankingPlot Then
            _tableScreeningControl.UpdateView()
        End If
        If sender Is _tableScreeningControl Then
            If Me.Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
                _kdRankingPlot.DisplayDataLabels = Columns.DisplayDataPointLabels
                _kdRankingPlot.PlotKineticData(KinData)
            End If
            If Me.Mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then
                _kadkdRankingPlot.DisplayDataLabels = Columns.DisplayDataPointLabels
                _kadkdRankingPlot.UpdateChart()
            End If
        End If
        If sender Is _kadkdRankingPlot Then
            _tableScreeningControl.UpdateView()
        End If
    End Sub

    Private Sub Exclude(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _kadkdRankingPlot.ChartExclude, _tableScreeningControl.RowExcluded, _kdRankingPlot.ChartExclude, _tableScreeningControl.RowIncluded
        Try
            ' Four sources share this handler: both charts' exclude actions and the table's row
            ' exclude and include. The event is raised before UpdateAreas, so changes made by
            ' listeners are in place when the other views redraw.
            RaiseEvent ExcludeOrIncludeFit(Me, e)
            UpdateAreas(sender)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _tableScreeningControl_SelectionHasChangedStatus(ByVal sender As Object, ByVal e As SelectionEventArgs(Of FitStatus)) Handles _tableScreeningControl.SelectionHasChangedStatus
        Try
            ' Same order as Exclude: listeners react first, then the other views are refreshed.
            RaiseEvent SelectionHasChangedStatus(Me, e)
            UpdateAreas(sender)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _tableScreeningControl_AnnotationsChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _tableScreeningControl.AnnotationsChanged
        Try
            RaiseEvent AnnotationsChanged(Me, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub NoPointSelected(ByVal sender As Object, ByVal e As EventArgs) _
                        Handles _kadkdRankingPlot.ChartNoPointSelected, _tableScreeningControl.SelectionCleared, _kdRankingPlot.ChartNoPointSelected
        Try
            ' A cleared selection in any of the three views becomes one event, and no other view
            ' is refreshed here.
            RaiseEvent NoFitSelected(Me, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub


    Private Sub _tableScreeningControl_SelectionChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _tableScreeningControl.SelectionChanged
        Try
            RaiseEvent SelectionChanged(Me, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub PointSelected(ByVal sender As Object, ByVal e As ModelFitEventArgs) _
                        Handles _kdRankingPlot.ChartPointSelected, _tableScreeningControl.CurrentRowMoved, _kadkdRankingPlot.ChartPointSelected
        Try
            ' Picking a chart point also raises SelectionChanged with just that fit. Table row
            ' moves don't raise it here, because the table reports selection through its own
            ' SelectionChanged event, handled above.
            If sender Is _kdRankingPlot OrElse sender Is _kadkdRankingPlot Then
                RaiseEvent SelectionChanged(Me, New ItemsChangedEventArgs(New ModelFit() {e.Model}))
            End If
            RaiseEvent FitSelected(Me, e)
            ' Passing the originating view keeps it from being told about its own change.
            UpdateCurrent(sender)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub


    Private Sub PointViewDetails(ByVal sender As Object, ByVal e As ModelFitEventArgs) _
        Handles _kdRankingPlot.ChartPointViewDetails, _tableScreeningControl.RowViewDetails, _kadkdRankingPlot.ChartPointViewDetails
        Try
            ' Detail requests from the table and both charts reach listeners the same way.
            RaiseEvent ViewDetails(Me, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub RestoreExcludedPoints(ByVal sender As Object, ByVal e As EventArgs) Handles _kdRankingPlot.ChartRestoreExcludedPoints
        Try
            ' Only the KD chart raises this event. UpdateAreas with that sender refreshes the
            ' table.
            RaiseEvent RestoreExcludedFits(Me, e)
            UpdateAreas(sender)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub SaveChartSettings(ByVal sender As Object, ByVal e As EventArgs) Handles _kadkdRankingPlot.ChartSettingsChanged, _kdRankingPlot.ChartSettingsChanged
        Try
            If sender Is _kadkdRankingPlot Then
                ' The rate map's data-label choice is saved into Columns, from which UpdateAreas
                ' copies it into whichever chart matches Mode.
                Columns.DisplayDataPointLabels = _kadkdRankingPlot.DisplayDataLabels
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _tableScreeningControl_NewArrangeOrder(ByVal sender As Object, ByVal e As EventArgs) Handles _tableScreeningControl.NewArrangeOrder
        Try
            RaiseEvent NewArrangeOrder(Me, e)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _chartHeader_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _chartHeader.ExpandedStateChanged
        Try
            ' Expanding or collapsing the header moves the table and shows or hides the charts.
            LayoutContents()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub

    Private Sub _displaySettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _displaySettingsButton.Click

        Try
            ' Builds a new column list from the current fits and marker names. This needs KinData
            ' to be set; otherwise the resulting exception is shown by the catch below.
            Dim updatedColumns = Columns.CreateUpdatedColumns(KinData.ModelFits, KinData.MarkerNames)

            ' Keeps the current default column if it is still present, otherwise uses the first
            ' column, otherwise an empty name. For example, if the old default is missing and the
            ' new list starts with a KD column, that KD column becomes the default.
            If updatedColumns.Any(Function(p) p.NameAndUnit = Columns.DefaultColumnNameAndUnit) Then
                updatedColumns.DefaultColumnNameAndUnit = Columns.DefaultColumnNameAndUnit
            Else
                If updatedColumns.Count > 0 Then
                    updatedColumns.DefaultColumnNameAndUnit = updatedColumns.First.NameAndUnit
                Else
                    updatedColumns.DefaultColumnNameAndUnit = String.Empty
                End If
            End If


            ' The factory and template lists use the same predefined type and data, and both are
            ' handed to the dialog.
            Dim factoryColumns = ColumnDefinitionList.CreateFactoryColumns(Columns.PredefinedType, KinData.ModelFits, KinData.MarkerNames)
            Dim templateColumns = ColumnDefinitionList.CreateTemplateColumns(Columns.PredefinedType, KinData.ModelFits, KinData.MarkerNames)

            ' The last argument is True only when the new list has the same visibility, order and
            ' default column as the current one.
            Dim dlg As New ColumnDialog(False, updatedColumns, factoryColumns, templateColumns, True, updatedColumns.VisibilityAndOrderEqual(Columns) AndAlso updatedColumns.DefaultColumnNameAndUnit = Columns.DefaultColumnNameAndUnit)
            dlg.Icon = FindForm.Icon
            Using dlg
                If dlg.ShowDialog(FindForm) = DialogResult.OK Then
                    ' Compared before CopyAllTo, so the old default is still what gets compared.
                    Dim defaultColumnChanged = Columns.DefaultColumnNameAndUnit <> dlg.Columns.DefaultColumnNameAndUnit
                    dlg.Columns.CopyAllTo(Columns)

                    'Important: take this order of the following statements!!

                    If defaultColumnChanged Then
                        ' The default column is set before Plot, so the redraw uses the list that
                        ' already holds the new default.
                        Columns.DefaultColumnNameAndUnit = dlg.Columns.DefaultColumnNameAndUnit
                        Plot()
                    End If

                    ' Rebuilds the table's columns and data after the charts are done.
                    ' UpdateCurrent(Nothing) then points all three views at the current fit again.
                    _tableScreeningControl.UpdateColumnsAndData()

                    UpdateCurrent(Nothing)
                End If
            End Using

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try

    End Sub

End Class
