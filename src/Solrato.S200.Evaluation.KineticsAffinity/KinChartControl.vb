Imports System.Globalization
Imports BchartLib

Imports AxBchartLib

Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared
Imports BChart5 = Solrato.Data.DataManagementBase.BChart5

''' <summary>
''' Control to display quantities over time in the Interactive Analysis Kinetics/Affinity user interface.
''' </summary>
''' <remarks>
''' </remarks>
Partial Public Class KinChartControl

	''' <summary>
	''' These are the ids of the built-in context menu items. _LAST_MENU_ITEM must stay equal to
	''' the highest of them, because AddChartCustomMenuItem rejects any id up to it so added
	''' items cannot collide with these.
	''' </summary>
	Private Const _APPEARANCE_MENU_ITEM As Integer = 1
	Private Const _SEPARATOR_MENU_ITEM As Integer = 2
       Private Const _COPY_SMALL_MENU_ITEM As Integer = 3
       Private Const _COPY_MEDIUM_MENU_ITEM As Integer = 4
	Private Const _COPY_LARGE_MENU_ITEM As Integer = 5

	Private Const _LAST_MENU_ITEM As Integer = 5

	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>Occurs each time the user changes the selection in the chart</summary>
       Friend Event SelectionChanged(ByVal sender As Object, ByVal selection As Boolean)

       ''' <summary>Occurs each time the chart operation changes zoom or scaling</summary>
	Friend Event Zoom(ByVal sender As KinChartControl, ByVal zoom As Boolean)

       ''' <summary>Occurs each time the user changes the vertical cursor</summary>
	Friend Event VerticalCursorMoved(ByVal sender As KinChartControl, ByVal index As Integer)

       ''' <summary>Occurs each time the user clicks a menu item</summary>
	Friend Event CustomMenuClicked(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent)

       ''' <summary>
       ''' the Simple yet Complex implementation for our Tooltips
       ''' </summary>
       ''' <remarks></remarks>
       Protected Property ToolTipManager() As ToolTipManager

       ' BioPix chart control with its lchart Id
       Friend ReadOnly Property ChartId() As Integer
           Get
               ' This is the chart handle passed as the first argument to every BChart5 call.
               ' SetXRange reads another chart's scale through it.
               Return _chart.lChart
           End Get
       End Property

       ' (auto redraw chart)
       Friend Property AutoRedraw() As Boolean
           Get
               Return _chart.AutoRedraw
           End Get
           Set(ByVal value As Boolean)
               _chart.AutoRedraw = value
           End Set
       End Property

       Friend Property ZoomLockVisible() As Boolean
           Get
               Return _zoomLockChk.Visible
           End Get
           Set(ByVal value As Boolean)
               _zoomLockChk.Visible = value
           End Set
       End Property

       Friend Property ZoomLockChecked() As Boolean
           Get
               Return _zoomLockChk.Checked
           End Get
           Set(ByVal value As Boolean)
               _zoomLockChk.Checked = value
           End Set
       End Property

	' (chart x axis auto-scale value)
	Friend ReadOnly Property XAxisAutoScale() As Boolean
		Get
			' Each axis getter selects axis 0 first, so reading it leaves AxisId at 0. Code
			' that selected another axis must select it again afterwards.
			_chart.AxisId = 0
			Return _chart.AxisAutoScale <> 0
		End Get
	End Property

	' (chart x axis log scale value)
	Friend ReadOnly Property XAxisLogScale() As Boolean
		Get
			_chart.AxisId = 0
			Return _chart.AxisLogScale
		End Get
	End Property

	' (chart x axis minimum value)
	Friend ReadOnly Property XAxisMin() As Single
		Get
			_chart.AxisId = 0
			Return _chart.AxisMin
		End Get
	End Property

	' (chart x axis maximum value)
	Friend ReadOnly Property XAxisMax() As Single
		Get
			_chart.AxisId = 0
			Return _chart.AxisMax
		End Get
	End Property

       Private _TitleForCopy As String

       ' (chart title label )
	Friend WriteOnly Property Title() As String
		Set(ByVal value As String)
			' LabelId selects which label LabelText writes. Label 1 is the chart title, which
			' SetCopyTitle also swaps out during a copy.
			_chart.LabelId = 1
			_chart.LabelText = value

		End Set
	End Property

	''' <summary>
	''' This text is used as the title only while copying the graph, and Clear resets it.
	''' </summary>
	Friend Property TitleForCopy() As String
		Get
			Return _TitleForCopy
		End Get
		Set(ByVal value As String)
			_TitleForCopy = value
		End Set
	End Property
       ' (gets vertical cursor at <paramref name="index"/>)
	Default Friend ReadOnly Property GetVerticalCursorPosition(ByVal index As Integer) As Double
		Get
			' Valid indexes are 0 to Count - 1, in the order CreateMoveableVerticalCursor
			' added them. Fixed cursors are not in this list.
			If index < 0 OrElse index >= _verticalCursorList.Count Then
				Throw New IndexOutOfRangeException("GetVerticalCursorPosition")
			End If

			With _verticalCursorList(index)
				Dim retVal As Integer
				Dim X As Double
                   Dim y As Double
                   ' The y position is read but only x is returned.
                   retVal = BChart5.cCursorGetPos(_chart.lChart, .Id, X, y)
				If retVal <> 0 Then Throw New BChartException("cCursorGetPos", retVal)
				Return X

			End With
		End Get
	End Property

	' (display legend setting)
	Friend Property AllowLegend() As Boolean
		Get
			Return _chart.DlgLegend <> 0
		End Get
		Set(ByVal value As Boolean)
			' CShort(True) is -1 and CShort(False) is 0; the getter treats any nonzero value
			' as True.
			_chart.DlgLegend = CShort(value)
		End Set
	End Property

	' (set chart display legend)
	Public WriteOnly Property DisplayLegend() As Boolean
		Set(ByVal value As Boolean)
			If value Then
                   _chart.LegendVisible = True
                   _chart.LegendPos = 2
               Else
                   _chart.LegendVisible = False
               End If
		End Set
	End Property

	' Set if the chart should add a margin to the y axis autoscale 
	Friend Property YAxisMargin() As Boolean
		Get
			Return _yAxisScaleMargin
		End Get
		Set(ByVal value As Boolean)
			_yAxisScaleMargin = value
		End Set
	End Property

       ' List of lists of vertical cursor (or zero if no vertical cursor)
       Protected _verticalCursorList As List(Of VerticalCursorItem)

       ' Vertical cursor which is currently moved by user (or zero if no move in progress)
       Protected _trackVerticalCursor As VerticalCursorItem

       ' First horizontal mirror cursor (positive y value) (or zero if none exists)
       Protected _horizMirrorCursorId1 As Integer
       ' Second horizontal mirror cursor (negative y value) (or zero if none exists)
       Protected _horizMirrorCursorId2 As Integer

	' Horizontal mirror cursor which is currently moved by user (or zero if no move in progress)
	Protected _trackHorizMirrorCursorId As Integer

	' Curve id of the curve to be used as event market (or zero if no evet marker curve exists)
	Protected _eventMarkerCurveId As Integer

