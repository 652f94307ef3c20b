Imports System.Drawing
Imports System.Windows.Forms

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Help
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules

Partial Public Class ShowSensorgramForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    Private _dataReader As DataReader
    Private _displayRpt As Boolean
    Private _displayRptId As Boolean
    Private _leftMouseButtonDown As Boolean
    Private _toolTip As ToolTip
    ''' <summary>
    ''' Keys are curve indexes as strings, filled only by CreateSensorgram and
    ''' CreateExpressionCurve. StringDictionary.Add throws ArgumentException if the same curve
    ''' index is added twice.
    ''' </summary>
    Private _toolTipDictionary As Specialized.StringDictionary
    Private _helpTopic As String

    ''' <summary>
    ''' The designer needs this parameterless constructor. Callers must use the DataReader
    ''' overload, because every add method reads from _dataReader.
    ''' </summary>
    Private Sub New()
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Creates instance of ShowSensorgramForm
    ''' </summary>
    ''' <param name="dataReader">Instance of data reader with the opened file to work with </param>
    Public Sub New(ByVal dataReader As DataReader)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _dataReader = dataReader
        _toolTipDictionary = New Specialized.StringDictionary()

        ' Report point flags start off. CreateSensorgram reads them when each curve is added,
        ' so set the properties before adding curves.
        _displayRpt = False
        _displayRptId = False

        ' Delays are in milliseconds: the tooltip shows after 1 s of hovering, stays 5 s, and
        ' takes 0.5 s to switch between curves.
        _toolTip = New ToolTip() 'Create ToolTip
        _toolTip.AutoPopDelay = 5000
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500
        _leftMouseButtonDown = False

        ' LabelId selects which label the following LabelText or LabelOrientation writes go
        ' to, so each text must stay directly after its LabelId.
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
    End Sub


    ''' <summary>
    ''' Shows dialog window and gives the control to the interface
    ''' </summary>
    ''' <param name="parent">Parent form. Cannot be Nothing</param>
    ''' <param name="windowTitle">Window title which will be visible in window title bar. </param>
    Public Sub DoModal(ByVal parent As Form, ByVal windowTitle As String, ByVal helpTopic As String, Optional ByVal width As Integer = 800, Optional ByVal height As Integer = 600)
        ' Kept for the Help button, which passes it unchanged. It stays Nothing until DoModal
        ' is called.
        _helpTopic = helpTopic
        ' Title, icon and size are set inside one suspended layout pass. parent must not be
        ' Nothing, because parent.Icon is read before the dialog opens.
        SuspendLayout()
        Text = windowTitle
        Icon = parent.Icon
        StartPosition = FormStartPosition.CenterParent
        Me.Width = width
        Me.Height = height
        ResumeLayout()
        ' Rescale runs after the final width and height are set and before the dialog shows.
        BChart5Util.BChartRescale(_chart, False, 28, 28)
        ' Blocks until the dialog closes. The Close button and Escape both end it with Cancel.
        ShowDialog(parent)
    End Sub
    ''' <summary>
    ''' Creates curve to the sensogram from cycle.
    ''' </summary>
    ''' <param name="fileNumber">Number of the file(1-4) </param>
    ''' <param name="cycleNumber">Number of the cycle. </param>
    ''' <param name="curveName">Cycle name. </param>
    ''' <param name="chartTitle">Chart title </param>
    ''' <remarks>This variant of the overloaded AddSensogram call automatically get the Tooltip from the dataReader </remarks>
    Public Sub AddSensorgram(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal chartTitle As String)
        CreateSensorgram(fileNumber, cycleNumber, curveName, chartTitle, _dataReader.GetTooltipText(fileNumber, cycleNumber, curveName))
    End Sub
    ''' <summary>
    ''' Creates cervecto the sensgoram from the cycle 
    ''' </summary>
    ''' <param name="fileNumber">Number of the file(1-4) </param>
    ''' <param name="cycleNumber">Cycle number </param>
    ''' <param name="curveName">Cycle name </param>
    ''' <param name="chartTitle">Chart Title </param>
    ''' <param name="toolTip">Tooltip for curve </param>
    ''' <remarks>This variant of the overloaded AddSensorgram call expects to have a tooltip written </remarks>
    Public Sub AddSensorgram(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal chartTitle As String, ByVal toolTip As String)
        CreateSensorgram(fileNumber, cycleNumber, curveName, chartTitle, toolTip)
    End Sub

    ''' <summary>
    ''' Create one expression curve, which based on some expression in the specific part of the curve
    ''' </summary>
    ''' <param name="fileNumber">Number of the file(1-4) </param>
    ''' <param name="cycleNumber">Cycle number</param>
    ''' <param name="curveName">Curve name </param>
    ''' <param name="xStart">Begining of the curve by x axe </param>
    ''' <param name="xStop">End of the curve by x axe </param>
    ''' <param name="color">Curve's color expression </param>
    ''' <param name="toolTip">Tooltip of the function </param>
    Public Sub AddExpressionCurve(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal expression As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color, ByVal toolTip As String)
        CreateExpressionCurve(fileNumber, cycleNumber, curveName, expression, xStart, xStop, color, toolTip)
    End Sub


    ''' <summary>
    ''' Create one expression curve, which based on some expression in the specific part of the curve, automatically generates tooltip 
    ''' </summary>
    ''' <param name="fileNumber">Number of the file(1-4) </param>
    ''' <param name="cycleNumber">Cycle number</param>
    ''' <param name="curveName">Curve name </param>
    ''' <param name="xStart">Begining of the curve by x axe </param>
    ''' <param name="xStop">End of the curve by x axe </param>
    ''' <param name="color">Curve's color expression </param>
    Public Sub AddExpressionCurve(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal expression As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color)
        ' The automatic tooltip is the reader's text with a prefix, so "A" becomes "Fitted -
        ' A". This keeps a fitted curve distinct from the measured curve it came from.
        CreateExpressionCurve(fileNumber, cycleNumber, curveName, expression, xStart, xStop, color, "Fitted - " & _dataReader.GetTooltipText(fileNumber, cycleNumber, curveName))
    End Sub


    ''' <summary>
    ''' With this method it possible add more than one expressionCurve at the same time
    ''' </summary>
    ''' <param name="cycleIds">List of the cycles on which functional curve should be made</param>
    ''' <param name="curveNames">List of curve names for each  function</param>
    ''' <param name="expressionList">List of the string of functions</param>
    ''' <param name="xStartList">List of from where each curve starts</param>
    ''' <param name="xStopList">List of where each curve ends </param>
    ''' <param name="colorList">List of the colors for each curve</param>
    ''' <param name="toolTipList">List of the tooltip for each curve</param>
    Public Sub AddExpressionCurves(ByVal cycleIds As List(Of CycleId), ByVal curveNames As List(Of String), ByVal expressionList As List(Of String), ByVal xStartList As List(Of Double), _
                                   ByVal xStopList As List(Of Double), ByVal colorList As List(Of Color), ByVal toolTipList As List(Of String))
        ' Redraw is off while curves are added, so the chart draws once at the end. If one
        ' curve throws, AutoRedraw stays False and the curves before it remain in the chart.
        _chart.AutoRedraw = False

        Dim currentCycleId As CycleId

        ' Every list is indexed by position in cycleIds. Each list needs at least
        ' cycleIds.Count entries or it throws ArgumentOutOfRangeException; extra entries are
        ' ignored. An empty cycleIds adds nothing.
        For cycleCounter = 0 To cycleIds.Count - 1
            currentCycleId = cycleIds(cycleCounter)
            AddExpressionCurve(currentCycleId.FileNumber, currentCycleId.CycleNumber, curveNames(cycleCounter), expressionList(cycleCounter), xStartList(cycleCounter), xStopList(cycleCounter), colorList(cycleCounter), toolTipList(cycleCounter))
        Next

        _chart.AutoRedraw = True
    End Sub
    ''' <summary>
    ''' this method add more then one curve at the same time
    ''' </summary>
    ''' <param name="cycleIds">list of the cycles which should work as base for the function</param>
    ''' <param name="curveNames">list of the curvenames</param>
    ''' <param name="expressionList">list of the expressions</param>
    ''' <param name="xStartList">list start place for correlating curve</param>
    ''' <param name="xStopList">list of the end place for correlating curve</param>
    ''' <param name="colorList">list of color for curves</param>
    Public Sub AddExpressionCurves(ByVal cycleIds As List(Of CycleId), ByVal curveNames As List(Of String), ByVal expressionList As List(Of String), ByVal xStartList As List(Of Double), _
                            ByVal xStopList As List(Of Double), ByVal colorList As List(Of Color))
        _chart.AutoRedraw = False

        Dim currentCycleId As CycleId

        For cycleCounter = 0 To cycleIds.Count - 1
            currentCycleId = cycleIds(cycleCounter)
            AddExpressionCurve(currentCycleId.FileNumber, currentCycleId.CycleNumber, curveNames(cycleCounter), expressionList(cycleCounter), xStartList(cycleCounter), xStopList(cycleCounter), colorList(cycleCounter))
        Next

        _chart.AutoRedraw = True

    End Sub


    ''' <summary>
    ''' Add sensorgram at the same time for each cycleID
    ''' </summary>
    ''' <param name="cycleIds">CycleId of fileNumber and cyclenumber</param>
    ''' <param name="curveNames">List of the names for each curve </param>
    ''' <param name="chartTitle">Title of the chart </param>
    Public Sub AddSensorgrams(ByVal cycleIds As List(Of CycleId), ByVal curveNames As List(Of String), ByVal chartTitle As String)
        ' Redraw is off during the batch and switched back on after the title is set.
        _chart.AutoRedraw = False

        Dim currentCycleId As CycleId
        For cycleCounter = 0 To cycleIds.Count - 1
            currentCycleId = cycleIds(cycleCounter)
            ' CreateSensorgram writes the chart title on every call, so each curve passes ""
            ' and the real title is written once after the loop.
            AddSensorgram(currentCycleId.FileNumber, currentCycleId.CycleNumber, curveNames(cycleCounter), "")
        Next

        _chart.LabelId = 1
        _chart.LabelText = chartTitle
        _chart.AutoRedraw = True
    End Sub

    ''' <summary>
    ''' Add sensorgram at the same time for each cycleID
    ''' </summary>
    ''' <param name="cycleIds">CycleId of fileNumber and cyclenumber</param>
    ''' <param name="curveNames">List of the names for each curve </param>
    ''' <param name="chartTitle">Title of the chart </param>
    ''' <param name="toolTipList">List of tooltips</param>
    ''' <remarks>This overload uses addSensgram(fileNumber, cycleNumber, curveName, chartTitle, toolTipList) 
    ''' instead of  AddSensgram(fileNumber, cycleNumber, curveName, chartTitle) for the function call;
    ''' it adds the tooltip to the displayed curve</remarks>
    Public Sub AddSensorgrams(ByVal cycleIds As List(Of CycleId), ByVal curveNames As List(Of String), ByVal chartTitle As String, ByVal toolTipList As List(Of String))
        ' Same pattern as the overload above, but with tooltips taken from toolTipList by the
        ' same index as cycleIds.
        _chart.AutoRedraw = False

        Dim currentCycleId As CycleId
        For cycleCounter = 0 To cycleIds.Count - 1
            currentCycleId = cycleIds(cycleCounter)
            AddSensorgram(currentCycleId.FileNumber, currentCycleId.CycleNumber, curveNames(cycleCounter), "", toolTipList(cycleCounter))
        Next

        _chart.LabelId = 1
        _chart.LabelText = chartTitle
        _chart.AutoRedraw = True
    End Sub

    Private Sub CreateSensorgram(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal chartTitle As String, ByVal toolTip As String)
        ' The index returned by DisplayInChart is the tooltip key. Report point flags are read
        ' here, so changing them later does not affect curves already shown.
        Dim curveIndex As Integer = _dataReader.GetCurve(fileNumber, cycleNumber, curveName).DisplayInChart(_chart.lChart, curveName, 0, 6, _displayRpt, _displayRptId)
        _toolTipDictionary.Add(curveIndex.ToString(), toolTip)
        ' The title is overwritten on every call, so the last added curve's chartTitle wins.
        _chart.LabelId = 1
        _chart.LabelText = chartTitle
    End Sub

    Private Sub CreateExpressionCurve(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal expression As String, ByVal xStart As Double, ByVal xStop As Double, ByVal color As Color, ByVal toolTip As String)
        Dim curveIndex As Integer
        ' RGB drops alpha and packs red + green*256 + blue*65536. For example, Color.Red gives
        ' 255.
        curveIndex = BChart5.cCrvExprCreate(_chart.lChart, curveName, expression, xStart, xStop, BChart5UtilDisplayConstants.yAxIndex, BChart5UtilDisplayConstants.stdLineWidth, RGB(color.R, color.G, color.B))
        ' A negative index is an error code. The tooltip is only registered for a curve that
        ' was created.
        If curveIndex < 0 Then
            Throw New BChartException("cCrvExprCreate", curveIndex)
        End If
        _toolTipDictionary.Add(curveIndex.ToString(), toolTip)
    End Sub

    ''' <summary>
    ''' Set Dispay ReportPoint at the end of the curves in chart.
    ''' </summary>
    ''' <value>Use False if NOT to work with report point, True if needs report point on the chart</value>
    ''' <remarks>This property should be set before AddSensogram is calles. Otherwise it will not work </remarks>
    Public WriteOnly Property DisplayReportPoints() As Boolean
        Set(ByVal Value As Boolean)
            _displayRpt = Value
            ' Turning report points off also turns IDs off, so _displayRptId True always
            ' implies _displayRpt True.
            If Not _displayRpt Then
                _displayRptId = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set Dispay ReportPoint at the end of the curves of each sensorgram.
    ''' </summary>
    ''' <value>Use False if NOT to work with ReporPoint, True if needs ReportPoint on the chart </value>
    ''' <remarks>This property should be set before AddSensogram is called. Otherwise it will not work </remarks>
    Public WriteOnly Property DisplayReportPointIDs() As Boolean
        Set(ByVal Value As Boolean)
            _displayRptId = Value
            ' Turning IDs on forces report points on, keeping the same rule from this side.
            If _displayRptId Then
                _displayRpt = True
            End If
        End Set
    End Property

    Private Sub _chart_MouseDownEvent(ByVal sender As Object, ByVal e As AxBchartLib._DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
        Try
            ' Only button value 1 sets the flag. While it is set, MouseMove leaves the tooltip
            ' unchanged.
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
        Try
            If Not _leftMouseButtonDown Then
                Dim cIndex As Integer
                Dim pIndex As Integer
                ' An index of 0 is treated as no curve and clears the tooltip text. pIndex is
                ' not used.
                cIndex = BChart5.cPt2Crv(_chart.lChart, e.x, e.y, pIndex)

                ' Static locals keep the last position between events. Starting at MinValue
                ' makes the first move always set the tooltip.
                Static iLastX As Integer = Integer.MinValue
                Static iLastY As Integer = Integer.MinValue

                Dim strToolTip As String
                If cIndex <> 0 Then
                    ' StringDictionary.Item returns Nothing for an index that has no
                    ' registered tooltip.
                    strToolTip = _toolTipDictionary.Item(cIndex.ToString())
                Else
                    strToolTip = ""
                End If

                ' SetToolTip is only called when the position differs from the last handled
                ' move.
                If iLastX <> e.x OrElse iLastY <> e.y Then
                    _toolTip.SetToolTip(_chart, strToolTip)
                    iLastX = e.x
                    iLastY = e.y
                End If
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

    Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult on a modal form closes it.
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            HelpManager.Instance.ShowHelp(Me, HelpNavigator.Topic, _helpTopic)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


End Class
