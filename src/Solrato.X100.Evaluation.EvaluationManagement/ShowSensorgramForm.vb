' Shows sensorgram curves from a DataReader in a modal dialog with a chart control, and shows each
' curve's tooltip text when the mouse rests over it. The constructor sets the chart labels and
' tooltip timing. Callers set the report-point properties, add curves with AddSensorgram or
' AddSensorgrams, and then call DoModal, which sizes the form, rescales the chart and shows it.
' Each curve's display id is mapped to its tooltip text in a string dictionary, and the mouse-move
' handler looks texts up there. The mouse-down and mouse-up handlers track the button state so
' that no tooltip lookup happens while button 1 is held.
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Windows.Forms
Imports AxBchartLib
Imports System.Collections.Specialized
Imports Solrato.Data.EvaluationDataManagement

Public Class ShowSensorgramForm

    Private Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader)
        MyBase.New()
        InitializeComponent()

        _dataReader = dataReader
        _toolTipDictionary = New System.Collections.Specialized.StringDictionary

        _displayRpt = False
        _displayRptId = False
        _toolTip = New ToolTip
        _toolTip.AutoPopDelay = 5000 ' milliseconds
        _toolTip.InitialDelay = 1000
        _toolTip.ReshowDelay = 500

        _leftMouseButtonDown = False

        ' Set bchart labels 
        With _chart
            ' Each LabelId selects the label that the following LabelText or LabelOrientation
            ' applies to, so every id must come before its settings.
            .LabelId = 6
            .LabelText = "Time"
            .LabelId = 7
            .LabelText = "s"
            .LabelId = 3
            .LabelOrientation = 3 'for Y label
            .LabelText = "Response"
            .LabelId = 0
            .LabelText = "RU"
            .AllowPopupMenu = True       ' Enable popup menu
        End With

        BChart5Util.BChartRescaleInitialize(_chart)
    End Sub

    Public Sub DoModal(ByVal parent As System.Windows.Forms.Form, ByVal windowTitle As String, ByVal helpTopic As String, Optional ByVal width As Integer = 800, Optional ByVal height As Integer = 600)
        _helpTopic = helpTopic
        Me.SuspendLayout()
        Me.Text = windowTitle
        Me.Icon = parent.Icon
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Width = width
        Me.Height = height
        Me.ResumeLayout()

        ' The chart is rescaled after the width and height are set, so it fits the final form
        ' size.
        BChart5Util.BChartRescale(_chart, False, 28, 28)

        ' The help navigator is called here with False, while the help button passes True for the
        ' same topic.
        EvaluationItemBase.ShowHelpNavigator(Me, _helpTopic, "", False)
        Me.ShowDialog(parent)
    End Sub

    Public Sub AddSensorgram(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String, ByVal chartTitle As String)
        ' Display curve
        Dim sensorgramCurve As CurveItem = _dataReader.GetCurve(fileNumber, cycleNumber, curveName)
        ' The id returned for the drawn curve is the key shared by the tooltip dictionary and the
        ' hit test in the mouse-move handler. The report-point flags are read now, so changing
        ' them later does not affect curves already added.
        Dim dwId As Integer = sensorgramCurve.DisplayInChart(_chart.lChart, curveName, 0, 6, _displayRpt, _displayRptId)

        ' StringDictionary.Add throws if the key already exists, so each curve's id must be new.
        _toolTipDictionary.Add(dwId.ToString, _dataReader.GetTooltipText(fileNumber, cycleNumber, curveName))

        ' The title is replaced on every call. AddSensorgrams passes an empty title for each curve
        ' and sets its own title once after the loop.
        _chart.LabelId = 1
        _chart.LabelText = chartTitle
    End Sub

    Public Sub AddSensorgrams(ByVal cycleIds As List(Of CycleId), ByVal curveNames As List(Of String), ByVal chartTitle As String)
        ' Turn off redrawing while the curves are added
        _chart.AutoRedraw = False

        ' Cycle ids and curve names are paired by index. curveNames needs at least cycleIds.Count
        ' entries, or the loop fails partway through with AutoRedraw still off.
        For index As Integer = 0 To cycleIds.Count - 1
            Dim currentCycleId As CycleId = CType(cycleIds(index), CycleId)
            AddSensorgram(currentCycleId.FileNumber, currentCycleId.CycleNumber, curveNames(index), "")
        Next

        _chart.LabelId = 1
        _chart.LabelText = chartTitle

        ' Redraw chart
        _chart.AutoRedraw = True
    End Sub

    ''' <summary>
    ''' Turning points off also turns their IDs off. For example, setting DisplayReportPointIDs to
    ''' True and then this property to False leaves both flags False.
    ''' </summary>
    Public WriteOnly Property DisplayReportPoints() As Boolean
        Set(ByVal value As Boolean)
            _displayRpt = value
            If (Not _displayRpt) Then
                _displayRptId = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turning IDs on forces points on, so IDs are never shown without their points.
    ''' </summary>
    Public WriteOnly Property DisplayReportPointIDs() As Boolean
        Set(ByVal value As Boolean)
            _displayRptId = value
            If (_displayRptId) Then
                _displayRpt = True
            End If
        End Set
    End Property

    Private Sub _chart_MouseDownEvent(ByVal sender As Object, ByVal e As _DBchartEvents_MouseDownEvent) Handles _chart.MouseDownEvent
        Try
            ' Button value 1 sets the flag and any other button clears it. While the flag is set,
            ' mouse moves skip the tooltip lookup.
            If e.button = 1 Then
                _leftMouseButtonDown = True
            Else
                _leftMouseButtonDown = False
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _chart_MouseMoveEvent(ByVal sender As Object, ByVal e As _DBchartEvents_MouseMoveEvent) Handles _chart.MouseMoveEvent
        Try
            If _leftMouseButtonDown Then
                Exit Sub
            End If

            Dim dwId As Integer
            Dim iSegment As Integer
            ' cPt2Crv returns the id of the curve under the pointer, or 0 when there is none.
            dwId = Solrato.Data.DataManagementBase.BChart5.cPt2Crv(_chart.lChart, e.x, e.y, iSegment)

            If dwId <> 0 Then
                ' These static locals keep their values across calls for all curves. The tooltip
                ' is set again only when the position changes, so a repeated move event at the
                ' same x and y does nothing.
                Static lastX As Integer = Integer.MinValue
                Static lastY As Integer = Integer.MinValue

                If lastX <> e.x OrElse lastY <> e.y Then
                    _toolTip.SetToolTip(_chart, _toolTipDictionary(dwId.ToString))
                    lastX = e.x
                    lastY = e.y
                End If
            Else
                ' Empty text clears the tooltip when the pointer is not over a curve.
                _toolTip.SetToolTip(_chart, "")
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _chart_MouseUpEvent(ByVal sender As Object, ByVal e As _DBchartEvents_MouseUpEvent) Handles _chart.MouseUpEvent
        Try
            _leftMouseButtonDown = False
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult on the modal form closes it, and ShowDialog in DoModal returns.
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            EvaluationItemBase.ShowHelpNavigator(Me, _helpTopic, "", True)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private _dataReader As Solrato.Data.EvaluationDataManagement.DataReader
    Private _displayRpt As Boolean
    Private _displayRptId As Boolean
    Private _leftMouseButtonDown As Boolean
    Private _toolTip As System.Windows.Forms.ToolTip
    Private _toolTipDictionary As System.Collections.Specialized.StringDictionary
    Private _helpTopic As String

End Class