#Region "fields"

	' Selection in chart
	Protected _allowSelectionInChart As Boolean
	' Selection id in chart (or zero if no selection exists)
	Protected _selectionId As Integer
	' Selection which is currently moved by user (or zero if no move in progress)
	Protected _trackSelectionId As Integer

	' Contains the appearance settings for curves cursors and such which they are created
	Protected _appearanceList As AppearanceSettingsList

	' A list of chart curve ids which is removed after each new interaction

	Protected _tempCurves As List(Of Integer)
	Protected _leftMouseButtonDown As Boolean
	Protected _yAxisScaleMargin As Boolean
#End Region

#Region "public methods"

	''' <summary>
	''' Methods for clearing chart data when reinitializing Interactive Analysis
	''' </summary>
       Friend Sub Clear()
           _verticalCursorList.Clear()
           _appearanceList.Clear()
           _tempCurves.Clear()
           BChart5Util.BChartClear(_chart)
           _eventMarkerCurveId = 0
           TitleForCopy = String.Empty
       End Sub

       ''' <summary>
       ''' The list is emptied only after every listed curve has been deleted; a failed delete
       ''' throws before that.
       ''' </summary>
       Friend Sub ClearTemporary()
           'delete all "temporary" curves
           For Each tmpCrvId As Integer In _tempCurves
               Dim retVal As Integer = BChart5.cCrvDelete(_chart.lChart, tmpCrvId)
               If retVal <> 0 Then Throw New BChartException("cCrvDelete", retVal)

               'remove appearance settings
               Dim appearanceSettings As AppearanceSettings = _appearanceList.GetFirstOrNothing(AppearanceObjectType.Curve, tmpCrvId)
               ' Removing the entry keeps a deleted curve out of the tooltips, the appearance
               ' dialog and the copy line widths.
               If Not appearanceSettings Is Nothing Then
                   _appearanceList.Remove(appearanceSettings)
               End If


           Next
           _tempCurves.Clear()

       End Sub

       Friend Sub Init(ByVal xAxisQuantity As String, ByVal xAxisUnit As String, ByVal yAxisQuantity As String, _
           ByVal yAxisUnit As String, ByVal allowSelectionsInChart As Boolean)

           ' These label ids are used across this class: 6 is the x quantity, 7 the x unit, 0 the
           ' y unit and 3 the y quantity. The y quantity label also gets orientation 3.
           With _chart
               .LabelId = 6
               .LabelText = xAxisQuantity

               .LabelId = 7
               .LabelText = xAxisUnit

               .LabelId = 0
               .LabelText = yAxisUnit

               .LabelId = 3
               .LabelOrientation = 3
               .LabelText = yAxisQuantity

               .AllowPopupMenu = True
               .DlgGridlines = -1
               .DlgLegend = -1
               .DlgScale = 1

           End With
           'initialize these classes with the chart etc
           BChart5Util.BChartRescaleInitialize(_chart)


           ' The lists and the tooltip manager are created here, so Clear, ClearTemporary and the
           ' curve and cursor methods that use them require Init to have run first. Init does not
           ' reset the selection, mirror cursor or event-marker ids.
           _verticalCursorList = New List(Of VerticalCursorItem)

           _appearanceList = New AppearanceSettingsList
           _tempCurves = New List(Of Integer)
           _allowSelectionInChart = allowSelectionsInChart


           _yAxisScaleMargin = False


           ToolTipManager = Global.Solrato.S200.Evaluation.KineticsAffinity.ToolTipManager.Create()
           _leftMouseButtonDown = False

           'Add custom menu items
           _chart.CustomMenuAdd("Curve Appearance...", _APPEARANCE_MENU_ITEM, False)
           _chart.CustomMenuAdd("-", _SEPARATOR_MENU_ITEM, False)
           _chart.CustomMenuAdd("Copy Graph - Small", _COPY_SMALL_MENU_ITEM, False)
           _chart.CustomMenuAdd("Copy Graph - Medium", _COPY_MEDIUM_MENU_ITEM, False)
           _chart.CustomMenuAdd("Copy Graph - Large", _COPY_LARGE_MENU_ITEM, False)

       End Sub

	''' <summary>
	''' Begin chart update operation
	''' </summary>
	Public Sub BeginUpdate()
		' BeginUpdate and EndUpdate do not nest. EndUpdate always sets AutoRedraw back to
		' True, so an inner EndUpdate also resumes drawing for an outer update.
		_chart.AutoRedraw = False
	End Sub

	''' <summary>
	''' End chart update operation
	''' </summary>
	Public Sub EndUpdate()
		' Update charts
		Dim rescaleFlags As Integer = 592
		Dim optionFlags As Integer
		' Bit 32 is added to the option flags only when YAxisMargin is set; the rescale flags
		' themselves stay 592.
		If _yAxisScaleMargin Then
			optionFlags = rescaleFlags Or 32
		Else
			optionFlags = rescaleFlags
		End If
		' The zoom lock only takes effect while its checkbox is visible. A hidden box counts
		' as unchecked whatever its Checked state.
		If _zoomLockChk.Visible Then
			BChart5Util.BChartRescale(_chart, _zoomLockChk.Checked, rescaleFlags, optionFlags)
		Else
			BChart5Util.BChartRescale(_chart, False, rescaleFlags, optionFlags)
		End If
		_chart.AutoRedraw = True
	End Sub

	''' <summary>
	''' Adds a tooltip for a curve with <paramref name="chartCurveId"/>
	''' </summary>
	''' <param name="curveToolTip">new curve name</param>
	''' <param name="chartCurveId">chart curve id</param>
	Friend Sub AddCurveToolTip(ByVal curveToolTip As String, ByVal chartCurveId As Integer, ByVal curveColor As Color)

		Dim retVal As Integer
		Dim curveType As Integer
		Dim width As Integer
		Dim color As Integer
		' A nonzero result means chartCurveId is not a curve in this chart.
		retVal = BChart5.cCrvGetAttr(_chart.lChart, chartCurveId, curveType, width, color)
		If retVal <> 0 Then
			Throw New ArgumentException("chartCurveId")
		End If

		' The stored name and color are what the tooltips and the appearance dialog show. The
		' chart's own color is read but not used, while its width is converted and stored. A
		' second call for the same curve replaces the entry.
		_appearanceList.AddOrReplace(AppearanceObjectType.Curve, chartCurveId, curveToolTip, curveColor, AppearanceSettings.GetWidth(width))

	End Sub

	Private Sub AddTemporaryCurve(ByVal chartCurveId As Integer)
		_tempCurves.Add(chartCurveId)
	End Sub

	''' <summary>
	''' Returns True if Selection is done. Parameter 'fromX' and 'toX' is a retunvalue with values for the curoursers
	''' </summary>
	''' <param name="fromX"></param>
	''' <param name="toX"></param>
	''' <returns>Returns True if Selection is done</returns>
	''' <remarks></remarks>
	Friend Function Selection(ByRef fromX As Double, ByRef toX As Double) As Boolean

		' AndAlso skips the chart call when there is no selection. The y coordinates of the
		' area are not returned.
		If _selectionId <> 0 AndAlso BChart5.cSelAGetArea(_chart.lChart, _selectionId, fromX, 0, toX, 0) = 0 Then
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Deletes current selection
	''' </summary>
	Friend Sub DeleteSelection()
		If _selectionId <> 0 Then
			Dim retVal As Integer
               retVal = BChart5.cSelDelete(_chart.lChart, _selectionId)

			If retVal <> 0 Then
				Throw New BChartException("cSelDelete", retVal)
			End If
			_selectionId = 0
			' This always raises with False, since the id was just cleared.
			RaiseEvent SelectionChanged(Me, _selectionId <> 0)
		End If

	End Sub

	''' <summary>
	''' Create an ODE curve. Uses the x axis values from <paramref name="templateCurveId"/>
	''' to calculate the results.
	''' </summary>
	''' <param name="templateCurveId">The curve to use for x axis values</param>
	''' <param name="curveName">The name of the curve</param>
	''' <param name="expression">The expression to evaluate</param>
	''' <param name="parameters">The parameters to evaluate</param>
	''' <param name="xStart">The start x value to use</param>
	''' <param name="xStop">The stop x value to use</param>
	''' <returns>The chart curve id, or 0 if an error occured</returns>
	Friend Function CreateODECurve( _
		ByVal templateCurveId As Integer, ByVal curveName As String, ByVal expression As String, ByVal parameters As String, _
		ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
           Dim chartCurveId As Integer
           chartCurveId = BChart5.cCrvODECreate(_chart.lChart, curveName, expression, parameters, xStart, xStop, 0, 0, RGB(color.R, color.G, color.B))
		' This overload reports failure by returning 0 instead of throwing, so callers must
		' test for 0. On success the curve is temporary and gets a tooltip.
		If chartCurveId < 0 Then
			Return 0
		ElseIf BChart5.cCrvUseXValuesFromCrv(_chart.lChart, chartCurveId, templateCurveId) < 0 Then
			BChart5.cCrvDelete(_chart.lChart, chartCurveId)
			Return 0
		Else
			AddCurveToolTip(curveName, chartCurveId, color)
			AddTemporaryCurve(chartCurveId)
			Return chartCurveId
		End If
	End Function

	''' <summary>
	''' Create an ODE curve.
	''' </summary>
	''' <param name="expression">The expression to evaluate</param>
	''' <param name="parameters">The parameters to evaluate</param>
	''' <param name="xStart">The start x value to use</param>
	''' <param name="xStop">The stop x value to use</param>
	''' <returns>The chart curve id, or 0 if an error occured</returns>
	Friend Function CreateODECurve(ByVal expression As String, ByVal parameters As String, _
		ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
		Dim chartCurveId As Integer
           ' With no name, no tooltip is registered, so this curve is absent from hover text, the
           ' appearance dialog and the copy line widths. It is still temporary.
           chartCurveId = BChart5.cCrvODECreate(_chart.lChart, "", expression, parameters, xStart, xStop, 0, 0, RGB(color.R, color.G, color.B))
		If chartCurveId < 0 Then
			Return 0
		Else
			AddTemporaryCurve(chartCurveId)
			Return chartCurveId
		End If
	End Function

	''' <summary>
	''' Create an expression curve.
	''' </summary>
	''' <param name="curveName">The name of the curve</param>
	''' <param name="expression">The expression to evaluate</param>
	''' <param name="xStart">The start x value to use</param>
	''' <param name="xStop">The stop x value to use</param>
	''' <returns>The chart curve id</returns>
	Friend Function CreateExpressionCurve(ByVal curveName As String, ByVal expression As String, _
	 ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
		Dim chartCurveId As Integer
           chartCurveId = BChart5.cCrvExprCreate(_chart.lChart, curveName, expression, xStart, xStop, 0, 0, RGB(color.R, color.G, color.B))
		If chartCurveId < 0 Then
			Throw New BChartException("cCrvExprCreate", chartCurveId)
		End If
		' Expression curves are not added to _tempCurves, so ClearTemporary leaves them in
		' place.
		AddCurveToolTip(curveName, chartCurveId, color)

		Return chartCurveId

	End Function

	''' <summary>
	''' Create a real time ODE curve. Uses the x axis values from <paramref name="templateCurveId"/>
	''' to calculate the results.
	''' </summary>
	''' <param name="templateCurveId">The curve to use for x axis values</param>
	''' <param name="curveName">The name of the curve</param>
	''' <param name="expression">The expression to evaluate</param>
	''' <param name="xStart">The start x value to use</param>
	''' <param name="xStop">The stop x value to use</param>
	''' <returns>The chart curve id</returns>
	Friend Function CreateRIODECurve( _
		ByVal templateCurveId As Integer, ByVal curveName As String, ByVal expression As String, _
		 ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color) As Integer
		Dim retVal As Integer
		' By the time this call returns, the curve is already temporary and shown in the
		' legend.
		Dim chartCurveId As Integer = CreateRIODECurve(curveName, expression, xStart, xStop, color, True)
		retVal = BChart5.cCrvUseXValuesFromCrv(_chart.lChart, chartCurveId, templateCurveId)
		If retVal < 0 Then
			Throw New BChartException("cCrvUseXValuesFromCrv", retVal)
		End If
		AddCurveToolTip(curveName, chartCurveId, color)

		Return chartCurveId

	End Function

	''' <summary>
	''' Create a real time ODE curve.
	''' </summary>
	''' <param name="curveName">The name of the curve</param>
	''' <param name="expression">The expression to evaluate</param>
	''' <param name="xStart">The start x value to use</param>
	''' <param name="xStop">The stop x value to use</param>
	''' <returns>The chart curve id</returns>
	Friend Function CreateRIODECurve( _
		ByVal curveName As String, ByVal expression As String, _
		 ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color, ByVal showInLegend As Boolean) As Integer

		Dim retVal As Integer

		Dim chartCurveId As Integer
           chartCurveId = BChart5.cCrvRIODECreate(_chart.lChart, curveName, expression, xStart, xStop, 0, 0, RGB(color.R, color.G, color.B))
		If chartCurveId < 0 Then
			Throw New BChartException("cCrvRIODECreate", chartCurveId)
		End If
		' The curve is registered as temporary before the legend call, so ClearTemporary still
		' removes it if that call throws. This overload adds no tooltip; the template overload
		' does.
		AddTemporaryCurve(chartCurveId)

           ' CInt on a Boolean gives -1 for True and 0 for False.
           retVal = BChart5.cCrvShowInLegend(_chart.lChart, chartCurveId, CInt(showInLegend))
		If retVal < 0 Then
			Throw New BChartException("cCrvShowInLegend", retVal)
		End If
		Return chartCurveId

	End Function


	''' <summary>
	''' Create a residual curve.
	''' </summary>
	''' <param name="curveName">The name of the curve</param>
	''' <param name="xArray">X array with data values</param>
	''' <param name="yArray">Y array with data values</param>
	''' <returns>The chart curve id</returns>
	Friend Function CreateResidualCurve(ByVal curveName As String, ByVal xArray() As Double, ByVal yArray() As Double, ByVal color As Color) As Integer
		Dim retVal As Integer
		Dim chartCurveId As Integer = BChart5.cCrvCreate(_chart.lChart, curveName, -1, 0, BChart5.PS_NULL, 0, RGB(color.R, color.G, color.B))
		If chartCurveId < 0 Then
			Throw New BChartException("cCrvCreate", chartCurveId)
		End If

		Dim xHandle As New Solrato.Data.DataManagementBase.Handle(xArray)
		Dim yHandle As New Solrato.Data.DataManagementBase.Handle(yArray)
           Try
               ' Only the x handle's point count is passed, so yArray must hold at least as many
               ' values as xArray.
               retVal = BChart5.cCrvXYSetArrays(_chart.lChart, chartCurveId, xHandle.Type, xHandle.NoPoints, xHandle.Handle, yHandle.Handle)
               If retVal <> 0 Then
                   Throw New BChartException("cCrvXYSetArrays", retVal)
               End If

               retVal = BChart5.cCrvSetMarker(_chart.lChart, chartCurveId, 5, 7, RGB(color.R, color.G, color.B))
               If retVal <> 0 Then
                   Throw New BChartException("cCrvSetMarker", retVal)
               End If

               AddCurveToolTip(curveName, chartCurveId, color)

           Finally
               ' The handles are freed whether or not the chart calls succeeded.
               xHandle.Free()
               yHandle.Free()

           End Try

           Return chartCurveId
       End Function

       ''' <summary>
       ''' Create a normal curve.
       ''' </summary>
       ''' <param name="curveName">The name of the curve</param>
       ''' <param name="xArray">X array with data values</param>
       ''' <param name="yArray">Y array with data values</param>
       ''' <returns>The chart curve id</returns>
       Friend Function CreateCurve(ByVal curveName As String, ByVal xArray() As Double, ByVal yArray() As Double, ByVal color As Color) As Integer
           Dim retVal As Integer
           Dim chartCurveId As Integer

           Dim xHandle As New Solrato.Data.DataManagementBase.Handle(xArray)
           Dim yHandle As New Solrato.Data.DataManagementBase.Handle(yArray)
		Try
			chartCurveId = BChart5.cCrvCreate(_chart.lChart, curveName, -1, 0, BChart5.PS_SOLID, 0, RGB(color.R, color.G, color.B))
			If chartCurveId < 0 Then
				Throw New BChartException("cCrvCreate", chartCurveId)
			End If


			retVal = BChart5.cCrvXYSetArrays(_chart.lChart, chartCurveId, xHandle.Type, xHandle.NoPoints, xHandle.Handle, yHandle.Handle)
			If retVal <> 0 Then
				Throw New BChartException("cCrvXYSetArrays", retVal)
			End If

               AddCurveToolTip(curveName, chartCurveId, color)

           Finally
               xHandle.Free()
               yHandle.Free()

           End Try

           Return chartCurveId

       End Function

       ''' <summary>
       ''' Creates a fixed horizontal cursor at y axis coordinate <paramref name="y"/>
       ''' </summary>
       ''' <param name="y">Y-coordinate of the cursor</param>
       Public Sub CreateFixedHorizontalCursor(ByVal y As Double, ByVal color As Color)
           Dim retVal As Integer
           ' Fixed horizontal cursors are kept in no list, so they cannot be dragged and show no
           ' tooltip.
           Dim cursorId As Integer = BChart5.cCursorCreate(_chart.lChart, BChart5.BCCT_HORZ, RGB(color.R, color.G, color.B))
           If cursorId <= 0 Then Throw New BChartException("cCursorCreate", cursorId)
           retVal = BChart5.cCursorMove(_chart.lChart, cursorId, 0, y)
           If retVal <> 0 Then Throw New BChartException("cCursorMove", retVal)
       End Sub

       ''' <summary>
       ''' Creates a pair of horizontal mirroring cursors at y axis absolute values coordinate <paramref name="y"/>
       ''' </summary>
       ''' <param name="y">Y-coordinate of the cursors</param>
       Friend Sub CreateHorisontalMirrorCursors(ByVal y As Double, ByVal color As Color)
           Dim retVal As Integer

           ' The ids are stored so MouseDown can recognise a press on either cursor and start the
           ' mirrored drag. A second call overwrites them, and the cursors from the first call
           ' stay in the chart untracked.
           _horizMirrorCursorId1 = BChart5.cCursorCreate(_chart.lChart, BChart5.BCCT_HORZ, RGB(color.R, color.G, color.B))
           If _horizMirrorCursorId1 < 0 Then
               Throw New BChartException("cCursorCreate", _horizMirrorCursorId1)
           End If

           retVal = BChart5.cCursorMove(_chart.lChart, _horizMirrorCursorId1, 0, y)
           If retVal <> 0 Then Throw New BChartException("cCursorMove", retVal)

           _horizMirrorCursorId2 = BChart5.cCursorCreate(_chart.lChart, BChart5.BCCT_HORZ, RGB(color.R, color.G, color.B))

           If _horizMirrorCursorId2 < 0 Then
               Throw New BChartException("cCursorCreate", _horizMirrorCursorId2)
           End If

           ' The second cursor sits at -y, so a positive y gives one line above zero and one
           ' below.
           retVal = BChart5.cCursorMove(_chart.lChart, _horizMirrorCursorId2, 0, -y)
           If retVal <> 0 Then Throw New BChartException("cCursorMove", retVal)

       End Sub

       ''' <summary>
       ''' Creates a moveable vertical cursor at x axis coordinate <paramref name="originalX"/>, plus
       ''' offset <paramref name="startAdjustment"/>.
       ''' </summary>
       ''' <param name="originalX">X-coordinate of the cursor</param>
       ''' <param name="startAdjustment">Offset from <paramref name="originalX"/> to set</param>
       ''' <param name="minX">Lowest allowed adjustment</param>
       ''' <param name="maxX">Largest allowed adjustment</param>
       ''' <param name="toolTip">Tooltip for the cursor</param>
	Friend Sub CreateMoveableVerticalCursor(ByVal originalX As Double, ByVal startAdjustment As Double, _
           ByVal minX As Double, ByVal maxX As Double, ByVal color As Color, Optional ByVal toolTip As String = "")

           Dim retVal As Integer
           ' The start position originalX + startAdjustment is not clamped to minX and maxX;
           ' originalX 100 with startAdjustment 5 places the cursor at 105. Clamping happens only
           ' while dragging.
           Dim cursorId As Integer = BChart5.cCursorCreate(_chart.lChart, BChart5.BCCT_VERT, RGB(color.R, color.G, color.B))
           If cursorId <= 0 Then Throw New BChartException("cCursorCreate", cursorId)
		retVal = BChart5.cCursorMove(_chart.lChart, cursorId, originalX + startAdjustment, 0)
		If retVal <> 0 Then Throw New BChartException("cCursorMove", retVal)

		_verticalCursorList.Add(New VerticalCursorItem(cursorId, originalX, minX, maxX))

		If toolTip <> "" Then
			_appearanceList.AddOrReplace(AppearanceObjectType.Cursor, cursorId, toolTip, color, AppearanceWidth.Thin)
		End If
	End Sub

	Public Sub CreateFixedVerticalCursor(ByVal x As Double, ByVal color As Color, Optional ByVal dotted As Boolean = False, Optional ByVal toolTip As String = "")
		Dim retVal As Integer
		Dim properties As Integer = BChart5.BCCT_VERT
		' BCCT_DOTTED is added only for a dotted cursor. Fixed vertical cursors are not in
		' _verticalCursorList, so they cannot be dragged.
		If dotted Then properties = properties Or BChart5.BCCT_DOTTED
           Dim cursorId As Integer = BChart5.cCursorCreate(_chart.lChart, properties, RGB(color.R, color.G, color.B))
           If cursorId <= 0 Then Throw New BChartException("cCursorCreate", cursorId)
		retVal = BChart5.cCursorMove(_chart.lChart, cursorId, x, 0)
		If retVal <> 0 Then Throw New BChartException("cCursorMove", retVal)

		If toolTip <> "" Then
			_appearanceList.AddOrReplace(AppearanceObjectType.Cursor, cursorId, toolTip, color, AppearanceWidth.Thin)
		End If
	End Sub

	Private Sub CreateEventMarkerCurve()
           Dim retVal As Integer

           ' Markers are drawn against their own virtual axis scaled 0 to 100, so their height
           ' does not follow the data's y range.
           Dim axisId As Integer = BChart5.cAxisCreateVirtual(_chart.lChart)
           If axisId >= 0 Then
               retVal = BChart5.cAxisSetScale(_chart.lChart, axisId, 0, 100, 10, 10, 0)

           End If

		' The marker curve is hidden from the legend and is not registered for tooltips or as
		' temporary, so ClearTemporary keeps it.
		_eventMarkerCurveId = BChart5.cCrvCreate(_chart.lChart, "Event", -1, 0, BChart5.PS_NULL, 0, ColorTranslator.ToWin32(Color.Black))
           If _eventMarkerCurveId < 0 Then Throw New BChartException("cCrvCreate", _eventMarkerCurveId)

           retVal = BChart5.cCrvMapToAxis(_chart.lChart, _eventMarkerCurveId, 0, axisId)
           If retVal < 0 Then Throw New BChartException("cCrvMapToAxis", retVal)

           retVal = BChart5.cCrvSetMarker(_chart.lChart, _eventMarkerCurveId, 8, 20, ColorTranslator.ToWin32(Color.Black))
           If retVal < 0 Then Throw New BChartException("cCrvSetMarker", retVal)

           retVal = BChart5.cCrvShowInLegend(_chart.lChart, _eventMarkerCurveId, 0)
           If retVal < 0 Then Throw New BChartException("cCrvShowInLegend", retVal)
       End Sub

       Friend Sub CreateEventMarker(ByVal eventTime As Double)
		' The marker curve is created on the first event and reused; every later event adds a
		' point to it at y 0.
		If _eventMarkerCurveId = 0 Then
			CreateEventMarkerCurve()
		End If

           Dim retVal As Integer
           retVal = BChart5.cCrvXYAdd(_chart.lChart, _eventMarkerCurveId, eventTime, 0)
           If retVal < 0 Then
               Throw New BChartException("cCrvXYAdd", retVal)
           End If

	End Sub

	''' <summary>
	''' Set the x axis label
	''' </summary>
	''' <param name="xAxisQuantity"></param>
	''' <param name="xAxisUnit"></param>
	''' <remarks></remarks>
	Friend Sub SetXAxisLabels(ByVal xAxisQuantity As String, ByVal xAxisUnit As String)
		With _chart

			.LabelId = 6
			.LabelText = xAxisQuantity
			.LabelId = 7
			.LabelText = xAxisUnit
		End With
	End Sub

	''' <summary>
	''' Remove the axis labels from the chart
	''' </summary>
	''' <remarks></remarks>
	Friend Sub RemoveAxisLabels()
		With _chart

               ' The title, label 1, stays visible.
               .LabelId = 6
               .LabelVisible = False
               .LabelId = 7
               .LabelVisible = False

			.LabelId = 3
			.LabelVisible = False
			.LabelId = 0
               .LabelVisible = False
               .LabelId = 7

		End With
	End Sub

	''' <summary>
	''' cur Chart get the Xrange from the templateChart and push the Xrange.
	''' </summary>
	''' <param name="templateChart"></param>
	''' <remarks></remarks>
	Friend Sub SetXRange(ByVal templateChart As KinChartControl)
           Dim retVal As Integer

		' Pushing the current scale first lets PopScale return to it; the push result is not
		' checked. Only axis 0 is copied from templateChart.
		retVal = BChart5.cZoomPushScale(_chart.lChart)
		Dim minVal As Double
		Dim maxVal As Double
		Dim majorInterval As Double
		Dim minorInterval As Double
		Dim majorIntervals As Integer
		Dim minorIntervals As Integer

		retVal = BChart5.cAxisGetScaleEx(templateChart.ChartId, 0, minVal, maxVal, majorInterval, minorInterval, majorIntervals, minorIntervals)
		If retVal <> 0 Then Throw New BChartException("cAxisGetScaleEx", retVal)

		retVal = BChart5.cAxisSetScaleEx(_chart.lChart, 0, minVal, maxVal, majorInterval, minorInterval, majorIntervals, minorIntervals)
		If retVal <> 0 Then Throw New BChartException("cAxisSetScaleEx", retVal)
		_chart.Refresh()
	End Sub

	''' <summary>
	''' Pop scale for x and y axes.
	''' </summary>
	Friend Sub PopScale()
		' This undoes the last pushed scale, such as the one pushed in SetXRange.
		BChart5.cZoomPopScale(_chart.lChart)
	End Sub


