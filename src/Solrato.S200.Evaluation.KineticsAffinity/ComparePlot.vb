' Base user control that wraps a chart: it turns PlotItem values into coloured chart points and
' plots them, optionally draws text labels at the same coordinates, marks one selected point with
' a circle, and shows tooltips while the mouse hovers. Derived views supply the interactive
' behaviour by overriding the empty mouse-down, scale-change, custom-menu and label hooks. The
' private chart event handlers only forward to those hooks, and they report any exception in a
' dialog. Derived code stores the plotted items in PlotItems, and selection by ModelFit or by
' model id searches that collection for the item whose Tag is the fit. Labels come from
' PlotColumnSettings applied to those same fits, so PlotItems must be set before DrawLabels is
' called; results leave the control through events raised by the protected helpers.
Imports BchartLib
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.Windows.Forms.ReportControl

''' <summary>
''' Base class for Selectivity view and the Compare Tab.
''' </summary>
''' <remarks></remarks>
Public Class ComparePlot
    Inherits UserControl


#Region "++ Properties"
    'current/last selected point
    Dim _SelectedPoint As BchartLib.bcPointItem
    Protected Property SelectedPoint() As BchartLib.bcPointItem
        Get
            Return _SelectedPoint
        End Get
        Set(ByVal value As BchartLib.bcPointItem)
            _SelectedPoint = value
        End Set
    End Property

    Dim _LeftMouseButtonDown As Boolean
    ''' <summary>
    ''' While this is true, the mouse-move handler neither shows nor clears tooltips; the mouse-up
    ''' handler sets it back to false.
    ''' </summary>
    Protected Property LeftMouseButtonDown() As Boolean
        Get
            Return _LeftMouseButtonDown
        End Get
        Set(ByVal value As Boolean)
            _LeftMouseButtonDown = value
        End Set
    End Property

    ''' <summary>
    ''' Label-only points currently added to the chart. DrawLabels fills this list, and
    ''' RemoveAllLabels removes each entry from the chart and then empties the list, so it must hold
    ''' exactly the labels on the chart for removal to be complete.
    ''' </summary>
    Dim _DataPointLabels As New List(Of BchartLib.bcPointItem)
    Protected Property DataPointLabels() As List(Of BchartLib.bcPointItem)
        Get
            Return _DataPointLabels
        End Get
        Set(ByVal value As List(Of BchartLib.bcPointItem))
            _DataPointLabels = value
        End Set
    End Property

    Dim _PlotItems As IEnumerable(Of PlotItem)
    ''' <summary>
    ''' Selection and label drawing reach each fit through an item's Tag, and DrawLabels uses
    ''' DirectCast to ModelFit, so every Tag must be a ModelFit or Nothing or label drawing throws
    ''' an InvalidCastException.
    ''' </summary>
    Protected Property PlotItems() As IEnumerable(Of PlotItem)
        Get
            Return _PlotItems
        End Get
        Set(ByVal value As IEnumerable(Of PlotItem))
            _PlotItems = value
        End Set
    End Property

    Dim _PlotColumnSettings As IPlotColumnSettings
    Public Property PlotColumnSettings() As IPlotColumnSettings
        Get
            Return _PlotColumnSettings
        End Get
        Set(ByVal value As IPlotColumnSettings)
            _PlotColumnSettings = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes go through PlotColumnSettings; with no settings the property reads as false
    ''' and assignments are silently dropped.
    ''' </summary>
    Public Property DisplayDataLabels() As Boolean
        Get
            If PlotColumnSettings Is Nothing Then Return False
            Return PlotColumnSettings.DisplayDataPointLabels
        End Get
        Set(ByVal value As Boolean)
            If PlotColumnSettings Is Nothing Then Return
            PlotColumnSettings.DisplayDataPointLabels = value
        End Set
    End Property

    Dim _TooltipMgr As ToolTipManager
    Protected Property TooltipMgr() As ToolTipManager
        Get
            Return _TooltipMgr
        End Get
        Set(ByVal value As ToolTipManager)
            _TooltipMgr = value
        End Set
    End Property

    Dim _ZoomOutFactor As Double = 1.0
    Protected Property ZoomOutFactor() As Double
        Get
            Return _ZoomOutFactor
        End Get
        Set(ByVal value As Double)
            _ZoomOutFactor = value
        End Set
    End Property

    'we calculate the min and max here even though we could on the fly every time, but 
    'we would need to calculate this over and over again because we may find different min and max values for every new data set
    Dim _KaMin As Double = 100
    Protected Property KaMin() As Double
        Get
            Return _KaMin
        End Get
        Set(ByVal value As Double)
            _KaMin = value
        End Set
    End Property

    ''' <summary>
    ''' The default is 1000 * 1000 * 10, which is 10,000,000, against a minimum of 100.
    ''' </summary>
    Dim _KaMax As Double = 1000 * 1000 * 10
    Protected Property KaMax() As Double
        Get
            Return _KaMax
        End Get
        Set(ByVal value As Double)
            _KaMax = value
        End Set
    End Property

    Dim _KdMin As Double = 0.00001
    Protected Property KdMin() As Double
        Get
            Return _KdMin
        End Get
        Set(ByVal value As Double)
            _KdMin = value
        End Set
    End Property

    Dim _KdMax As Double = 1
    Protected Property KdMax() As Double
        Get
            Return _KdMax
        End Get
        Set(ByVal value As Double)
            _KdMax = value
        End Set
    End Property

    ''' <summary>
    ''' The default range spans 1e-10 to 0.01; SetAxis takes a min/max pair of this kind for the Y
    ''' axis.
    ''' </summary>
    Dim _KD_Min As Double = 0.0000000001
    Protected Property KD_Min() As Double
        Get
            Return _KD_Min
        End Get
        Set(ByVal value As Double)
            _KD_Min = value
        End Set
    End Property

    Dim _KD_Max As Double = 0.01
    Protected Property KD_Max() As Double
        Get
            Return _KD_Max
        End Get
        Set(ByVal value As Double)
            _KD_Max = value
        End Set
    End Property

#End Region


#Region "++ ChartExclude"
    Public Event ChartExclude As EventHandler(Of ModelFitEventArgs)
#End Region

#Region "++ ChartRestoreExcludedPoints"
    Public Event ChartRestoreExcludedPoints As EventHandler
#End Region

#Region "++ ChartNoPointSelected"
    Public Event ChartNoPointSelected As EventHandler
#End Region

#Region "++ ChartPointSelected"
    Public Event ChartPointSelected As EventHandler(Of ModelFitEventArgs)
#End Region

#Region "++ ChartPointViewDetails"
    Public Event ChartPointViewDetails As EventHandler(Of ModelFitEventArgs)
#End Region

#Region "++ ChartSettingsChanged"
    Public Event ChartSettingsChanged As EventHandler
#End Region


#Region "++ KinData"
    Dim _KinData As IKineticData
    ''' <summary>
    ''' SelectModelFit by id looks fits up here, so this must be set before that overload is called.
    ''' </summary>
    Public Property KinData() As IKineticData
        Get
            Return _KinData
        End Get
        Set(ByVal value As IKineticData)
            _KinData = value
        End Set
    End Property
