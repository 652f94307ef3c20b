' Shows a modal window that plots sensorgram curves read through a DataReader on a BChart control,
' optionally adjusted by SensorgramShared. Callers construct the form with a reader, queue raw
' curves with AddSensorgram or AddSensorgrams, then call DoModal, which builds and plots the
' curves, shows the dialog, and disposes the plotted items after it closes. CreateAdjustedCurves
' is the central rebuild path: it discards the current SensorgramCurveItem list, produces a new
' one (adjusted or plain) and hands it to PlotSensorgramCurves, which redraws the chart and
' refills the tooltip dictionary keyed by chart point id. Menu handlers and the adjustment dialog
' change the display flags or the shared AdjustmentSettings and then rebuild again, while the
' mouse handlers read the dictionary to label the curve under the pointer.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Help
Imports Solrato.S200.SharedModules
Imports System.Collections.Specialized

Public Class SensorgramLightForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Variable declarations "
    ''' <summary>
    ''' Source of the raw curves and of tooltip text, and also passed to the adjustment dialog.
    ''' </summary>
    Private _dataReader As DataReader
    ''' <summary>
    ''' The two display flags are kept consistent by their properties: IDs on implies markers on,
    ''' and markers off implies IDs off.
    ''' </summary>
    Private _displayRpt As Boolean
    Private _displayRptId As Boolean
    ''' <summary>
    ''' While the left button is held, mouse moves skip the tooltip hit test.
    ''' </summary>
    Private _leftMouseButtonDown As Boolean
    Private _toolTip As ToolTip
    Private _chartTitle As String

    ''' <summary>
    ''' Maps each point id returned by DisplayInChart, as a current-culture string, to its tooltip
    ''' text; cleared and refilled on every plot.
    ''' </summary>
    Private _toolTipDictionary As StringDictionary

    ''' <summary>
    ''' Holds the adjustment choices across rebuilds; CreateAdjustedCurves may reset them to None,
    ''' and that reset persists for later rebuilds.
    ''' </summary>
    Private _adjustmentSettings As AdjustmentSettings

    ''' <summary>
    ''' Raw curves in the order added; the form never clears this list, so repeated Add calls
    ''' accumulate curves.
    ''' </summary>
    Private _curves As List(Of CurveItem)
    ''' <summary>
    ''' Items currently plotted; the form disposes them before each rebuild and after the dialog
    ''' closes.
    ''' </summary>
    Private _sensorgramCurves As List(Of SensorgramCurveItem)

    Friend Enum HelpTopic As Integer
        Shared_ShowSensorgram = 0
    End Enum

    Private _helpTopic As HelpTopic
#End Region

#Region " Management related commands "
    ''' <summary>
    ''' Kept private so that callers must supply a DataReader.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