#End Region

#Region "protected methods"

	''' <summary>
	''' Move any cursor.
	''' </summary>
	''' <param name="cursorId">Id of cursor to move</param>
	''' <param name="x">Absolute x-axis coordinate</param>
	''' <param name="y">Absolute y-axis coordinate</param>
	Private Sub CursorMove(ByVal cursorId As Integer, ByVal x As Double, ByVal y As Double)
           Dim retVal As Integer
           retVal = BChart5.cCursorMove(_chart.lChart, cursorId, x, y)
           If retVal <> 0 Then Throw New BChartException("cCursorMove", retVal)
	End Sub

	''' <summary>
	''' The parent form visibile state changed
	''' </summary>
	''' <remarks>
	''' Needs to be called from parent form
	''' </remarks>
	Friend Sub ParentFormVisibleChanged()
           ' This leaves no tooltip showing when the parent form is hidden or shown again.
           ToolTipManager.ClearTooltip(_chart)
       End Sub 'ParentFormVisibleChanged

	''' <summary>
	''' Helper method for setting the checked state of a custom menu item
	''' </summary>
	''' <param name="menuItemId">Id of menu item</param>
	''' <param name="checked">New check state for menu item</param>
	Friend Sub SetChartCustomMenuChecked(ByVal menuItemId As Integer, ByVal [checked] As Boolean)
		ChartUtils.SetChartCustomMenuChecked(menuItemId, [checked], _chart)
	End Sub

	''' <summary>
	''' Add a new custom menu item to the chart control's context menu
	''' </summary>
	''' <param name="menuItemText">The new menu item's text (supports &amp; for shortcut characters)</param>
	''' <param name="menuItemId">The new menu item's Id</param>
	''' <param name="addAtTop">If true then add at top of list, otherwise add at bottom</param>
	''' <param name="enabled">If true the the new custom menu's item enabled flag will be set to true</param>
	Friend Sub AddChartCustomMenuItem(ByVal menuItemText As String, ByVal menuItemId As Integer, ByVal addAtTop As Boolean, ByVal enabled As Boolean)
		If menuItemId <= _LAST_MENU_ITEM Then Throw New ArgumentException("menuItemId")
		_chart.CustomMenuAdd(menuItemText, menuItemId, addAtTop)
		' The enabled argument is applied as the item's visibility.
		SetChartCustomMenuVisible(menuItemId, enabled)
	End Sub
       Friend Sub SetChartCustomMenuVisible(ByVal menuItemId As Integer, ByVal enabled As Boolean)
           _chart.CustomMenuVisible(menuItemId) = enabled
       End Sub
       Friend Function IsChartCustomMenuChecked(ByVal menuItemId As Integer) As Boolean
           Return _chart.CustomMenuChecked(menuItemId)
       End Function