#End Region

#Region "++ ChartType"
    Dim _ViewMode As ScreeningViewMode = ScreeningViewMode.Results
    Friend Property ViewMode() As ScreeningViewMode
        Get
            Return _ViewMode
        End Get
        Set(ByVal value As ScreeningViewMode)
            _ViewMode = value
        End Set
    End Property
#End Region

#Region "++ IsKineticsSummary"
    ''' <summary>
    ''' True as soon as any model fit in KinData is flagged as a kinetics summary; false when no
    ''' data is set or the fit list is empty.
    ''' </summary>
    Protected ReadOnly Property IsKineticsSummary() As Boolean
        Get
            If KinData Is Nothing Then Return False
            Return KinData.ModelFits.Any(Function(m) m.IsKineticsSummary)
        End Get
    End Property
#End Region


#Region "== Methods: Public Instance =="

    Public Sub New()
        InitializeComponent()
        ' The tooltip manager is created before any chart event can arrive, because the mouse-move
        ' handler uses it without a null check.
        TooltipMgr = ToolTipManager.Create()
        _chart.DlgGridlines = 1
    End Sub
#Region "-- == HandleChartMouseMoveEvent =="

    'Chart mouse move: show tooltip when appropriate
    'See VS 156934. The trick with the static variables prevents the tooltip to move ahead
    'of the point when the mouse moves fast. The reason for this behavior was investigated but never found 
    '(see last known changeset in SVN 93388 for details).
    Protected Overridable Sub HandleChartMouseMoveEvent(ByVal sender As System.Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent)

        Dim pt As BchartLib.bcPointItem
        ' Static locals in an instance method keep their values per control across calls; they
        ' start at Integer.MinValue, and this method never assigns them itself.
        Static tThisX As Integer = Integer.MinValue
        Static tThisY As Integer = Integer.MinValue

        ' try to find point instance at the mouse position 
        pt = ChartUtils.CoordinatesToPoint(e.x, e.y, _chart)
        If Not _LeftMouseButtonDown Then
            ' Is there a point close to current mouse position ?
            Dim sToolText As String = Nothing
            ' Hovering over a point that has no tooltip text leaves any existing tooltip in place;
            ' only empty space clears it.
            If pt IsNot Nothing Then
                If pt.TooltipText IsNot Nothing Then
                    sToolText = pt.TooltipText
                    If sToolText IsNot Nothing Then
                        TooltipMgr.SetAndPositionToolTip(sToolText, tThisX, tThisY, e.x, e.y, _chart)
                    End If
                End If
            Else
                TooltipMgr.ClearTooltip(_chart)
            End If
        End If
    End Sub

