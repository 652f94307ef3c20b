Imports Solrato.S200.Evaluation.KineticsAffinity
Imports System.Windows.Forms

''' <summary>
''' Overview of all plots and table 
''' </summary>
''' <remarks></remarks>
Friend Class PlotOverviewControl

#Region " Constructors "
    Friend Sub New()

        InitializeComponent()
        ' The thumbnail uses the global thumbnail settings and shows the statuses without changing them.
        _thumbnail.Settings = GlobalSettings.Thumbnails
        _thumbnail.DisplayStatus = StatusDisplayMode.Disabled
        ' The thumbnail stays hidden until a fit is selected.
        _thumbnail.Visible = False

        'We would prefer to hard code it but since we pick a window size 
        'i.e. width 800 X height 600 according to user settings this would
        'not always work.
        _splitRatio = _panel1.Height / Me.Height
        'Default case is Kakd wormplot
        Me.IsKaKd = True
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Method called by the DataControl when KineticData is changed (i.e. 
    ''' samples are added/removed).
    ''' </summary>
    ''' <param name="appendedData">
    ''' True if data is appended. False if the entire dataset has changed.
    ''' </param>
    ''' <remarks>Makes sure that all data and the displayed charts reflects 
    ''' the changed KineticData object in the DataControl.</remarks>
    Friend Sub KineticDataUpdated(ByVal appendedData As Boolean)
        'Also inform the table defined on this form.
        _table.KineticDataUpdated(appendedData)

        ' Only the KaKd chart is told about data changes. The Kd chart is redrawn in UpdateView
        ' from its own KinData.
        _kakdChart.KineticDataUpdated(appendedData)

        'Technically the KDplot does not need to know this as the table keeps track

        'Update thumbnail
        If Not appendedData Then
            'Entire dataset has changed: Remove all references to old dataset.
            UpdateThumbnail(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Method is called if properties are updated which can change 
    ''' the view of the control (i.e. currently selected fits are updated), 
    ''' but which do not affect the underlying data or sample definitions.
    ''' </summary>
    ''' <remarks>Makes sure that the control is updated according to
    ''' already existing user preferences.</remarks>
    Friend Sub UpdateColumnsAndData()
        ' Passing True forces a full column and data reload instead of a plain refresh.
        UpdateView(True)
    End Sub

    ''' <summary>
    ''' Updates the view of the control according to underlying data in the 
    ''' KineticData object. Must be called explicitly since the control
    ''' does not need to have the same data within the control each moment in
    ''' time (i.e. actual updating is done when the user clicks the evaluation 
    ''' tab).
    ''' </summary>
    ''' <param name="updateColumns">If True, method forces update of columns. </param>
    ''' <remarks>Makes sure that the plot and table is updated when PlotOverviewControl 
    ''' gets focus. Is called from DataControl when tab is selected.</remarks>
    Friend Sub UpdateView(Optional ByVal updateColumns As Boolean = False)
        ' A column reload disposes all table rows. The plain UpdateView keeps the current columns.
        If updateColumns Then
            'Forces the table to reload its columns and data, disposing all rows.
            _table.UpdateColumnsAndData()
        Else
            ' UpdateView always ends by clearing the thumbnail, so any refresh drops the previewed
            ' fit.
            _table.UpdateView()
        End If
        'Update the chart.
        _kakdChart.UpdateChart()
        'Update the chart.
        _kDChart.PlotKineticData(_kDChart.KinData)

        'Update the thumbnail.
        UpdateThumbnail(Nothing)
    End Sub

    ''' <summary>
    ''' Prints current plot to printer. Right now this method calls
    ''' the plot's PrintChart(). If in the future we want to unify the api to 
    ''' the same method name, that's the only thing we have to change here.
    ''' Note that this method takes only one plot to print, since the plotOverview
    ''' can never show two plots simultaneously (unlike e.g. krSummary, which can
    ''' show the CompareRanges plot, the Residual graph and the frequency graph
    ''' at the same time.)
    ''' </summary>
    ''' <param name="e">Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs
    ''' Unit on which to call prepare datagrid sections.</param>
    ''' <param name="plotVariableName">name of variable under which plot is saved
    ''' in docx. This is done so that charts that are both kr and kd can be 
    ''' specified separately.</param>
    ''' <param name="printKaKd">True if KaKd chart should be printed, 
    ''' False if Kd chart should be printed.</param>
    Friend Sub PrintPlot(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs, ByVal plotVariableName As String, Optional ByVal printKaKd As Boolean = True)
        'Since picture in thumbnail will disappear when component loses focus call outside component,
        'we need to save Fit of thumbnail, deselect it from kakd and/or kd chart.
        Dim fitId As Integer
        ' fitId stays 0 when no fit is previewed. The reselect below is skipped in that case.
        If Not _thumbnail.Fit Is Nothing Then
            fitId = _thumbnail.Fit.ID
            _kakdChart.Deselect()
            _kDChart.Deselect()
        End If

        ' Both chart controls are assignable to ComparePlot, so one PrintChart call covers either
        ' mode.
        Dim plot As ComparePlot = Nothing
        If printKaKd Then
            plot = _kakdChart
        Else
            plot = _kDChart
        End If

        'Print chart
        plot.PrintChart(e, plotVariableName)

        'Select fit in chart again to show thumbnail
        If Not _thumbnail.Fit Is Nothing Then
            ' Only the plot that was printed is reselected, using the ID saved before the
            ' deselect.
            plot.SelectModelFit(fitId)
        End If
    End Sub

    ''' <summary>
    ''' Prints the overview table to the active report.
    ''' </summary>
    ''' <param name="e">Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs
    ''' eventhandler calling this method</param>
    ''' <param name="tableVariableName">name of variable under which table is saved
    ''' in docx. This is done so that tables that are both kr and kd can be 
    ''' specified separately.</param>
    ''' <remarks></remarks>
    Friend Sub PrintTable(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs, ByVal tableVariableName As String)
        'Since picture in thumbnail will disappear when component loses focus call outside component,
        'we need to save Fit of thumbnail, deselect it from table.
        Dim fitId As Integer
        ' Same save, deselect and reselect pattern as PrintPlot, applied to the table only.
        If Not _thumbnail.Fit Is Nothing Then
            fitId = _thumbnail.Fit.ID
            _table.Deselect()
        End If

        'Print table
        _table.PrintTable(e, tableVariableName)

        'Reselect fit in table again to show thumbnail
        If Not _thumbnail.Fit Is Nothing Then
            ' The row is reselected by the ID saved before Deselect.
            _table.SelectFitRow(fitId)
        End If

    End Sub
#End Region

#Region "External selection methods"
    ''' <summary>
    ''' Perform selection of fit in all views. 
    ''' This sub should not fire any events.
    ''' </summary>
    ''' <param name="modelFit">Modelfit to be selected.</param>
    ''' <remarks></remarks>
    Friend Sub SelectFitRow(ByVal modelFit As ModelFit)
        ' Only the table is told directly.
        _table.SelectFitRow(modelFit)
    End Sub

    ''' <summary>
    ''' perform selection of fit(s) in all views.
    ''' This sub should not fire any events.
    ''' </summary>
    ''' <param name="modelFits">Collection of ModelFit to be selected.</param>
    ''' <remarks></remarks>
    Friend Sub SelectFitRows(ByVal modelFits As IEnumerable(Of ModelFit))
        ' Only the table is told directly, with the whole collection passed through.
        _table.SelectFitRows(modelFits)
    End Sub
#End Region

#Region "Overview tab event handlers"
    ''' <summary>
    ''' Updates views when fit is excluded. Fires event to DataControl.
    ''' </summary>
    ''' <param name="sender">Should not be led through to MainControl.</param>
    ''' <param name="e">Does not contain point but collection of excluded kinetic points.</param>
    ''' <remarks>ModelFitEventArgs does not contain excludedPoint as event comes from several
    ''' different graphs.</remarks>
    Private Sub FitExcluded(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _kakdChart.ChartExclude _
                                                                                     , _kDChart.ChartExclude
        'Refresh table to show changed data.
        _table.UpdateView()

        'Remove thumbnail if one sample is removed
        If Not _thumbnail.Fit Is Nothing AndAlso _thumbnail.Fit.ID = e.Model.ID Then
            ' The thumbnail is cleared only when the excluded fit is the one being previewed,
            ' compared by ID.
            UpdateThumbnail(Nothing)
        End If

        ' The event is raised after the table and thumbnail are refreshed, so listeners see the
        ' updated view.
        RaiseEvent KaKdViewExcludeFit(Me, e)
    End Sub

    ''' <summary>
    ''' Updates views when all excluded fits have been restored. Fires event to DataControl.
    ''' </summary>
    ''' <param name="sender">Should not be led through to MainControl.</param>
    ''' <remarks></remarks>
    Private Sub AllExcludedFitsRestored(ByVal sender As Object, ByVal e As System.EventArgs) Handles _kakdChart.ChartRestoreExcludedPoints _
                                                                                                 , _kDChart.ChartRestoreExcludedPoints
        ' After a restore of all excluded fits, the thumbnail is always cleared, whatever fit it
        ' showed.
        _table.UpdateView()

        'Remove thumbnail if one sample is removed
        UpdateThumbnail(Nothing)
        'Inform others controls that number of fits have changed.
        RaiseEvent KaKdViewRestoreExcludedFits(Me, e)
    End Sub

    ''' <summary>
    ''' Updates views when all fits have been deselected. Fires event to DataControl.
    ''' </summary>
    ''' <param name="sender">Should not be led through to MainControl.</param>
    ''' <remarks>Method is called when a point on the table is de-selected.</remarks>
    Private Sub FitDeselected(ByVal sender As Object, ByVal e As System.EventArgs) Handles _kakdChart.ChartNoPointSelected _
                                                                                     , _kDChart.ChartNoPointSelected _
                                                                                     , _table.SelectionCleared
        'Update views.
        If sender IsNot _kakdChart Then _kakdChart.Deselect()
        ' The sender check keeps the originating control from being told to deselect again.
        If sender IsNot _kDChart Then _kDChart.Deselect()
        ' This handler also runs for the table's SelectionCleared, so all three views end up
        ' deselected whichever one started it.
        If sender IsNot _table Then _table.Deselect()

        'Update thumbnail - since no fit is selected, thumbnail control is made invisible
        UpdateThumbnail(Nothing)

        ' Listeners must accept a ModelFitEventArgs whose model is Nothing here.
        RaiseEvent CurrentRowMoved(Me, New ModelFitEventArgs(Nothing)) 'Fire this to make sure other updates is perfromed too.
    End Sub

    ''' <summary>
    ''' Updates views when fit is selected. Fires event to DataControl.
    ''' </summary>
    ''' <param name="sender">Should not be led through to MainControl.</param>
    ''' <param name="e">Information of selected model fit.</param>
    Private Sub FitSelected(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _kakdChart.ChartPointSelected _
                                                                                     , _kDChart.ChartPointSelected _
                                                                                     , _table.CurrentRowMoved
        'Update views.
        If sender IsNot _kakdChart Then _kakdChart.SelectModelFit(e.Model.ID)
        ' The sender check keeps the control that raised the selection from being told to select
        ' it again. Every other view is selected by the same model ID.
        If sender IsNot _kDChart Then _kDChart.SelectModelFit(e.Model.ID)
        ' The thumbnail below looks the fit up through _kinData by ID, so KinData must be set
        ' before any selection event arrives.
        If sender IsNot _table Then _table.SelectFitRow(e.Model.ID)
        'Update thumbnail
        UpdateThumbnail(_kinData.ModelFitFromId(e.Model.ID))

        ' The same event args are forwarded unchanged to the outer listeners.
        RaiseEvent CurrentRowMoved(Me, e)
    End Sub

    ''' <summary>
    ''' Updates views when several fits are selected. Fires event to DataControl.
    ''' </summary>
    ''' <param name="sender">Sender should be kakdChart or kdChart,
    ''' since table is the only other possible control that can raise
    ''' this event. If table is the sender the event should not be redirected.</param>
    ''' <param name="e">Info about current models and correctly selected kinetic indexes.</param>
    ''' <remarks>Method is never called from graph as highlighting only one specific point is 
    ''' not possible.</remarks>
    Private Sub FitMultiSelected(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _table.SelectionChanged
        'Update views.
        If sender IsNot _kakdChart Then
            'Event not redirected
        End If
        ' The charts are left unchanged for multi-selection. The thumbnail is not touched either.
        If sender IsNot _kDChart Then
            'Event not redirected
        End If
        ' This handler is attached only to _table.SelectionChanged.
        If sender IsNot _table Then _table.SelectFitRows(e.Models)

        ' The table's args are forwarded as they are.
        RaiseEvent SelectionChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Event called when user wants to view details. Fires event to DataControl.
    ''' </summary>
    ''' <param name="sender">Sender should always be table since event is forced to
    ''' trigger in table.</param>
    ''' <param name="e">Contains information about model and kineticpoint.</param>
    ''' <remarks></remarks>
    Private Sub FitViewDetails(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _kakdChart.ChartPointViewDetails _
                                                                                           , _kDChart.ChartPointViewDetails _
                                                                                           , _table.RowViewDetails
        ' Details requests from either chart or the table are all forwarded with the same args.
        RaiseEvent KaKdViewFitViewDetails(Me, e)
    End Sub

    ''' <summary>
    ''' Updates global splitratio when slider is moved.
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event is handled to avoid that parent class collapses layout when
    ''' slider is pushed.</param>
    ''' <remarks></remarks>
    Private Sub _splitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles _splitter.SplitterMoved
        'Save ratio for later use, if not changed splitRatio 
        'will always be relative to original height of control.
        _splitRatio = _panel1.Height / Me.Height
    End Sub

    ''' <summary>
    ''' Change the size of the table component respect to the size of the user 
    ''' control. Makes sure that the table is kept below the Plot.
    ''' </summary>
    ''' <param name="e">Standard EventArgs.</param>
    ''' <remarks>If splitter is changed we save the new position.</remarks>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The base call runs first so Resize subscribers see the event before the plot panel
        ' height is reapplied.
        MyBase.OnResize(e)
        ' _splitRatio is NaN until the constructor sets it. Setting Me.Size inside
        ' InitializeComponent already raises resize, and this guard keeps the designer layout at
        ' that point.
        If Not Double.IsNaN(_splitRatio) Then
            ' Example: a ratio of 362 / 528 (about 0.686) on a control resized to 800 high gives a
            ' plot panel of 548. The splitter docks below it and the table panel fills the rest.
            _panel1.Height = CInt(_splitRatio * Me.Height)
        End If
    End Sub
#End Region

#Region "Thumbnail"
    ''' <summary>
    ''' Updates the thumbnail. Updates corresponding global variable _contents, giving 
    ''' all events that reference PlotOverviewControl.thumbnail.fit access to the plot.
    ''' </summary>
    ''' <param name="fit">the modelfit to show in thumbnail: Nothing if empty
    ''' </param>
    ''' <remarks></remarks>
    Private Sub UpdateThumbnail(ByVal fit As ModelFit)
        ' The thumbnail is hidden before Fit changes and shown again only after Update. This keeps
        ' a cleared or half-redrawn preview from being visible.
        If fit Is Nothing Then
            _thumbnail.Visible = False
        End If

        _thumbnail.Fit = fit

        'ThumbnailStandard DrawChart - since _kakdPlot is a user control
        'the thumbnail redraw the whole kakd plot instead of just the view
        'from the latest model fit. (If any scale button has been push to 
        'zoom in we need to redraw only the current view if any).
        _thumbnail.Update()

        ' The thumbnail is visible only while it holds a fit, so Nothing always leaves it hidden.
        If fit IsNot Nothing Then
            _thumbnail.Visible = True
        End If

    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Holds information about the current kinetic data object.
    ''' </summary>
    ''' <remarks></remarks>
    Private _kinData As KineticData

    ''' <summary>
    ''' Ratio between the height of the plot panel and the height of the control.
    ''' </summary>
    ''' <remarks></remarks>
    Private _splitRatio As Double = Double.NaN

    ''' <summary>
    ''' Property used by SolratoKRSummary control to communicate 
    ''' underlying kinetic data to the ActiveReportViewerus.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property KinData() As KineticData
        Get
            Return _kinData
        End Get
        Set(ByVal value As KineticData)
            ' The new data is pushed to the table and both charts, but not to the thumbnail. The
            ' thumbnail keeps its fit until the next UpdateThumbnail call.
            _kinData = value

            'Propagate IKineticData to plots and table.
            _table.KinData = value
            ' Both charts receive the same instance as the table.
            _kakdChart.KinData = value
            _kDChart.KinData = value
        End Set
    End Property

    ''' <summary>
    ''' Current columns to be displayed in the table. If set to nothing
    ''' the default columns (at this point defined in PlotColumnSetting) 
    ''' will be used.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property Columns() As ColumnDefinitionList
        Get
            ' The columns live in the table, and this control keeps no separate copy.
            Return _table.Columns
        End Get
        Set(ByVal value As ColumnDefinitionList)
            ' The table and both charts share one ColumnDefinitionList. Setting Nothing falls back
            ' to the table's default columns.
            _table.Columns = value
            'Propagate ColumnSettings to plots. As of today both plots 
            'uses the same ColumnDefinitionList.
            _kakdChart.PlotColumnSettings = value
            ' The Kd chart gets the same list as the KaKd chart.
            _kDChart.PlotColumnSettings = value
        End Set
    End Property

    ''' <summary>
    ''' True if the kakd plot is to be displayed, false to display the kd plot
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("True if the kakd plot is to be displayed, false to display the kd plot"), System.ComponentModel.Browsable(True)> _
    Public Property IsKaKd() As Boolean
        Get
            Return _isKaKd
        End Get
        Set(ByVal value As Boolean)
            _isKaKd = value
            ' The flag being switched off is always cleared before the other one is set. This way
            ' the table never has IsKd and IsKaKd both True at the same moment.
            If value Then
                _table.IsKd = Not value
                _table.IsKaKd = value
            Else
                _table.IsKaKd = value
                _table.IsKd = Not value
            End If
            ' Exactly one chart is visible at a time. Both charts share the same location and size
            ' in the designer, so the hidden one sits underneath the visible one.
            _kakdChart.Visible = value
            _kDChart.Visible = Not value
        End Set
    End Property
    ''' <summary>
    ''' True matches the designer's _table.IsKaKd. The constructor still sets IsKaKd so that only
    ''' one chart is visible, because the designer leaves both charts visible.
    ''' </summary>
    Private _isKaKd As Boolean = True
#End Region

#Region "Events"
    ''' <summary>
    ''' Event fired when an sample has been excluded from a fit or removed from the 
    ''' sample list. Triggers events to KinSummary and krSummary (which trigger
    ''' events to KineticData).
    ''' </summary>
    ''' <param name="sender">Must be specified</param>
    ''' <param name="e">Must be ModelFitEventArgs containing kinetic-
    ''' point and fit that is affected.</param>
    ''' <remarks></remarks>
    Friend Event KaKdViewExcludeFit As EventHandler(Of ModelFitEventArgs)

    ''' <summary>
    ''' Correspond to ControlChartRestoreExcludedPoints.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Event KaKdViewRestoreExcludedFits As EventHandler

    ''' <summary>
    ''' Raised when the user wants to see details (calculations) of a kinetic 
    ''' point.
    ''' </summary>
    ''' <param name="sender">Must be specified.</param>
    ''' <param name="e">Must be ModelFitEventArgs containing kinetic-
    ''' point that is affected (the rest of the event args can be null.</param>
    ''' <remarks></remarks>
    Friend Event KaKdViewFitViewDetails As EventHandler(Of ModelFitEventArgs)

    ''' <summary>
    ''' Let outside world know if user has clicked on point in chart.
    ''' </summary>
    ''' <remarks>Event is only fired when user clicks on point in chart.</remarks>
    Friend Event CurrentRowMoved As EventHandler(Of ModelFitEventArgs)

    ''' <summary>
    ''' Event launched when selections change in table, fired from table.
    ''' </summary>
    ''' <remarks>Event is only fired when user performs multiselection
    ''' in table.</remarks>
    Friend Event SelectionChanged As EventHandler(Of ItemsChangedEventArgs)
#End Region
End Class