#End Region

#Region "chart events"

#Region "mouse handling code - partly like interactive programming example"

	''' <summary>
	''' Handle user pressing the left mouse button
	''' </summary>
	''' <param name="sender">_chart</param>
       Protected Sub Chart_MouseDownEvent(ByVal sender As Object, _
           ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
           Try

               Dim cursorId As Integer
               Dim selectionId As Integer
               Dim selPart As Integer
               Dim cursorItem As VerticalCursorItem

               If e.button = 1 Then
                   ' Only the left button sets this flag. While it is set, hover tooltips are not
                   ' updated; any button release clears it.
                   _leftMouseButtonDown = True
               End If

               ' Cursors are hit-tested before selections, and a hit returns early, so grabbing a
               ' cursor never starts or moves a selection. AutoZoom is switched off so the drag
               ' is not taken as a zoom, and MouseUp switches it back on. A fixed cursor is in
               ' neither list, so a press on one falls through to the selection handling.
               cursorId = BChart5.cPt2Cursor(_chart.lChart, e.x, e.y)
               If cursorId > 0 Then
                   ' Vertical Cursor
                   For Each cursorItem In _verticalCursorList
                       If cursorId = cursorItem.Id Then
                           _trackVerticalCursor = cursorItem
                           _chart.MousePointer = 20
                           _chart.AutoZoom = False
                           Return
                       End If
                   Next

                   If cursorId = _horizMirrorCursorId1 Or cursorId = _horizMirrorCursorId2 Then
                       ' Horizontal Cursor
                       _trackHorizMirrorCursorId = cursorId
                       _chart.MousePointer = 18
                       _chart.AutoZoom = False
                       Return
                   End If
               End If


               ' The left button only grabs the selection stored in _selectionId; any other
               ' selection under the mouse is ignored.
               If e.button = 1 And _trackSelectionId = 0 Then

                   'Start Select when left mouse button is DOWN
                   selectionId = BChart5.cPt2Sel(_chart.lChart, e.x, e.y, selPart)
                   If selectionId > 0 Then
                       'a selection is already present
                       If selectionId = _selectionId Then
                           _trackSelectionId = _selectionId
                           _chart.AutoZoom = False
                           _chart.AllowPopupMenu = False
                       End If
                   End If
               End If

               ' A right-button press hides the current selection and starts a new one at the
               ' press point. The context menu is off while tracking, so the release does not
               ' open it.
               If e.button = 2 And _allowSelectionInChart Then

                   'Start SELECT when right mouse button is DOWN
                   _chart.AutoZoom = False
                   _chart.AllowPopupMenu = False
                   'if an old selection is present it must be hidden
                   If _selectionId > 0 Then selectionId = BChart5.cSelShow(_chart.lChart, _selectionId, 0)
                   _trackSelectionId = BChart5.cSelACreate(_chart.lChart, e.x, e.y, e.x, e.y, 0, 4, 1, 4)
                   selPart = 68
               End If


               If _trackSelectionId <> 0 Then
                   ' If tracking cannot start, the new selection is deleted and zoom and the
                   ' context menu are restored, leaving no tracking state behind.
                   Dim retVal As Integer = BChart5.cSelAStartTrack(_chart.lChart, _trackSelectionId, e.x, e.y, selPart)
                   If retVal <> 0 Then
                       retVal = BChart5.cSelDelete(_chart.lChart, _trackSelectionId)
                       If retVal <> 0 Then
                           MsgBox("Failed to Del Main ch Sel BCE=" & retVal)
                       End If
                       If _selectionId > 0 AndAlso _selectionId <> _trackSelectionId Then BChart5.cSelShow(_chart.lChart, _selectionId, -1)
                       _trackSelectionId = 0
                       _chart.AutoZoom = True
                       _chart.AllowPopupMenu = True
                   Else
                       If selPart = 136 Then
                           _chart.MousePointer = 9
                       Else
                           _chart.MousePointer = 20
                       End If
                   End If
               Else
                   ' This is reached whenever no selection is being tracked, including a right
                   ' press with selections disallowed, so the context menu stays available.
                   _trackSelectionId = 0
                   _chart.AutoZoom = True
                   _chart.AllowPopupMenu = True
               End If
           Catch ex As Exception
               ExceptionManager.Instance.ShowDialog(FindForm(), ex)
           End Try
	End Sub


	''' <summary>
	''' Handle user moving the mouse, with left mouse button up or down
	''' </summary>
	''' <param name="sender">_chart</param>
       Protected Sub Chart_MouseMoveEvent(ByVal sender As Object, _
           ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _chart.MouseMoveEvent

           Dim retVal As Integer
           Dim ptCursorId As Integer
           Dim selPart As Integer
           Dim newTipText As String
           Dim ptCrvZone1 As Integer
           Dim ptCrvZone2 As Integer
           Dim BCIPtItem As BchartLib.IbcPointItem = Nothing
           Try

               If Not _trackVerticalCursor Is Nothing Then
                   Dim posX As Double
                   Dim posY As Double
                   _chart.DP2UP(e.x, e.y, posX, posY)
                   ' Vertical cursor is moved
                   If posX < _trackVerticalCursor.MinX Then posX = _trackVerticalCursor.MinX
                   If posX > _trackVerticalCursor.MaxX Then posX = _trackVerticalCursor.MaxX

                   ' The clamped position is rounded through a one-decimal string, so the cursor
                   ' snaps to tenths: 12.37 becomes "12.4" and then 12.4. Using the invariant
                   ' format on both sides keeps the parse from failing on cultures that use a
                   ' comma as the decimal separator.
                   Dim adjustTime As Double = Double.Parse(posX.ToString("0.0", NumberFormatInfo.InvariantInfo), NumberFormatInfo.InvariantInfo)
                   CursorMove(_trackVerticalCursor.Id, adjustTime, 0)

                   ' The index is the position in _verticalCursorList, the same index the default
                   ' property takes.
                   RaiseEvent VerticalCursorMoved(Me, _verticalCursorList.IndexOf(_trackVerticalCursor))
                   Return
               End If

               If _trackHorizMirrorCursorId > 0 Then
                   ' Horizontal mirror cursor is moved
                   Dim posX As Double
                   Dim posY As Double
                   _chart.DP2UP(e.x, e.y, posX, posY)

                   ' Whichever mirror cursor is dragged follows the mouse, and the other is
                   ' placed at the negated y. Dragging to 3.5 puts the partner at -3.5, so the
                   ' pair stays symmetric about zero.
                   If _trackHorizMirrorCursorId = _horizMirrorCursorId1 Then
                       CursorMove(_horizMirrorCursorId1, 0, posY)
                       CursorMove(_horizMirrorCursorId2, 0, -posY)
                   Else
                       CursorMove(_horizMirrorCursorId2, 0, posY)
                       CursorMove(_horizMirrorCursorId1, 0, -posY)
                   End If

                   Return
               End If

               If _trackSelectionId > 0 Then
                   retVal = BChart5.cSelATrack(_chart.lChart, _trackSelectionId, e.x, e.y)
               End If

               ' Hover pointer shapes are chosen only when no button is held.
               If e.button = 0 Then

                   _chart.MousePointer = 0

                   retVal = BChart5.cPt2Sel(_chart.lChart, e.x, e.y, selPart)
                   If retVal > 0 Then
                       'an old selection is present
                       If selPart = 136 Then
                           ' mouse on selection line
                           _chart.MousePointer = 9
                       Else
                           _chart.MousePointer = 20
                       End If
                   End If

                   'Check for Cursor Type pointer
                   'Begin Copy and Paste From Interactive Prog. example
                   retVal = BChart5.cPt2Cursor(_chart.lChart, e.x, e.y)
                   If retVal > 0 Then
                       For Each cursorItem As VerticalCursorItem In _verticalCursorList
                           If retVal = cursorItem.Id Then
                               _chart.MousePointer = 20
                               ' Setting -1 keeps the mirror-cursor check below from also
                               ' matching this id.
                               retVal = -1
                               Exit For
                           End If
                       Next

                       If retVal = _horizMirrorCursorId1 Or retVal = _horizMirrorCursorId2 Then
                           _chart.MousePointer = 18
                       End If
                   End If
                   'End Copy and Paste From Interactive Prog. example

               End If

               'if mouse is not moving with right or left mouse button down
               If Not _leftMouseButtonDown Then
                   ' Hover text comes first from the tag of a point under the mouse, then from
                   ' the name of a curve, then from the name of a cursor, as stored in
                   ' _appearanceList. Anything not registered there gets an empty tooltip.
                   ptCrvZone1 = BChart5.cPt2Crv(_chart.lChart, e.x, e.y, ptCrvZone2)
                   ptCursorId = BChart5.cPt2Cursor(_chart.lChart, e.x, e.y)
                   retVal = BChart5.cPt2Point(_chart.lChart, e.x, e.y, BCIPtItem)
                   If Not BCIPtItem Is Nothing Then

                       newTipText = BCIPtItem.Tag
                   Else

                       If ptCrvZone1 <> 0 Then
                           Dim appearanceSettings As AppearanceSettings = _appearanceList.GetFirstOrNothing(AppearanceObjectType.Curve, ptCrvZone1)
                           If Not appearanceSettings Is Nothing Then
                               newTipText = appearanceSettings.Name
                           Else
                               newTipText = ""
                           End If
                       ElseIf ptCursorId <> 0 Then
                           Dim appearanceSettings As AppearanceSettings = _appearanceList.GetFirstOrNothing(AppearanceObjectType.Cursor, ptCursorId)
                           If Not appearanceSettings Is Nothing Then
                               newTipText = appearanceSettings.Name
                           Else
                               newTipText = ""
                           End If
                       Else
                           newTipText = ""
                       End If
                   End If
                   ' These static locals keep their values between events for this control and
                   ' start at Integer.MinValue before the first tooltip.
                   Static y As Integer = Integer.MinValue
                   Static x As Integer = Integer.MinValue
                   ' Mouse events can arrive before Init has created the manager.
                   If ToolTipManager Is Nothing Then
                       ToolTipManager = Global.Solrato.S200.Evaluation.KineticsAffinity.ToolTipManager.Create()
                   End If
                   ToolTipManager.SetAndPositionToolTip(newTipText, x, y, e.x, e.y, _chart)


               End If
           Catch ex As Exception

               ExceptionManager.Instance.ShowDialog(FindForm(), ex)
           End Try
	End Sub


	''' <summary>
	''' Handle the user releasing any of the mouse buttons
	''' </summary>
	''' <param name="sender">_chart</param>
       Protected Sub Chart_MouseUpEvent(ByVal sender As Object, _
           ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _chart.MouseUpEvent

           Try

               If _trackSelectionId > 0 Then
                   ' A positive result means the tracked area is kept as the selection. If it is
                   ' a different id from the stored one, the previous selection is deleted and
                   ' replaced.
                   Dim retSelId As Integer = BChart5.cSelAEndTrack(_chart.lChart, _trackSelectionId, e.x, e.y, 20, 20)
                   If retSelId > 0 Then
                       'A selection was detected
                       If _selectionId <> _trackSelectionId Then
                           'Delete old selection if any
                           BChart5.cSelDelete(_chart.lChart, _selectionId)
                       End If
                       _selectionId = retSelId
                   Else
                       ' Selection was void
                       If _trackSelectionId = _selectionId Then
                           'Delete old selection if any
                           BChart5.cSelDeleteAll(_chart.lChart)
                           ' A void move of the existing selection removes all selections.
                           _selectionId = 0
                       Else
                           ' A void new selection is discarded, and the old one, hidden on mouse
                           ' down, is shown again.
                           BChart5.cSelDelete(_chart.lChart, _trackSelectionId)
                           BChart5.cSelShow(_chart.lChart, _selectionId, -1)
                       End If
                   End If
                   _trackSelectionId = 0
                   _chart.AllowPopupMenu = True
                   _chart.MousePointer = 0
                   _chart.Refresh()
                   ' This is raised at the end of every tracked selection, even when the
                   ' selection ends up unchanged.
                   RaiseEvent SelectionChanged(Me, _selectionId <> 0)
               End If

               ' Drag state is reset on any button release, whether or not a drag was in
               ' progress.
               _trackVerticalCursor = Nothing
               _trackHorizMirrorCursorId = 0

               _chart.AutoZoom = True
               _leftMouseButtonDown = False
           Catch ex As Exception
               ExceptionManager.Instance.ShowDialog(FindForm(), ex)
           End Try

	End Sub

#End Region

	''' <summary>
	''' Handle user clicking inside the sparklines, OWC's or BioPix
	''' </summary>
	''' <param name="sender">Control being clicked</param>
       Protected Sub _bChart_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chart.GotFocus
           Try
               'Bugfix for, after right click to show menu on chart., we loose focus and was not able
               'to get focus unless dealing with parent form.

               Static alreadyGettingFocus As Boolean = False

               ' The static flag stops a GotFocus that arrives while ParentForm.Focus is still
               ' running from calling Focus again.
               If alreadyGettingFocus Then
                   Return
               End If

               alreadyGettingFocus = True
               If ParentForm IsNot Nothing Then
                   ParentForm.Focus()
               End If
               alreadyGettingFocus = False
           Catch ex As Exception

               ExceptionManager.Instance.ShowDialog(FindForm(), ex)
           End Try
       End Sub
       Private Sub _chart_Zoom(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_ZoomEvent) Handles _chart.Zoom
           Try
               RaiseEvent Zoom(Me, e.bZoom)
           Catch ex As Exception

               ExceptionManager.Instance.ShowDialog(FindForm(), ex)
           End Try
       End Sub

       Private Sub _chart_CustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent) Handles _chart.CustomMenu
           Try
               HandleChartCustomMenu(sender, e)
           Catch ex As Exception

               ExceptionManager.Instance.ShowDialog(FindForm(), ex)
           End Try
       End Sub
       ''' <summary>
       ''' Derived classes can overload this function to handle new custom menu items or
       ''' they can overload to implement their own behavior
       ''' </summary>
       ''' <param name="sender"></param>
       ''' <param name="e"></param>
       Protected Overridable Sub HandleChartCustomMenu(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_CustomMenuEvent)
           Dim retVal As Integer
           Dim labelFont As Font = Nothing
           Dim labelText As String = Nothing

           Select Case e.nID
               Case _APPEARANCE_MENU_ITEM
                   Dim appearanceSettingList As New List(Of AppearanceSettings)
                   Using frm As AppearanceForm = New AppearanceForm()
                       ' Only curve entries are offered; cursor tooltips live in the same list
                       ' but are not restyled. The dialog fills appearanceSettingList with the
                       ' edited entries.
                       Dim dlgResult As DialogResult = frm.DoModal(FindForm(), _appearanceList.Where(Function(a) a.ObjectType = AppearanceObjectType.Curve).ToList(), appearanceSettingList)
                       If dlgResult = DialogResult.Cancel Then
                           ' Exit Select inside Using still disposes the form.
                           Exit Select
                       End If
                   End Using

                   Dim curveType As Integer
                   Dim width As Integer
                   Dim color As Integer
                   Dim marker As Integer
                   Dim size As Integer
                   For Each appearanceSettings As AppearanceSettings In appearanceSettingList
                       ' The attribute read confirms the curve still exists and keeps its line
                       ' type, so only width and color are replaced. A marker, if any, keeps its
                       ' shape and size but takes the new color.
                       retVal = BChart5.cCrvGetAttr(_chart.lChart, appearanceSettings.ChartId, curveType, width, color)
                       If retVal = 0 Then
                           BChart5.cCrvSetAttr(_chart.lChart, appearanceSettings.ChartId, curveType, AppearanceSettings.GetWidth(appearanceSettings.Width), RGB(appearanceSettings.Color.R, appearanceSettings.Color.G, appearanceSettings.Color.B))
                           _appearanceList.AddOrReplace(appearanceSettings)
                           If BChart5.cCrvGetMarker(_chart.lChart, appearanceSettings.ChartId, marker, size, color) = 0 Then
                               BChart5.cCrvSetMarker(_chart.lChart, appearanceSettings.ChartId, marker, size, RGB(appearanceSettings.Color.R, appearanceSettings.Color.G, appearanceSettings.Color.B))
                           End If
                       End If
                   Next

               Case _COPY_SMALL_MENU_ITEM
                   ' The copy swaps in the copy title and thick lines, then undoes both in
                   ' reverse order. labelFont and labelText carry the original title between
                   ' SetCopyTitle and RestoreCopyTitle.
                   SetCopyTitle(labelFont, labelText)
                   Try
                       SetCopyThickCurves(True)
                       Util.CopyGraphHelper.Copy(Handle, _chart.lChart, 350, 200, 1.05)
                   Finally
                       SetCopyThickCurves(False)
                       RestoreCopyTitle(labelFont, labelText)
                   End Try
                   Return

               Case _COPY_MEDIUM_MENU_ITEM
                   SetCopyTitle(labelFont, labelText)
                   Try
                       SetCopyThickCurves(True)
                       Util.CopyGraphHelper.Copy(Handle, _chart.lChart, 550, 350, 1.25)
                   Finally
                       SetCopyThickCurves(False)
                       RestoreCopyTitle(labelFont, labelText)
                   End Try
                   Return

               Case _COPY_LARGE_MENU_ITEM
                   SetCopyTitle(labelFont, labelText)
                   Try
                       SetCopyThickCurves(True)
                       Util.CopyGraphHelper.Copy(Handle, _chart.lChart, 900, 600, 1.6)
                   Finally
                       SetCopyThickCurves(False)
                       RestoreCopyTitle(labelFont, labelText)
                   End Try
                   Return

               ' Any id not handled here, including items added through AddChartCustomMenuItem,
               ' is forwarded to listeners of CustomMenuClicked.
               Case Else
                   ' Pass to derivied class
                   RaiseEvent CustomMenuClicked(sender, e)
           End Select
       End Sub
       ''' <summary>
       ''' The title label, id 1, is given the font of label 3, which is the y-axis quantity label
       ''' set in Init, and the text of TitleForCopy. Its previous font and text are returned
       ''' through the ByRef arguments so RestoreCopyTitle can put them back.
       ''' </summary>
       Private Sub SetCopyTitle(ByRef labelFont As Font, ByRef labelText As String)
           With _chart
               .LabelId = 3
               Dim tempFont As Font = .LabelFont


               .LabelId = 1
               labelFont = .LabelFont
               labelText = .LabelText

               .LabelFont = tempFont
               .LabelText = TitleForCopy

           End With
       End Sub
       Private Sub RestoreCopyTitle(ByRef labelFont As Font, ByRef labelText As String)
           With _chart
               .LabelId = 1
               .LabelFont = labelFont
               .LabelText = labelText
           End With

       End Sub
       Private Sub SetCopyThickCurves(ByVal thick As Boolean)
           Dim curveType As Integer
           Dim width As Integer
           Dim color As Integer
           For Each appearanceSettings As AppearanceSettings In _appearanceList.Where(Function(a) a.ObjectType = AppearanceObjectType.Curve)
               If (BChart5.cCrvGetAttr(_chart.lChart, appearanceSettings.ChartId, curveType, width, color) = 0) Then
                   ' When thick is True, a width value below 8 is raised to 8 before halving, so
                   ' while copying every curve is at least 4. For example, a stored width of 2
                   ' gives Max(8, 2) \ 2 = 4, and 12 gives 6. The color read above is written
                   ' back unchanged. With thick False, the stored Width value itself is written,
                   ' not the width read before the copy.
                   BChart5.cCrvSetAttr(_chart.lChart, appearanceSettings.ChartId, curveType, CInt(If(thick, CType(System.Math.Max(8, CInt(appearanceSettings.Width)) \ 2, AppearanceWidth), appearanceSettings.Width)), color)
               End If
           Next
       End Sub

       ''' <summary>
       ''' This fills the panel's clip area and then a small strip at its top left, both beneath
       ''' the docked chart.
       ''' </summary>
       Private Sub KinChartControl_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _chartPanel.Paint
           DisplayStatusInCharts(e, _chart)
       End Sub

       Private Sub DisplayStatusInCharts(ByVal e As PaintEventArgs, ByVal chart As Control)

           e.Graphics.FillRectangle(Brushes.Azure, e.Graphics.ClipBounds.Left(), e.Graphics.ClipBounds.Top(), e.Graphics.ClipBounds.Width(), e.Graphics.ClipBounds.Height())
           e.Graphics.FillRectangle(Brushes.Pink, 0, 0, 70, 10)
       End Sub

#End Region

   End Class