#End Region
#Region "-- Interface Methods"

    ''' <summary>
    ''' These hooks do nothing unless a derived view overrides them, so a plain ComparePlot ignores
    ''' clicks, scale changes and custom menu commands.
    ''' </summary>
    Protected Overridable Sub HandleChartMouseDownEvent(ByVal sender As System.Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent)
    End Sub

    Protected Overridable Sub HandleChartScaleChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Protected Overridable Sub HandleChartCustomMenu(ByVal sender As System.Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent)
    End Sub

#End Region
#Region "-- Plotting methods"
    ''' <summary>
    ''' An empty sequence returns 0.0 instead of letting Max throw; otherwise the result is the true
    ''' maximum even when all values are negative, e.g. Y values -3 and -1 give -1.
    ''' </summary>
    Protected Shared Function DetermineYMax(ByVal values As IEnumerable(Of PlotItem)) As Double
        Dim YMax As Double = 0.0
        If values.Any Then
            YMax = values.Select(Function(p) p.Y).Max
        End If
        Return YMax
    End Function

    Protected Shared Function DetermineXMax(ByVal values As IEnumerable(Of PlotItem)) As Double
        Dim xMax As Double = 0.0
        If values.Any Then
            xMax = values.Select(Function(p) p.X).Max
        End If
        Return xMax
    End Function

    ''' <summary>
    ''' Works the same way for the minimum: Y values 2 and 5 give 2, and no values give 0.0.
    ''' </summary>
    Protected Shared Function DetermineYMin(ByVal values As IEnumerable(Of PlotItem)) As Double
        Dim YMin As Double = 0.0
        If values.Any Then
            YMin = values.Select(Function(p) p.Y).Min
        End If
        Return YMin
    End Function
    ''' <summary>
    ''' Builds one chart point per PlotItem in input order, storing the item Id in ItemData so that
    ''' a point hit on the chart can be traced back to its item.
    ''' </summary>
    Protected Shared Function CreatePointItemsForTheChart(ByVal values As IEnumerable(Of PlotItem)) As BchartLib.bcPointItem()
        Dim res As New List(Of BchartLib.bcPointItem)
        Dim pointColor As UInt32
        Dim pi As BchartLib.bcPointItem
        For Each value In values
            ' ToWin32 gives a colour value with red in the low byte (Blue is 16711680, Black is
            ' 0); it is never negative, so the UInt32 conversion cannot overflow. Items that are
            ' not included are drawn black.
            pointColor = Convert.ToUInt32(ColorTranslator.ToWin32(Color.Blue))
            If Not value.IsIncluded Then
                pointColor = Convert.ToUInt32(ColorTranslator.ToWin32(Color.Black))
            End If
            pi = New bcPointItemClass
            pi.Style.Color = pointColor
            ' Narrowing to Single keeps about seven significant digits, e.g. 123456789 is plotted
            ' as 123456792.
            pi.x = CSng(value.X)
            pi.y = CSng(value.Y)
            pi.TooltipText = value.Text
            pi.Data.ItemData = value.Id
            res.Add(pi)
        Next
        Return res.ToArray
    End Function
    ''' <summary>
    ''' Nothing or an empty sequence is a no-op; otherwise the points are added one at a time
    ''' through the single-point overload.
    ''' </summary>
    Protected Shared Sub Plot(ByVal bcPoints As IEnumerable(Of BchartLib.bcPointItem), ByVal chart As AxBchartLib.AxBchart)
        If bcPoints Is Nothing OrElse Not bcPoints.Any Then Return
        For Each item In bcPoints
            Plot(item, chart)
        Next

    End Sub
    ''' <summary>
    ''' Data points and labels both go onto the chart through this call, and RemoveAllLabels undoes
    ''' it with cPointRemove on the same lChart handle.
    ''' </summary>
    Protected Shared Sub Plot(ByVal bcPoint As BchartLib.IbcPointItem, ByVal chart As AxBchartLib.AxBchart)
        BChart5.cPointAdd(chart.lChart, bcPoint)
    End Sub
    Protected Overridable Sub ShowStandardLabels(ByVal show As Boolean)
    End Sub

    ''' <summary>
    ''' The X axis runs from 0 to noOfSamples + 1, so 3 samples give an axis from 0 to 4; the Y axis
    ''' spans KDMin to KDMax.
    ''' </summary>
    Protected Shared Sub SetAxis(ByVal chart As AxBchartLib.AxBchart, ByVal noOfSamples As Integer, ByVal KDMax As Double, ByVal KDMin As Double)
        ChartUtils.SetAxisScale(chart, True, 0, noOfSamples + 1, 1, 5, 0, 0, True)
        ChartUtils.SetAxisScale(chart, False, KDMin, KDMax, 1, 10, 1, 0, False)
    End Sub
    ''' <summary>
    ''' This only removes the selection circle: SelectedPoint is left unchanged and no event is
    ''' raised.
    ''' </summary>
    Public Sub Deselect()
        ChartUtils.RemoveCircle(_chart)
    End Sub
    ''' <summary>
    ''' The previous circle is always removed first, so passing Nothing simply deselects.
    ''' </summary>
    Public Shared Sub SelectModelFit(ByVal chart As AxBchartLib.AxBchart, ByVal plotItem As PlotItem)
        ChartUtils.RemoveCircle(chart)
        If plotItem IsNot Nothing Then
            ChartUtils.ShowCircleAtPoint(chart, plotItem.X, plotItem.Y)
        End If
    End Sub

    Public Sub SelectModelFit(ByVal fit As ModelFit)
        Dim plotItem As PlotItem = Nothing
        If fit IsNot Nothing AndAlso PlotItems IsNot Nothing AndAlso PlotItems.Any Then
            ' Tag is matched by reference, so a fit that is equal in value but is a different
            ' instance finds no item, and the call then only clears the circle.
            plotItem = PlotItems.FirstOrDefault(Function(p) p.Tag Is fit)
        End If
        SelectModelFit(_chart, plotItem)
    End Sub

    Public Sub SelectModelFit(ByVal modelId As Integer)
        ' The id is resolved through KinData and then follows the same path as selecting by fit;
        ' if ModelFitFromId gives Nothing, the selection is simply cleared.
        Dim fit As ModelFit = KinData.ModelFitFromId(modelId)
        SelectModelFit(fit)
    End Sub
