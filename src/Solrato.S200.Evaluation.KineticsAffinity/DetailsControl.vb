' Displays one fitted model as a WinForms control with up to five stacked, collapsible areas: a
' concentration-response chart, the sensorgram, blanks, an included-curves grid, and results with
' parameters. It also shows a split-button menu for the fit status. Assigning Model calls Display,
' which fills labels, charts and the model selector, then hands itself as the
' IKineticAndAffinityFitView to ModelBase.DisplayResults. LayoutContents then shares the leftover
' height among the expanded areas. Expander states are read from and written back to the
' IDetailsViewSettings given to LoadAreaStateFromSettings. User edits (status, cuts, injection
' adjustment, included curves) change the model, clear its results where needed, raise an event
' carrying the model and redisplay. Mode should be set before Model, since Display and layout
' branch on Mode but setting Mode alone does not redisplay.
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.Utilities
Imports AxBchartLib

'Display the chart and textboxes with the selected fit-data
'++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Friend Class DetailsControl
    Inherits UserControl
    Implements IKineticAndAffinityFitView

    ''' <summary>
    ''' Starts as Undefined, so the first assignment of any real mode passes the change check in the
    ''' Mode setter and sets the kinetic-only menu visibility.
    ''' </summary>
    Private _mode As EnumsAndHelp.KineticsAffinityMode = EnumsAndHelp.KineticsAffinityMode.Undefined
    Private _model As ModelFit
    ''' <summary>
    ''' Command ID of the "Display KD" custom menu item on the upper chart. It is used to add the
    ''' item, to read and set its check mark, and to recognise its clicks in HandleChartCustomMenu.
    ''' </summary>
    Private Const _DISPLAY_RESULT_INDICATORS As Integer = 11
    ''' <summary>
    ''' Height given to every expander header by LayoutContents, and also multiplied by the header
    ''' count when budgeting height for the expanded areas.
    ''' </summary>
    Private Const _HEADER_HEIGHT As Integer = 30

    ''' <summary>
    ''' Each event carries the current Model. They are raised only after a user action in this
    ''' control has already changed that model.
    ''' </summary>
    Public Event CurrentItemFitRemoved As EventHandler(Of CurrentItemChangedEventArgs)
    Public Event CurrentItemStatusChanged As EventHandler(Of CurrentItemChangedEventArgs)
    Public Event CutChanged As EventHandler(Of CurrentItemChangedEventArgs)
    Public Event ModelBaseChanged As EventHandler(Of CurrentItemChangedEventArgs)
    Public Event InjectionEventsChanged As EventHandler(Of CurrentItemChangedEventArgs)

    ''' <summary>
    ''' In Results view all four status items are disabled, the included-curves grid is forced to
    ''' show its settings, and the cut dialog receives a true flag. The value is also passed on to
    ''' _modelControl.
    ''' </summary>
    Public Property ViewMode As ScreeningViewMode = ScreeningViewMode.Edit
    Public Property AdjustmentSettings As IAdjustmentSettings

    Public Property Mode() As EnumsAndHelp.KineticsAffinityMode
        Get
            Return _mode
        End Get
        Set(ByVal value As EnumsAndHelp.KineticsAffinityMode)
            ' Re-assigning the same mode does nothing. Menu visibility is only touched on a real
            ' change, and no redisplay happens here.
            If value <> _mode Then
                _mode = value

                'Update visibility of mode-related menu
                Dim visible = (value = EnumsAndHelp.KineticsAffinityMode.KineticScreen)
                ' The components and check-kinetic-data items and their separator are visible only
                ' in KineticScreen. Whether they are enabled is decided separately in Display.
                Util.SetVisibility(_checkKineticDataMenuItem, visible)
                Util.SetVisibility(_componentsMenuItem, visible)
                Util.SetVisibility(_toolsSeparator, visible)
            End If
        End Set
    End Property

    Public Property Model() As ModelFit
        Get
            Return _model
        End Get
        Set(ByVal value As ModelFit)
            ' A non-null model runs the full refresh: hide the placeholder, sync the KD indicator,
            ' Display with scrollbar reset, relayout, repaint. A null model only shows the empty
            ' placeholder and leaves the other controls as they were.
            _model = value
            If Not value Is Nothing Then
                _emptyPanel.Visible = False
                ' Runs before Display so that ModelAffinity.DisplayResultIndicators already
                ' matches the setting when DisplayResults draws.
                SyncDisplayResultIndicatorsCustomMenuAndModel()
                Display(True)
                LayoutContents()
                Invalidate()
            Else
                _emptyPanel.Visible = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until LoadAreaStateFromSettings is called. The settings helpers return early
    ''' while it is Nothing.
    ''' </summary>
    Private Property DetailsViewSettings As IDetailsViewSettings

    Private Property IsInitializing As Boolean = True

    Private Property IncludedCurvesCaption As String

    Public Sub New()
        InitializeComponent()

        'Initialize the chart used for display
        _chartUpper.Init("", "", "", "", False)
        ' The lower, blanks and residuals charts always plot time in s against response in RU. The
        ' upper chart starts unlabelled because its axes depend on the mode.
        _chartLower.Init("Time", "s", "Response", "RU", False)
        _chartBlanks.Init("Time", "s", "Response", "RU", False)
        _resultAndParametersControl.ResidualsChart.Init("Time", "s", "Response", "RU", False)
        IncludedCurvesCaption = hdrIncludedControls.Caption
        includedCurvesControl.Init(EnumsAndHelp.WizardGridMode.SelectCurves)

        'Initialize the meny for selecting the accept it
        DoneToolStripMenuItem.DropDown.AutoSize = False
        DoneToolStripMenuItem.DropDown.Width = 27

        _resultAndParametersControl.Init()
        ToolStrip1.Renderer = New ScreeningToolStripRenderer

        IsInitializing = False

        ' the text label is visible by default; since autoscaling code will modify the dimensions
        ' of the panel, capture the dimensions of the label
        _emptyPanel.SetBounds(0, 0, Width, Height)
    End Sub

    ''' <summary>
    ''' Results are drawn on the upper chart in both affinity modes and on the lower chart
    ''' otherwise, whereas Sensogram always returns the lower chart.
    ''' </summary>
    Public ReadOnly Property Chart As KinChartControl Implements IKineticAndAffinityFitView.Chart
        Get
            If Mode = EnumsAndHelp.KineticsAffinityMode.Affinity Or Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
                Return _chartUpper
            Else
                Return _chartLower
            End If
        End Get
    End Property

    Public ReadOnly Property Sensogram As KinChartControl Implements IKineticAndAffinityFitView.Sensogram
        Get
            Return _chartLower
        End Get
    End Property

    Public ReadOnly Property ParametersGrid As Syncfusion.Windows.Forms.Grid.GridControl Implements IKineticAndAffinityFitView.ParametersGrid
        Get
            Return _resultAndParametersControl.ParametersGrid
        End Get
    End Property

    Public ReadOnly Property ReportGrid As Syncfusion.Windows.Forms.Grid.GridControl Implements IKineticAndAffinityFitView.ReportGrid
        Get
            Return _resultAndParametersControl.ReportGrid
        End Get
    End Property

    Public ReadOnly Property ResidualsChart As KinChartControl Implements IKineticAndAffinityFitView.ResidualsChart
        Get
            Return _resultAndParametersControl.ResidualsChart
        End Get
    End Property

    Public ReadOnly Property QCResultControl(index As Integer) As QCResultControl Implements IKineticAndAffinityFitView.QCResultControl
        Get
            Return _resultAndParametersControl.QCResultControl(index)
        End Get
    End Property

    Public WriteOnly Property ShowQCTabPage As Boolean Implements IKineticAndAffinityFitView.ShowQCTabPage
        Set(value As Boolean)
            _resultAndParametersControl.ShowQCTabPage = value
        End Set
    End Property

    Public WriteOnly Property ShowResidualsTab As Boolean Implements IKineticAndAffinityFitView.ShowResidualsTab
        Set(value As Boolean)
            _resultAndParametersControl.ShowResidualsTab = value
        End Set
    End Property

    ''' <summary>
    ''' Only Kinetics and Affinity relabel the upper X axis. In AffinityScreen, Display
    ''' re-initialises the upper chart with concentration axes, and other modes keep their current
    ''' labels.
    ''' </summary>
    Public Sub SetChartMode(mode As EnumsAndHelp.KineticsAffinityMode) Implements IKineticAndAffinityFitView.SetChartMode
        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                _chartUpper.SetXAxisLabels("Time", "s")
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                _chartUpper.SetXAxisLabels("Concentration", "M")
        End Select
    End Sub

    Public ReadOnly Property ExportDataGrid As Syncfusion.Windows.Forms.Grid.GridControl Implements IKineticAndAffinityFitView.ExportDataGrid
        Get
            Return _resultAndParametersControl.ExportDataGrid
        End Get
    End Property

    ''' <summary>
    ''' Shadows the Control method so the interface can obtain a Graphics for this control.
    ''' </summary>
    Public Shadows Function CreateGraphics() As Graphics Implements IKineticAndAffinityFitView.CreateGraphics
        Return MyBase.CreateGraphics
    End Function

    Public Sub ShowExportDataGrid(show As Boolean) Implements IKineticAndAffinityFitView.ShowExportDataGrid
        _resultAndParametersControl.ShowExportDataTab(show)
    End Sub

    ''' <summary>
    ''' Updates the item without loosing status 
    ''' </summary>
    ''' <param name="type">Type of update. Changes the GUI</param>
    ''' <remarks></remarks>
    Public Sub UpdateItem(ByVal type As Solrato.S200.Evaluation.EvaluationManagement.UpdateType)
        ' Requires a non-null _model and returns when it has no results. Flags are tested with
        ' bitwise And. For example, SubstanceAmount alone redraws only in KineticScreen, while
        ' ResultChanged redraws in every mode.
        If Not _model.HasResults Then Return

        If ((type And UpdateType.ResultChanged) > 0) OrElse ((type And UpdateType.SubstanceAmount) > 0 AndAlso Mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen) Then
            _model.ModelBase.DisplayResults(Me)
        End If
    End Sub