#Region " Public methods "
    ''' <summary>
    ''' Defaults to zeroing X at the start of the injection named "Sample 1" and Y at the report
    ''' point "baseline", with blank subtraction by blank sample name; if any curve cannot be
    ''' adjusted this way, the first rebuild silently falls back to no adjustment.
    ''' </summary>
    Public Sub New(ByVal dataReader As DataReader)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _dataReader = dataReader
        _adjustmentSettings = New AdjustmentSettings
        _adjustmentSettings.XAdjustmentType = SensorgramAdjustmentType.ZeroAtInjection
        _adjustmentSettings.XInjectionName = "Sample 1"
        _adjustmentSettings.XInjectionEvent = InjectionEventType.AtStart
        _adjustmentSettings.YAdjustmentType = SensorgramAdjustmentType.ZeroAtReportPoint
        _adjustmentSettings.YReportPointName = "baseline"
        _adjustmentSettings.BlankSubtractionType = BlankSubtractionType.BlankSampleName
        _toolTipDictionary = New StringDictionary

        _displayRpt = False
        _displayRptId = False
        _toolTip = New ToolTip()
        _toolTip.AutoPopDelay = 5000
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500
        _leftMouseButtonDown = False

        ' Each LabelId assignment selects the label that the following LabelText or
        ' LabelOrientation writes apply to, so every id must stay directly before its settings.
        With _chart

            .LabelId = 6
            .LabelText = "Time"

            .LabelId = 7
            .LabelText = "s"

            .LabelId = 3
            .LabelOrientation = 3
            .LabelText = "Response"

            .LabelId = 0
            .LabelText = "RU"

            .AllowPopupMenu = True
        End With
        BChart5Util.BChartRescaleInitialize(_chart)
        _curves = New List(Of CurveItem)
        _sensorgramCurves = New List(Of SensorgramCurveItem)
    End Sub
    ''' <summary>
    ''' Blocks until the window closes; width and height default to 800 by 600.
    ''' </summary>
    Public Sub DoModal(ByVal parent As Form, ByVal windowTitle As String, Optional ByVal width As Integer = 800,
        Optional ByVal height As Integer = 600)
        _helpTopic = HelpTopic.Shared_ShowSensorgram
        SuspendLayout()
        Me.Text = windowTitle
        Me.Icon = parent.Icon
        StartPosition = FormStartPosition.CenterParent
        Me.Width = width
        Me.Height = height
        ResumeLayout()
        ' Uses defaultAdjustment True, so a missing reference point falls back to unadjusted
        ' curves instead of prompting before the window is even visible.
        CreateAdjustedCurves(True)
        ' The checked menu item mirrors the flags; IDs are tested first because IDs on always
        ' implies markers on.
        If DisplayReportPointIDs Then
            _markerAndIdMenuItem.Checked = True
        ElseIf DisplayReportPoints Then
            _markerMenuItem.Checked = True
        Else
            _offMenuItem.Checked = True
        End If
        ShowDialog(parent)

        ' Only the plotted items are disposed; _curves survives, so a second DoModal replots the
        ' same raw curves.
        For Each sensorgramCurve As SensorgramCurveItem In _sensorgramCurves
            sensorgramCurve.Dispose()
        Next
        _sensorgramCurves.Clear()
    End Sub

    ''' <summary>
    ''' Reads the curve immediately; each call overwrites the chart title, so the last title wins.
    ''' </summary>
    Public Sub AddSensorgram(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal chartTitle As String)
        _chartTitle = chartTitle
        _curves.Add(_dataReader.GetCurve(fileNumber, cycleNumber, curveName))
    End Sub

    ''' <summary>
    ''' Pairs cycleIds(i) with curveNames(i) by index, so curveNames needs at least as many entries
    ''' as cycleIds or the indexer throws.
    ''' </summary>
    Public Sub AddSensorgrams(ByVal cycleIds As List(Of CycleId), ByVal curveNames As List(Of String), _
        ByVal chartTitle As String)
        _chartTitle = chartTitle
        For i As Integer = 0 To cycleIds.Count - 1
            Dim cycleId As CycleId = cycleIds(i)
            _curves.Add(_dataReader.GetCurve(cycleId.FileNumber, cycleId.CycleNumber, curveNames(i)))
        Next
    End Sub

    ''' <summary>
    ''' If both axes are None, plain curves are plotted. Otherwise each raw curve is adjusted;
    ''' Nothing means it could not be. The first failure either silently resets to unadjusted
    ''' (defaultAdjustment True) or asks the user, where No also resets; the reset plots every curve
    ''' plainly and ends the loop. Returned curves that are not IsAdjusted are disposed and left
    ''' out.
    ''' </summary>
    Private Sub CreateAdjustedCurves(ByVal defaultAdjustment As Boolean)
        Dim sensorgramCurve As SensorgramCurveItem = Nothing
        Dim showError As Boolean
        Dim isAdjusted As Boolean = False
        For Each sensorgramCurveItem As SensorgramCurveItem In _sensorgramCurves
            sensorgramCurveItem.Dispose()
        Next
        _sensorgramCurves.Clear()
        Try
            If _adjustmentSettings.XAdjustmentType = SensorgramAdjustmentType.None _
                And _adjustmentSettings.YAdjustmentType = SensorgramAdjustmentType.None Then
                CreateSensorgramCurves(_curves)
                PlotSensorgramCurves(_sensorgramCurves)
            Else
                For Each curveItem As CurveItem In _curves
                    sensorgramCurve = _
                        SensorgramShared.AdjustSensorgramCurve(_dataReader, curveItem, _
                            _adjustmentSettings)
                    ' showError turns True after the first failure the user accepts, so the
                    ' question is asked at most once per rebuild and later failures are just
                    ' skipped.
                    If sensorgramCurve Is Nothing AndAlso (Not showError) Then
                        If defaultAdjustment Then
                            _adjustmentSettings.XAdjustmentType = SensorgramAdjustmentType.None
                            _adjustmentSettings.YAdjustmentType = SensorgramAdjustmentType.None
                            _adjustmentSettings.BlankSubtractionEnabled = False
                            isAdjusted = True
                            CreateSensorgramCurves(_curves)
                            PlotSensorgramCurves(_sensorgramCurves)
                            Exit For
                        Else
                            Dim result As DialogResult = Util.EvalMessageBox("You have " & _
                                "selected a reference point for adjustment that is not present in all selected " & _
                                "sensorgrams. Do you want to continue with the adjustment?" & vbCrLf & _
                                "Sensorgrams that cannot be adjusted will not be shown. ", _
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If result = DialogResult.No Then
                                _adjustmentSettings.XAdjustmentType = SensorgramAdjustmentType.None
                                _adjustmentSettings.YAdjustmentType = SensorgramAdjustmentType.None
                                _adjustmentSettings.BlankSubtractionEnabled = False
                                isAdjusted = True
                                CreateSensorgramCurves(_curves)
                                PlotSensorgramCurves(_sensorgramCurves)
                                Exit For
                            End If
                        End If
                        ' Reached only when the user answered Yes, because both reset paths leave
                        ' the loop with Exit For.
                        showError = True
                    End If
                    If sensorgramCurve IsNot Nothing Then
                        If sensorgramCurve.IsAdjusted Then
                            'Sensorgrams with curves that were not adjusted
                            '(because there is no blank curve) should not be plotted.
                            _sensorgramCurves.Add(sensorgramCurve)
                        Else
                            sensorgramCurve.Dispose()
                        End If
                    End If
                Next
                ' isAdjusted marks that the reset path already plotted the plain curves, so
                ' plotting again here is skipped.
                If Not isAdjusted Then
                    'Plot the adjusted curves
                    PlotSensorgramCurves(_sensorgramCurves)
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Clears all curves and stored point positions from the chart, draws each item with a cycled
    ''' color and rebuilds the tooltip map; redraw is suspended throughout and restored in Finally
    ''' even when a step throws.
    ''' </summary>
    Private Sub PlotSensorgramCurves(ByVal sensorgramCurves As List(Of SensorgramCurveItem))
        Dim errorNo, curveNumber, pointId As Integer
        Dim color As System.Drawing.Color
        Try
            _chart.AutoRedraw = False

            'Delete curves
            errorNo = BChart5.cCrvDeleteAll(_chart.lChart)
            ' Negative return codes from the native chart calls are turned into BChartException so
            ' the shared handler reports them.
            If errorNo < 0 Then
                Throw New BChartException("cCrvDeleteAll", errorNo)
            End If

            'Delete old positional information
            errorNo = BChart5.cPointRemoveAll(_chart.lChart)
            If errorNo < 0 Then
                Throw New BChartException("cPointRemoveAll", errorNo)
            End If

            _toolTipDictionary.Clear()
            For Each sensorgramCurve As SensorgramCurveItem In sensorgramCurves
                curveNumber += 1
                ' curveNumber is incremented before use, so with three colors the curves get
                ' Colors(1), Colors(2), Colors(0), Colors(1) and so on.
                color = _adjustmentSettings.Colors(curveNumber Mod _adjustmentSettings.Colors.Length)
                sensorgramCurve.Color = color
                pointId = sensorgramCurve.DisplayInChart(_chart, DisplayReportPoints, DisplayReportPointIDs)
                ' StringDictionary.Add throws on an existing key, so each point id that
                ' DisplayInChart returns must be distinct within one plot.
                _toolTipDictionary.Add(pointId.ToString(CultureInfo.CurrentCulture), _
                    _dataReader.GetTooltipText(sensorgramCurve.FileNumber, sensorgramCurve.CycleNumber, _
                    sensorgramCurve.Name))
            Next

            ' Label id 1 receives the chart title set by the Add methods.
            _chart.LabelId = 1
            _chart.LabelText = _chartTitle

            ' set scale
            Dim width As Integer = 540
            Dim height As Integer = 540
            ' Rescales with a fixed 540 by 540 size regardless of the form's current size.
            BChart5Util.BChartRescale(_chart, False, width, height)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        Finally
            _chart.AutoRedraw = True
        End Try
    End Sub

    ''' <summary>
    ''' Wraps each raw curve unadjusted, replacing and disposing any previous items; the caller
    ''' still has to plot the result.
    ''' </summary>
    Private Sub CreateSensorgramCurves(ByVal curves As List(Of CurveItem))
        Dim sensorgramCurve As SensorgramCurveItem
        Try
            For Each sensorgramCurveItem As SensorgramCurveItem In _sensorgramCurves
                sensorgramCurveItem.Dispose()
            Next
            _sensorgramCurves.Clear()
            For Each curveItem As CurveItem In curves
                sensorgramCurve = New SensorgramCurveItem(curveItem)
                _sensorgramCurves.Add(sensorgramCurve)
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub
#End Region

#Region " Public properties "

    Public Property DisplayReportPoints() As Boolean
        Get
            Return _displayRpt
        End Get
        Set(ByVal Value As Boolean)
            ' Turning markers off also turns IDs off.
            _displayRpt = Value
            If Not _displayRpt Then
                _displayRptId = False
            End If
        End Set
    End Property

    Public Property DisplayReportPointIDs() As Boolean
        Get
            Return _displayRptId
        End Get
        Set(ByVal Value As Boolean)
            ' Turning IDs on forces markers on; turning IDs off leaves markers unchanged.
            _displayRptId = Value
            If _displayRptId Then
                _displayRpt = True
            End If
        End Set
    End Property

#End Region

#Region " Event handlers "

    Private Sub _chart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
        Try
            ' Button value 1 is treated as the left button; any other button clears the drag
            ' state.
            If e.button = 1 Then
                _leftMouseButtonDown = True
            Else
                _leftMouseButtonDown = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _chart_MouseMoveEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseMoveEvent) Handles _chart.MouseMoveEvent
        Dim id As Integer
        Dim dataPoint As Integer
        Try
            If _leftMouseButtonDown Then Return
            ' Hit-tests the pointer against the plotted curves; an id of 0 means no curve is under
            ' it and the tooltip is cleared.
            id = BChart5.cPt2Crv(_chart.lChart, e.x, e.y, dataPoint)
            ' Static locals keep the last pointer position between events, so SetToolTip runs only
            ' when the pointer has actually moved.
            Static x As Integer = Integer.MinValue
            Static y As Integer = Integer.MinValue
            Dim tooltip As String
            If id <> 0 Then
                ' The StringDictionary indexer returns Nothing for an unknown id rather than
                ' throwing.
                tooltip = _toolTipDictionary(id.ToString(CultureInfo.CurrentCulture))
            Else
                tooltip = ""
            End If
            If x <> e.x OrElse y <> e.y Then
                _toolTip.SetToolTip(_chart, tooltip)
                x = e.x
                y = e.y
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _chart_MouseUpEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseUpEvent) Handles _chart.MouseUpEvent
        Try
            _leftMouseButtonDown = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles _closeButton.Click
        Try
            ' Setting DialogResult closes the modal window, which returns control to DoModal's
            ' cleanup.
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles _helpButton.Click
        Try
            HelpManager.Instance.ShowHelp(Me, System.Windows.Forms.HelpNavigator.Topic, _helpTopic)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
    Private Sub _adjustSensorgramsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        _adjustSensorgramsMenuItem.Click
        ' Only OK triggers a rebuild, which uses defaultAdjustment False so that a reference point
        ' missing from some curves prompts the user instead of silently resetting.
        Dim dlg As New AdjustSensorgramDialog
        Dim result As DialogResult = dlg.DoModal(Me, _dataReader, _adjustmentSettings, SettingsMode.ReducedSettings)
        If result = DialogResult.OK Then
            CreateAdjustedCurves(False)
        End If
    End Sub

    ''' <summary>
    ''' The three display items act as a radio group; clicking the item that is already checked does
    ''' nothing.
    ''' </summary>
    Private Sub _offMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _offMenuItem.Click
        If Not _offMenuItem.Checked Then
            DisplayReportPoints = False
            DisplayReportPointIDs = False
            _offMenuItem.Checked = True
            _markerMenuItem.Checked = False
            _markerAndIdMenuItem.Checked = False
            ' A full rebuild is needed because the flags are read only when DisplayInChart draws
            ' each curve.
            CreateAdjustedCurves(False)
        End If
    End Sub

    Private Sub _markerMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _markerMenuItem.Click
        If Not _markerMenuItem.Checked Then
            DisplayReportPoints = True
            DisplayReportPointIDs = False
            _offMenuItem.Checked = False
            _markerMenuItem.Checked = True
            _markerAndIdMenuItem.Checked = False
            CreateAdjustedCurves(False)
        End If
    End Sub

    ''' <summary>
    ''' Setting IDs after markers matches the property rules, and the rebuild redraws the markers
    ''' with their IDs.
    ''' </summary>
    Private Sub _markerAndIdMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _markerAndIdMenuItem.Click
        If Not _markerAndIdMenuItem.Checked Then
            DisplayReportPoints = True
            DisplayReportPointIDs = True
            _offMenuItem.Checked = False
            _markerMenuItem.Checked = False
            _markerAndIdMenuItem.Checked = True
            CreateAdjustedCurves(False)
        End If
    End Sub

#End Region

End Class