#End Region
#End Region

#Region "== Methods: Event handlers =="
    ''' <summary>
    ''' Each chart callback forwards to an overridable hook inside Try, so an exception is shown in
    ''' a dialog for the containing form instead of propagating out of the chart's event.
    ''' </summary>
    Private Sub _chart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
        Try
            HandleChartMouseDownEvent(sender, e)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _chart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _chart.MouseUpEvent
        Try
            ' The button in the event arguments is not checked, so releasing any mouse button
            ' clears the flag and tooltips resume.
            _LeftMouseButtonDown = False
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _chart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _chart.MouseMoveEvent
        Try
            HandleChartMouseMoveEvent(sender, e)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _chart_ScaleChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chart.ScaleChange
        Try
            HandleChartScaleChange(sender, e)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _chart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _chart.CustomMenu
        Try
            HandleChartCustomMenu(sender, e)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub
#End Region

#Region "- Event raisers"
    ''' <summary>
    ''' RaiseEvent does nothing when there are no subscribers, so derived views can call these
    ''' helpers unconditionally.
    ''' </summary>
    Protected Sub RaiseNoPointSelected()
        RaiseEvent ChartNoPointSelected(Me, New EventArgs())
    End Sub

    Protected Sub OnPointSelected(ByVal modelFit As ModelFit)
        RaiseEvent ChartPointSelected(Me, New ModelFitEventArgs(modelFit))
    End Sub
    Protected Sub OnFitExcluded(ByVal modelFit As ModelFit)
        RaiseEvent ChartExclude(Me, New ModelFitEventArgs(modelFit))
    End Sub

    Protected Sub OnViewDetails(ByVal modelFit As ModelFit)
        RaiseEvent ChartPointViewDetails(Me, New ModelFitEventArgs(modelFit))
    End Sub

    Protected Sub OnRestoreExcluded()
        RaiseEvent ChartRestoreExcludedPoints(Me, New EventArgs())
    End Sub

    Protected Sub OnChartSettingsChanged()
        RaiseEvent ChartSettingsChanged(Me, New EventArgs)
    End Sub