#Region "Display curves"
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The message panel is centred horizontally at y = 100. BoundsSpecified.Location makes the
        ' zero width and height arguments ignored; for example, a 600 px panel and a 200 px
        ' message give x = 200.
        MyBase.OnResize(e)

        'Set the emtyText to the center
        _emptyMessagePanel.SetBounds((_emptyPanel.Width - _emptyMessagePanel.Width) \ 2, 100, 0, 0, BoundsSpecified.Location)

        LayoutContents()
    End Sub

    Private Sub UpdateGrid(Optional ByVal resetScrollbars As Boolean = False)
        Dim showSettingsRequired As Boolean = (ViewMode = ScreeningViewMode.Results) OrElse _model.FitStatus = FitStatus.Accepted            ' Use setting from Model as default when in Edit mode
        ' The grid is pointed at the current model's curve set before it rebuilds, so a new Model
        ' always shows its own curves.
        includedCurvesControl.CurveSet = _model.CurveSet
        includedCurvesControl.UpdateGrid(showSettingsRequired, resetScrollbars)
    End Sub

    ''' <summary>
    ''' Order matters: labels and titles, menu enabling, charts, the model selector, results,
    ''' blanks, copy titles, the grid, then status and menus. The status and menu steps read Model
    ''' state that the earlier steps do not change. A missing Model fails at its first access.
    ''' </summary>
    Private Sub Display(Optional ByVal resetScrollBars As Boolean = False)
        ' The caption is set only in KineticScreen; other modes keep whatever caption the header
        ' already has.
        If Mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then hdrConcentrationResponse.Caption = "Fitted curves"

        _sampleLabel.Text = Model.Sample
        ' An empty ligand is shown as "N/A", which AssignTitleForCopy treats the same as empty.
        _ligandLabel.Text = If(String.IsNullOrEmpty(Model.Ligand), "N/A", Model.Ligand)

        If Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            _chartUpper.Title = _model.Message
        Else
            _chartLower.Title = _model.Message
        End If

        'Get component and QC data if kinetic
        If Mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen AndAlso Model.HasResults Then
            ' Components can be viewed only for the multiple-Rmax kinetic model type. The CType on
            ' the next line requires ModelBase to be a ModelKinetics whenever KineticScreen has
            ' results, and throws otherwise.
            _componentsMenuItem.Enabled = Model.ModelBase.SolratoMathModelType = Solrato.Math.MathModelType.KineticsRmaxMultipleRmax
            _checkKineticDataMenuItem.Enabled = CType(Model.ModelBase, ModelKinetics).HasQC()

        Else 'If not kinetic disable components and check kinetic data buttons
            _componentsMenuItem.Enabled = False
            _checkKineticDataMenuItem.Enabled = False
        End If

        If Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            ' BeginUpdate and EndUpdate bracket the clear, re-init and fill, so the upper chart is
            ' redrawn once with Conc/M against Response/RU axes.
            _chartUpper.BeginUpdate()
            _chartUpper.Clear()
            _chartUpper.Init("Conc", "M", "Response", "RU", False)
            _model.CurveSet.DisplayRptResponseVsMolarConcentration(_chartUpper)
            _chartUpper.EndUpdate()
        End If

        ' Display lower chart w/sensogram
        If Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            ' In AffinityScreen the sensorgram is filled here, because DisplayResults then draws
            ' on the upper chart through Chart.
            UpdateLowerChart()
        End If

        _modelControl.ViewMode = ViewMode
        _modelControl.ModelFit = Model
        _modelControl.AdjustmentSettings = AdjustmentSettings
        _modelControl.Display()

        ' With results, the model base fills charts and grids through this view. Without results,
        ' the lower chart shows the raw curves and Accept is disabled, since there is no fit to
        ' accept.
        If _model.HasResults Then
            _model.ModelBase.DisplayResults(Me)
        Else
            UpdateLowerChart()
            AcceptedToolStripMenuItem.Enabled = False
        End If

        ' The blanks chart is refreshed in every mode and in both the results and no-results
        ' cases.
        UpdateBlanksChart()

        'Assign title for copy
        AssignTitleForCopy(_chartUpper)
        AssignTitleForCopy(_chartLower)
        AssignTitleForCopy(_chartBlanks)
        AssignTitleForCopy(_resultAndParametersControl.ResidualsChart)

        UpdateGrid(resetScrollBars)

        UpdateFitStatusInGuiAccordingToFit()

        UpdateMenuItems()
    End Sub

    Private Sub UpdateMenuItems()
        If _model.FitStatus = FitStatus.Accepted Then
            _selectDataMenuItem.Enabled = False
            _adjustMenuItem.Enabled = False
        Else
            _selectDataMenuItem.Enabled = True

            ' Enable adjust menu item only if all Models can be adjusted, otherwise the interactive dialog will cause
            ' problems if it's used to adjust some Models but not all.
            _adjustMenuItem.Enabled = (CInt(ViewMode) = 0) AndAlso (Not Model Is Nothing) AndAlso (Model.CurveSet.MaxNoInjections = 1)
        End If
    End Sub

    Private Sub UpdateLowerChart()
        _chartLower.BeginUpdate()
        _chartLower.Clear()
        ' Differs from UpdateBlanksChart only in its last two DisplayInChart flags, which are
        ' swapped. Both clear the chart inside BeginUpdate/EndUpdate before drawing.
        _model.CurveSet.DisplayInChart(_chartLower, (Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen), False, True)
        _chartLower.EndUpdate()
    End Sub

    Private Sub UpdateBlanksChart()
        _chartBlanks.BeginUpdate()
        _chartBlanks.Clear()
        _model.CurveSet.DisplayInChart(_chartBlanks, (Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen), True, False)
        _chartBlanks.EndUpdate()
    End Sub

    ''' <summary>
    ''' Builds the copy title from sample and ligand. For example, sample "S1" with ligand "L2"
    ''' gives "S1/L2", while an empty or "N/A" ligand gives just "S1".
    ''' </summary>
    Private Sub AssignTitleForCopy(ByVal chart As KinChartControl)
        Dim title As String = _model.Sample
        If Not String.IsNullOrEmpty(_model.Ligand) AndAlso Not String.Equals(_model.Ligand, "N/A") Then
            title += "/" + _model.Ligand
        End If
        chart.TitleForCopy = title
    End Sub

    Private Sub LayoutContents()
        ' The top offset is the 25 px above the model selector, plus its height, plus a 4 px gap;
        ' all areas start below it.
        Dim topDistance As Integer = 25 + _modelControl.Height + 4

        Dim _STANDARD_AREA_DISTANCE = 0
        ' Counts visible headers: sensorgram, blanks and included curves always show, and the
        ' results and concentration-response headers are added below when shown.
        Dim _ACCOMODATION_FOR_HEADERS = 3

        Dim isResultVisible = False, hasToDisplayConcentrationResponse = False

        If Not Model Is Nothing Then
            If Model.HasResults Then
                isResultVisible = True
                _ACCOMODATION_FOR_HEADERS += 1
            End If
        End If

        If Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            hasToDisplayConcentrationResponse = True
            _ACCOMODATION_FOR_HEADERS += 1
        End If

        Dim numberOfExpandedAreas As Integer
        ' Expanded flags of hidden areas are masked out so that a hidden area does not take a
        ' share of the height. The non-short-circuit And is fine here because both operands are
        ' plain Booleans.
        numberOfExpandedAreas = If(hasToDisplayConcentrationResponse And hdrConcentrationResponse.IsExpanded, 1, 0) +
            If(hdrBlanks.IsExpanded, 1, 0) +
            If(hdrSensorgram.IsExpanded, 1, 0) +
            If(hdrIncludedControls.IsExpanded, 1, 0) +
            If(isResultVisible And hdrResultParameters.IsExpanded, 1, 0)

        Dim availableExpandableAreasHeight As Integer = Height
        Dim heightOfAHeader As Integer = _HEADER_HEIGHT

        'used as a minimal distance between expanded areas.
        'NOTE For this code to work we assume that the header will have same distance from area
        Dim expandedAreasSeparation As Integer = 0

        Dim expandedHeight As Integer
        If (numberOfExpandedAreas > 0) Then
            ' Height left after the headers and top offset is split evenly among expanded
            ' areas. Example: Height 886, 4 headers of 30, top 67, 4 expanded areas gives (886
            ' - 120 - 67) \ 4 = 174. System.Math.Max keeps a small control from producing negative
            ' heights, and the count check avoids division by zero.
            expandedHeight = System.Math.Max(0, availableExpandableAreasHeight - (heightOfAHeader * _ACCOMODATION_FOR_HEADERS) - expandedAreasSeparation * (_ACCOMODATION_FOR_HEADERS * 2 + 1) - topDistance) \ numberOfExpandedAreas
        Else
            expandedHeight = 0
        End If

        ' The separation is 0, so every top += expandedAreasSeparation below leaves top unchanged.
        ' Stacking comes from LayoutControl advancing top by each control's height.
        Dim top As Integer = _STANDARD_AREA_DISTANCE + expandedAreasSeparation + topDistance

        If hasToDisplayConcentrationResponse Then
            HideOrShowUpperChart(True)

            LayoutControl(hdrConcentrationResponse, top, heightOfAHeader)
            top += expandedAreasSeparation
            ' A collapsed area gets height 0, so the next header sits directly under this one.
            LayoutControl(_chartUpper, top, If(hdrConcentrationResponse.IsExpanded, expandedHeight, 0))
            top += expandedAreasSeparation
        Else
            HideOrShowUpperChart(False)
        End If

        'Sensogram
        LayoutControl(hdrSensorgram, top, heightOfAHeader)
        top += expandedAreasSeparation
        LayoutControl(_chartLower, top, If(hdrSensorgram.IsExpanded, expandedHeight, 0))
        top += expandedAreasSeparation

        'Blanks
        LayoutControl(hdrBlanks, top, heightOfAHeader)
        top += expandedAreasSeparation
        LayoutControl(_chartBlanks, top, If(hdrBlanks.IsExpanded, expandedHeight, 0))
        top += expandedAreasSeparation

        'Included Curves controll
        LayoutControl(hdrIncludedControls, top, heightOfAHeader)
        top += expandedAreasSeparation
        LayoutControl(_includedCurvesPanel, top, If(hdrIncludedControls.IsExpanded, expandedHeight, 0))
        top += expandedAreasSeparation

        'Results and Parameters 
        If isResultVisible Then
            HideOrShowResultsArea(True)

            LayoutControl(hdrResultParameters, top, heightOfAHeader)
            top += expandedAreasSeparation
            LayoutControl(_resultAndParametersControl, top, If(hdrResultParameters.IsExpanded, expandedHeight, 0))
            top += expandedAreasSeparation
        Else
            HideOrShowResultsArea(False)
        End If
    End Sub


    Private Sub HideOrShowUpperChart(isVisible As Boolean)
        hdrConcentrationResponse.Visible = isVisible
        _chartUpper.Visible = isVisible
    End Sub

    Private Sub HideOrShowResultsArea(isVisible As Boolean)
        hdrResultParameters.Visible = isVisible
        _resultAndParametersControl.Visible = isVisible
    End Sub

    ''' <summary>
    ''' top is ByRef and is advanced by the height, so consecutive calls stack controls downward.
    ''' Anchor is cleared while the bounds are set and restored to all four sides afterwards, so
    ''' controls stretch with the parent until the next layout pass.
    ''' </summary>
    Private Sub LayoutControl(ctrl As Control, ByRef top As Integer, height As Integer)
        ctrl.Anchor = AnchorStyles.None
        ctrl.Top = top
        ctrl.Height = height
        ctrl.Left = 0
        ctrl.Width = Width
        ctrl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        top += height
    End Sub

    ''' <summary>
    ''' Does nothing until settings are loaded. The menu check is set only in the affinity modes,
    ''' and the model flag only when ModelBase is a ModelAffinity. Only the chart menu handler asks
    ''' for a redraw.
    ''' </summary>
    Private Sub SyncDisplayResultIndicatorsCustomMenuAndModel(Optional ByVal triggerDisplayUpdate As Boolean = False)
        If DetailsViewSettings Is Nothing Then Return
        Dim isDisplaying = DetailsViewSettings.DisplayResultIndicatorsInChart
        If Mode = EnumsAndHelp.KineticsAffinityMode.Affinity Or Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            _chartUpper.SetChartCustomMenuChecked(_DISPLAY_RESULT_INDICATORS, isDisplaying)
        End If

        If Not Model Is Nothing Then
            If TypeOf (Model.ModelBase) Is ModelAffinity Then
                CType(Model.ModelBase, ModelAffinity).DisplayResultIndicators = isDisplaying
            End If
        End If

        If triggerDisplayUpdate Then
            Display(False)
        End If
    End Sub

#End Region

#Region "State handling"

    ''' <summary>
    ''' Entry point for the owner. It stores the settings, applies the expander states, syncs the KD
    ''' indicator and relays out. Mode should already be set, because the KD menu item is added only
    ''' in the affinity modes.
    ''' </summary>
    Friend Sub LoadAreaStateFromSettings(viewSettings As IDetailsViewSettings)
        DetailsViewSettings = viewSettings
        LoadAreaStateFromSettings()
        SyncDisplayResultIndicatorsCustomMenuAndModel()
        LayoutContents()
    End Sub

    Private Sub LoadAreaStateFromSettings()
        If DetailsViewSettings Is Nothing Then Return

        'load settings
        hdrConcentrationResponse.IsExpanded = DetailsViewSettings.ConcentrationResponceExpanderSettings.IsExpanded
        hdrSensorgram.IsExpanded = DetailsViewSettings.SensorgramExpanderSetting.IsExpanded
        hdrBlanks.IsExpanded = DetailsViewSettings.BlanksExpanderSetting.IsExpanded
        hdrIncludedControls.IsExpanded = DetailsViewSettings.IncludedCurvesExpanderSettings.IsExpanded
        hdrResultParameters.IsExpanded = DetailsViewSettings.ReportResultExpanderSettings.IsExpanded

        If Mode = EnumsAndHelp.KineticsAffinityMode.Affinity Or Mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen Then
            ' The "Display KD" item exists only if this ran with settings present in an affinity
            ' mode. That is why the handler for this ID can rely on DetailsViewSettings being set.
            _chartUpper.AddChartCustomMenuItem("Display KD", _DISPLAY_RESULT_INDICATORS, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Writes all five expander states back, including those of areas currently hidden.
    ''' </summary>
    Private Sub SaveAreaStateToSettings()
        If DetailsViewSettings Is Nothing Then Return

        DetailsViewSettings.ConcentrationResponceExpanderSettings.IsExpanded = hdrConcentrationResponse.IsExpanded
        DetailsViewSettings.SensorgramExpanderSetting.IsExpanded = hdrSensorgram.IsExpanded
        DetailsViewSettings.BlanksExpanderSetting.IsExpanded = hdrBlanks.IsExpanded
        DetailsViewSettings.IncludedCurvesExpanderSettings.IsExpanded = hdrIncludedControls.IsExpanded
        DetailsViewSettings.ReportResultExpanderSettings.IsExpanded = hdrResultParameters.IsExpanded
    End Sub

#End Region

#Region "ToolStrip menu"

    ''' <summary>
    ''' Shared handler for the four status items. It copies the chosen item's image and text to the
    ''' split button, applies the mapped status to the model, then refreshes the model selector,
    ''' status display, menus and grid before notifying the owner. Failures are shown in a dialog
    ''' owned by the parent form.
    ''' </summary>
    Private Sub ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcludedToolStripMenuItem.Click, ClearedToolStripMenuItem.Click, AcceptedToolStripMenuItem.Click, FlaggedToolStripMenuItem.Click
        Try
            Dim item As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)

            DoneToolStripMenuItem.Image = item.Image
            DoneToolStripMenuItem.Text = item.Text

            'Change the item status to the selected status
            Dim change As FitStatus = DetermineChange(item)
            If Not Model Is Nothing Then Model.ChangeFitStatus(change)

            _modelControl.Display()
            'Update the GUI according to the status
            UpdateFitStatusInGuiAccordingToFit()

            UpdateMenuItems()

            UpdateGrid()

            RaiseEvent CurrentItemStatusChanged(Me, New CurrentItemChangedEventArgs(Model))
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Matches the sender by reference. Excluded maps to Rejected, and a sender that is none of the
    ''' four items yields None.
    ''' </summary>
    Private Function DetermineChange(ByVal item As System.Windows.Forms.ToolStripMenuItem) As FitStatus
        Dim change As FitStatus = FitStatus.None

        If Object.Equals(item, AcceptedToolStripMenuItem) Then
            change = FitStatus.Accepted
        End If

        If Object.Equals(item, FlaggedToolStripMenuItem) Then
            change = FitStatus.Flagged
        End If

        If Object.Equals(item, ClearedToolStripMenuItem) Then
            change = FitStatus.Cleared
        End If

        If Object.Equals(item, ExcludedToolStripMenuItem) Then
            change = FitStatus.Rejected
        End If

        Return change
    End Function

    ''' <summary>
    ''' Priority is not included, then accepted, then flagged, then cleared. For example, a fit that
    ''' is included, accepted and flagged shows Accepted. The item for the current status is
    ''' disabled so it cannot be chosen again. In Results view all four are disabled, and Accept is
    ''' also disabled when there are no results.
    ''' </summary>
    Public Sub UpdateFitStatusInGuiAccordingToFit()
        If Model Is Nothing Then Return
        _chartLower.Invalidate()
        _chartUpper.Invalidate()

        Dim resultMode As Boolean = ViewMode = ScreeningViewMode.Results

        ClearedToolStripMenuItem.Enabled = Not resultMode
        FlaggedToolStripMenuItem.Enabled = Not resultMode
        AcceptedToolStripMenuItem.Enabled = Not resultMode
        ExcludedToolStripMenuItem.Enabled = Not resultMode


        If Not Model.HasResults Then
            AcceptedToolStripMenuItem.Enabled = False
        End If

        If Not Model.Included Then
            DoneToolStripMenuItem.Image = ExcludedToolStripMenuItem.Image
            DoneToolStripMenuItem.Text = ExcludedToolStripMenuItem.Text
            DoneToolStripMenuItem.ForeColor = ExcludedToolStripMenuItem.ForeColor
            ExcludedToolStripMenuItem.Enabled = False
            SetCheckedStatus()
        ElseIf Model.IsAccepted Then
            DoneToolStripMenuItem.Image = AcceptedToolStripMenuItem.Image
            DoneToolStripMenuItem.Text = AcceptedToolStripMenuItem.Text
            DoneToolStripMenuItem.ForeColor = AcceptedToolStripMenuItem.ForeColor
            AcceptedToolStripMenuItem.Enabled = False
            SetCheckedStatus()
        ElseIf Model.IsFlagged Then
            DoneToolStripMenuItem.Image = FlaggedToolStripMenuItem.Image
            DoneToolStripMenuItem.Text = FlaggedToolStripMenuItem.Text
            DoneToolStripMenuItem.ForeColor = FlaggedToolStripMenuItem.ForeColor
            FlaggedToolStripMenuItem.Enabled = False
            SetCheckedStatus()
        Else
            DoneToolStripMenuItem.Image = ClearedToolStripMenuItem.Image
            DoneToolStripMenuItem.Text = ClearedToolStripMenuItem.Text
            DoneToolStripMenuItem.ForeColor = ClearedToolStripMenuItem.ForeColor
            ClearedToolStripMenuItem.Enabled = False
            SetCheckedStatus()
        End If
    End Sub

    Private Sub SetCheckedStatus()
        ' Checked is derived from the model's status, with the same priority as the caller
        ' uses.
        ExcludedToolStripMenuItem.Checked = Not Model.Included
        ClearedToolStripMenuItem.Checked = Model.Included AndAlso Not Model.IsAccepted AndAlso Not Model.IsFlagged
        FlaggedToolStripMenuItem.Checked = Model.Included AndAlso Not Model.IsAccepted AndAlso Model.IsFlagged
        AcceptedToolStripMenuItem.Checked = Model.Included AndAlso Model.IsAccepted
    End Sub

    Private Function CreateAdjustSettingsList() As List(Of AdjustInjectionSettings)
        ' This function will create a list of settings that parallels the Model's CurveSet by
        ' making a copy of each SubSet in the Model's CurveSet in a AdjustInjectionSettings object
        ' which also contains the default values.

        Dim settingsList As New List(Of AdjustInjectionSettings)
        Dim result As List(Of AdjustInjectionSettings)

        Try
            For index As Integer = 0 To _model.CurveSet.NoSubsets - 1
                Dim newSettings As New AdjustInjectionSettings()
                Try
                    newSettings.SubSet = _model.CurveSet.GetSubset(index).Copy(False)
                    settingsList.Add(newSettings)
                    Dim settings As AdjustInjectionSettings = newSettings
                    ' Once the copy is in the list, newSettings is cleared so the inner Finally
                    ' disposes the copied subset only when it never reached the list.
                    newSettings = Nothing

                    With settings
                        .StartAdjustment = .SubSet.InjectionStartAdjustment
                        .StopAdjustment = .SubSet.InjectionStopAdjustment

                        ' The copy's adjustments are saved into StartAdjustment and
                        ' StopAdjustment, then zeroed. OriginalStop is therefore the average stop
                        ' time of the unadjusted injection at index 0, and NaN when the stop times
                        ' differ too much to be valid.
                        .SubSet.UpdateInjectionStartAndStopAdjustment(0, 0)

                        .OriginalStart = 0
                        If .SubSet.IsMaxInjectionStopTimeDifferenceValid(0) Then
                            .OriginalStop = .SubSet.CalculateAverageInjectionStopTime(0)
                        Else
                            .OriginalStop = Double.NaN
                        End If
                    End With
                Finally
                    If newSettings IsNot Nothing Then
                        newSettings.SubSet.Dispose()
                    End If
                End Try
            Next

            result = settingsList
            ' Ownership of every copied subset passes to the caller, who must dispose them, as
            ' _adjustMenuItem_Click does in its Finally block.
            settingsList = Nothing
        Finally
            ' Dispose the copied sub sets if the list could not be completed
            If settingsList IsNot Nothing Then
                For Each settings In settingsList
                    settings.SubSet.Dispose()
                Next
            End If
        End Try

        Return result
    End Function

#End Region


    ''' <summary>
    ''' Reads the check mark before toggling and stores the inverse. For example, checked true
    ''' writes false, and the sync then unchecks the item, clears the model flag and redraws through
    ''' Display(False). The item exists only after settings were loaded, so DetailsViewSettings is
    ''' set when it fires.
    ''' </summary>
    Private Sub HandleChartCustomMenu(sender As Object, e As _DBchartEvents_CustomMenuEvent) Handles _chartUpper.CustomMenuClicked
        Try
            Select Case e.nID
                Case _DISPLAY_RESULT_INDICATORS
                    Dim isDisplaying = _chartUpper.IsChartCustomMenuChecked(_DISPLAY_RESULT_INDICATORS)
                    DetailsViewSettings.DisplayResultIndicatorsInChart = Not isDisplaying
                    SyncDisplayResultIndicatorsCustomMenuAndModel(True)
            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any expander toggle persists all five states and relays out, redistributing the height among
    ''' the areas now expanded.
    ''' </summary>
    Private Sub HandleHeaderStateChanged(sender As Object, eventArgs As ExpandedStateEventArgs) Handles hdrSensorgram.ExpandedStateChanged, hdrBlanks.ExpandedStateChanged, hdrConcentrationResponse.ExpandedStateChanged, hdrIncludedControls.ExpandedStateChanged, hdrResultParameters.ExpandedStateChanged
        Try
            SaveAreaStateToSettings()
            LayoutContents()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the included curves invalidates every fit. The handler clears results when there
    ''' are any, recomputes blank subtraction, re-applies master cuts to each subset, updates the
    ''' report point, then tells the owner the fit was removed and redisplays.
    ''' </summary>
    Private Sub IncludedCurvesChanged(sender As Object, eventArgs As EventArgs) Handles includedCurvesControl.SelectionUpdated, includedCurvesControl.MultipleSelectionUpdated
        Try
            If _model.HasAnyResults Then
                _model.ClearResultsForAllModels()
            End If
            _model.UpdateBlankSubtraction()

            For Each subSet As SampleSubSetItem In _model.CurveSet
                MasterCutSettings.CutMasterAndDetail(subSet, Nothing, Nothing)
            Next

            _model.UpdateReportPoint()

            RaiseEvent CurrentItemFitRemoved(Me, New CurrentItemChangedEventArgs(Model))

            Display()
            LayoutContents()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _componentsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _componentsMenuItem.Click
        Try
            'Get current model base, can only exist on result and if kinetic
            Dim modelKinetic As ModelKinetics = TryCast(Model.ModelBase, ModelKinetics)
            If Not Model.HasResults OrElse modelKinetic Is Nothing Then Exit Sub

            Using dlg As New ComponentsDialog
                dlg.DoModal(FindForm(), modelKinetic)
            End Using
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _checkKineticDataMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _checkKineticDataMenuItem.Click
        Try
            'Get current model base, can only exist on result and if kinetic
            Dim modelKinetic As ModelKinetics = TryCast(Model.ModelBase, ModelKinetics)
            If Not Model.HasResults OrElse modelKinetic Is Nothing Then Exit Sub

            Using dlg As New CheckKineticDataDialog
                dlg.DoModal(FindForm(), modelKinetic, Model.CurveSet)
            End Using
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _selectDataMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _selectDataMenuItem.Click
        ' The dialog edits cutSettings and a copy of the curves. Each copied curve is prepared,
        ' master-cut, and has its detail cut stack emptied, so the dialog starts from master-cut
        ' data. The model's own subsets are recut only after OK, subset i with
        ' cutSettings.GetCuts(i), followed by clearing all results.
        Try
            'Create cutSetting
            Dim cutSettings As ICutSettings = Model.GetCutSettings(EnumsAndHelp.CutType.Detail)
            Using dlg As New DetailsCutDialog
                Using curveClone As CurveSetItem = Model.CurveSet.Copy(True)
                    'Cut the clone to prepare it for the cutdialog
                    For Each subset As SampleSubSetItem In curveClone
                        For Each itm As KinCurveItem In subset

                            itm.PrepareForCut()
                        Next
                        subset.GetCutHandler(EnumsAndHelp.CutType.Master).Cut()
                        subset.GetCutHandler(EnumsAndHelp.CutType.Detail).CutStack.Clear()
                    Next

                    'If we haven't had ok, exit
                    If dlg.DoModal(FindForm(), ViewMode = ScreeningViewMode.Results, cutSettings, curveClone) <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                    'Save
                    dlg.SaveSettings(cutSettings)
                End Using
            End Using
            'Cut-detached curve with the new settings
            For i = 0 To Model.CurveSet.NoSubsets - 1
                ' Applies the saved detail cuts by subset index, so GetCuts(i) must line up with
                ' GetSubset(i).
                MasterCutSettings.CutMasterAndDetail(Model.CurveSet.GetSubset(i), Nothing, cutSettings.GetCuts(i))
            Next
            Model.ClearResultsForAllModels()
            Model.UpdateReportPoint()

            RaiseEvent CutChanged(Me, New CurrentItemChangedEventArgs(Model))

            Display()
            LayoutContents()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _adjustMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _adjustMenuItem.Click
        Try
            ' The settings list parallels the subsets by index, and on OK entry index is applied
            ' to subset index. The Finally disposes every copied subset on OK, on Cancel (Exit Sub
            ' still runs it) and on failure.
            Dim adjustSettingsList = CreateAdjustSettingsList()
            Try
                Dim dlgResult As DialogResult
                Using dlg As New AdjustInjectionStartDialog
                    dlgResult = dlg.DoModal(FindForm(), adjustSettingsList)
                End Using

                If dlgResult <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                For index As Integer = 0 To _model.CurveSet.NoSubsets - 1
                    Dim sourceSubSet = _model.CurveSet.GetSubset(index),
                        settings = adjustSettingsList(index)

                    ' Only the edited start and stop adjustments are copied back; the real subsets
                    ' are never replaced by the dialog's copies.
                    sourceSubSet.UpdateInjectionStartAndStopAdjustment(settings.StartAdjustment, settings.StopAdjustment)
                Next

                _model.ClearResultsForAllModels()
                _model.UpdateReportPoint()

                RaiseEvent InjectionEventsChanged(Me, New CurrentItemChangedEventArgs(Model))

                Display()
                LayoutContents()
            Finally
                ' Dispose the curve sets of the Settings
                For Each settings In adjustSettingsList
                    settings.SubSet.Dispose()
                Next
            End Try
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub DoneToolStripMenuItem_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles DoneToolStripMenuItem.ButtonClick
        Try
            ' The drop-down opens only when ViewMode's underlying value is 0, the same test that
            ' gates the adjust menu item.
            If CInt(ViewMode) = 0 Then
                DoneToolStripMenuItem.DropDown.Show()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub


    Private Sub _modelControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _modelControl.SelectedIndexChanged
        Try
            ' Notifies the owner, then redraws everything for the model base just selected in
            ' _modelControl.
            RaiseEvent ModelBaseChanged(Me, New CurrentItemChangedEventArgs(Model))

            Display()
            LayoutContents()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub
End Class