#End Region

#Region "- Data labels"
    Protected Sub RemoveAllDataPointLabels()
        ' Operates on the backing list directly, so DataPointLabels is empty afterwards.
        RemoveAllLabels(_DataPointLabels, _chart)
    End Sub

    ''' <remarks>Sets labels for each point</remarks>
    Protected Shared Function CreateDataPointLabels(ByVal plotItems As IEnumerable(Of PlotItem), ByVal labels As IEnumerable(Of String)) As IEnumerable(Of BchartLib.bcPointItem)
        ' Count is taken on both sequences, so a lazy source is enumerated here as well as when
        ' the result is consumed; labels that are Nothing, or a length mismatch such as 4 labels
        ' for 5 items, throw before any label is built.
        If labels Is Nothing OrElse labels.Count <> plotItems.Count Then
            Throw New Exception("The number of labels doesn't match the number of items in the plot.")
        End If
        ' Select is lazy, so the labels are built only when the caller enumerates them.
        ' ElementAtOrDefault walks plotItems again for each label, which is quadratic when
        ' plotItems is not an indexed collection.
        Return labels.Select(Function(p, itr) CreateLabelAtPoint(p, piLabelPlacement.piLabelCenter, plotItems.ElementAtOrDefault(itr).X, plotItems.ElementAtOrDefault(itr).Y, piLabelOrientation.piLabelCounterClockwise))
    End Function

    ''' <summary>
    ''' Old labels are removed first, so repeated calls do not stack duplicate labels; if settings
    ''' or items are missing, the call returns with no labels shown.
    ''' </summary>
    Protected Sub DrawLabels()
        RemoveAllDataPointLabels()
        If PlotColumnSettings Is Nothing OrElse PlotItems Is Nothing Then Return
        Dim modelFits = PlotItems.Select(Function(p) DirectCast(p.Tag, ModelFit))
        ' Each Tag is cast to ModelFit and handed to the column settings, which must return
        ' exactly one label per item, in the same order, for each label to land on its own point.
        Dim labels = PlotColumnSettings.GetValues(modelFits)
        ' AddRange enumerates the lazy label sequence once and stores the resulting points, so the
        ' later removal can find the same instances.
        _DataPointLabels.AddRange(CreateDataPointLabels(PlotItems, labels))
        Plot(_DataPointLabels, _chart)
    End Sub

    ''' <summary>
    ''' Removes each point from the chart, then clears the list that was passed in, so the caller's
    ''' list is emptied.
    ''' </summary>
    Protected Shared Sub RemoveAllLabels(ByVal labelPoints As List(Of BchartLib.bcPointItem), ByVal chart As AxBchartLib.AxBchart)
        For Each pp As BchartLib.bcPointItem In labelPoints
            BChart5.cPointRemove(chart.lChart, pp)
        Next
        labelPoints.Clear()
    End Sub

    ''' <summary>
    ''' Label points have no marker, so only the text is drawn at (x, y), placed and rotated as the
    ''' arguments say; CreateDataPointLabels requests centred, counter-clockwise text.
    ''' </summary>
    Protected Shared Function CreateLabelAtPoint(ByVal labelName As String, ByVal placement As BchartLib.piLabelPlacement, ByVal x As Double, ByVal y As Double, _
        Optional ByVal labelOrientation As BchartLib.piLabelOrientation = piLabelOrientation.piLabelHorizontal) As BchartLib.bcPointItem
        Dim pp As BchartLib.bcPointItemClass
        pp = New BchartLib.bcPointItemClass
        pp.Style.MarkerStyle = BchartLib.psMarkerStyle.piMarkerNone
        pp.LabelPlacement = placement
        pp.Data.Label = labelName
        pp.x = CSng(x)
        pp.y = CSng(y)
        pp.LabelOrientation = labelOrientation
        Return pp
    End Function

    ''' <summary>
    ''' Reads the report variable's Height and Width, renders the chart at that size into a metafile
    ''' through Util, and stores the result as the variable's value.
    ''' </summary>
    Public Sub PrintChart(ByVal e As PrepareReportSectionEventArgs, ByVal variableName As String)
        Dim height As Integer = e.GetVariableProperty(variableName, VariableProperties.Height)
        Dim width As Integer = e.GetVariableProperty(variableName, VariableProperties.Width)
        e.Variables.SetVariable(variableName, Util.CreateMetaFile(Me._chart, width, height))
    End Sub

#End Region

End Class
