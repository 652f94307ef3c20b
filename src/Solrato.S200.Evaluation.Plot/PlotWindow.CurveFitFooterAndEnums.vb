' Wires the plot window's curve-fitting checkboxes and modal footer to the plot instance's
' settings, and declares the window's enumerations. Each checkbox click passes a string key to one
' routine, which updates PlotSettings, syncs the checkboxes with each other and then redraws the
' chart and parameter grid. Closing goes through footer_closeForm: a cancel needs a Yes answer,
' and isClosing records the outcome so frm_closing can let an OS-initiated close through or block
' it. RemoveHandlers runs last, detaching the plot instance's events and closing its view.
Option Strict On

Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles

Imports Syncfusion.Windows.Forms.Grid
Imports System.Drawing

'''<summary>
''' Plot window containing plot chart and settings data grid. Note this is not the Analytes plot window.
'''</summary>
Partial Friend Class PlotWindow
    Inherits MDIChildBaseForm


#Region " Member variables "

    ''' <summary>
    ''' Key strings that UpdateCurveFittingSettingFromCheckBoxes compares by value to pick its
    ''' branch, next to the three fitting-mode keys.
    ''' </summary>
    Private Const _SHOW_CURVEFITTING_PARAMETERS As String = "Curve Parameters"
    Private Const _FIT_BY_COLORS As String = "Fit By Color"

#End Region

#Region " Plot Window "

    ''' <summary>
    ''' Remove the handlers associated this dialog object with injected object, this is needed
    ''' to break need to explicitly add object to garbage collector for collection.
    ''' </summary>
    Protected Overrides Sub RemoveHandlers()
        ' The plot instance's events are detached before CloseView, so no handler on this form
        ' runs during or after the close.
        RemoveHandler _plotInstance.OnCloseWindow, AddressOf _plotInstance_OnCloseWindow
        RemoveHandler _plotInstance.OnShow, AddressOf _plotInstance_OnShow
        RemoveHandler _plotInstance.OnUpdateData, AddressOf _plotInstance_OnUpdateData

        RemoveHandler _noneRadioButton.CheckedChanged, AddressOf OnNoneRadioButton_CheckedChanged
        If _plotInstance IsNot Nothing Then _plotInstance.CloseView()
    End Sub

#Region "Curve fitting settings from checkboxes"
    ''' <summary>
    ''' Every checkbox handler below forwards a fixed key and shows any exception in a dialog, so a
    ''' failure while updating settings does not escape the click event.
    ''' </summary>
    Private Sub _turnOffCurveFitRb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _turnOffCurveFitCb.Click
        Try
            UpdateCurveFittingSettingFromCheckBoxes(_CURVE_FITTING_OFF)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _linearCurveFitRb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _linearCurveFitCb.Click
        Try
            UpdateCurveFittingSettingFromCheckBoxes(_CURVE_FITTING_LINEAR)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _fourParameterRb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fourParameterCb.Click
        Try
            UpdateCurveFittingSettingFromCheckBoxes(_CURVE_FITTING_PARAMETER)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _displayCurveParametersCb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _displayCurveParametersCb.Click
        Try
            UpdateCurveFittingSettingFromCheckBoxes(_SHOW_CURVEFITTING_PARAMETERS)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _FitByColorCb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _FitByColorCb.Click
        Try
            UpdateCurveFittingSettingFromCheckBoxes(_FIT_BY_COLORS)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes by key. Fitting-mode keys set FittingFunction and PlotFittedCurves, then re-derive
    ''' every related checkbox from those settings. For example, clicking linear while fitting is
    ''' off sets Linear and True, which unchecks the turn-off box, checks linear, unchecks
    ''' four-parameter and enables the fit-by-color and parameter boxes.
    ''' </summary>
    Private Sub UpdateCurveFittingSettingFromCheckBoxes(ByVal str As String)
        If str = _CURVE_FITTING_OFF OrElse str = _CURVE_FITTING_LINEAR OrElse str = _CURVE_FITTING_PARAMETER Then
            If str = _CURVE_FITTING_OFF Then
                _plotInstance.PlotSettings.PlotFittedCurves = False
            ElseIf str = _CURVE_FITTING_LINEAR Then
                _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear
                _plotInstance.PlotSettings.PlotFittedCurves = True
            ElseIf str = _CURVE_FITTING_PARAMETER Then
                _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter
                _plotInstance.PlotSettings.PlotFittedCurves = True
            End If
            ' The turn-off box is written from the setting and then read back into
            ' PlotFittedCurves, keeping the two equal.
            _turnOffCurveFitCb.Checked = Not _plotInstance.PlotSettings.PlotFittedCurves
            _plotInstance.PlotSettings.ShowParameterGrid = _displayCurveParametersCb.Checked
            _plotInstance.PlotSettings.PlotFittedCurves = Not _turnOffCurveFitCb.Checked
            ' The linear and four-parameter boxes are kept mutually exclusive and both cleared
            ' when fitting is off.
            If Not _plotInstance.PlotSettings.PlotFittedCurves Then
                _fourParameterCb.Checked = False
                _linearCurveFitCb.Checked = False
            ElseIf _plotInstance.PlotSettings.FittingFunction = FittingFunction.Parameter Then
                _fourParameterCb.Checked = True
                _linearCurveFitCb.Checked = False
            ElseIf _plotInstance.PlotSettings.FittingFunction = FittingFunction.Linear Then
                _fourParameterCb.Checked = False
                _linearCurveFitCb.Checked = True
            End If
            ' Fit-by-color cannot stay on without fitted curves, so the setting and its box are
            ' cleared together.
            If Not _plotInstance.PlotSettings.PlotFittedCurves And _plotInstance.PlotSettings.FitByColors Then
                _plotInstance.PlotSettings.FitByColors = False
                _FitByColorCb.Checked = False
            End If
            _FitByColorCb.Enabled = Not _turnOffCurveFitCb.Checked
            _displayCurveParametersCb.Enabled = Not _turnOffCurveFitCb.Checked
        ElseIf str = _FIT_BY_COLORS Then
            _plotInstance.PlotSettings.FitByColors = _FitByColorCb.Checked
        ElseIf str = _SHOW_CURVEFITTING_PARAMETERS Then
            _plotInstance.PlotSettings.ShowParameterGrid = _displayCurveParametersCb.Checked
            UpdateParameterGrid()
            Return
        End If
        ' Points are recreated before the chart and grid update, since both read the newly
        ' computed fit.
        _plotInstance.CreatePlotPoints()
        UpdateChart()
        UpdateParameterGrid()
    End Sub

#End Region

    Private Sub footer_closeForm(ByVal sender As Object, ByVal e As CloseFormEventArgs) Handles modalFormFooter.CloseForm
        Try
            ' A cancel asks for confirmation, with a message chosen by whether the window edits
            ' default settings or creates a new plot.
            If e.DialogResult = DialogResult.Cancel Then
                ' this dialog in edit mode means default plot settings
                Dim msgStr As String
                If _plotInstance.EditMode Then
                    msgStr = [Shared].Util.GetMessage("MSG_NOT_SAVE_CHANGE_PLOT_NONCONTROL")
                Else
                    msgStr = [Shared].Util.GetMessage("MSG_DONT_CREATE_NEW_PLOT_NONCONTROL")
                End If
                If [Shared].Util.EvalMessageBox(msgStr, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Setting this lets frm_closing pass the close through without asking
                    ' again; it is set first, since Mono closes the form as DialogResult is set.
                    isClosing = True
                    Me.DialogResult = DialogResult.Cancel
                Else
                    ' Answering No leaves DialogResult unchanged and skips RemoveHandlers, so the
                    ' window stays open and wired.
                    isClosing = False
                    Exit Sub
                End If
            Else
                isClosing = True
                Me.DialogResult = DialogResult.OK
            End If
            ' PlotCanceled fires for every confirmed cancel, never for OK.
            If Me.DialogResult <> DialogResult.OK Then
                RaiseEvent PlotCanceled(Me, Nothing)
            End If

            RemoveHandlers()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Help Button Clicked event, show help file
    ''' </summary>
    Private Sub footer_showHelp(ByVal sender As Object, ByVal e As ShowHelpEventArgs) Handles modalFormFooter.ShowHelp
        ' Cancel is set on the event args, and the topic from GetHelpTopic is shown for this
        ' window.
        e.Cancel = True
        Plot.ShowHelpTopic(Me, GetHelpTopic())
        Return
    End Sub

    ''' <summary>
    ''' Remove handlers when return to proccess page
    ''' </summary>
    Private Sub frm_closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Sensogram plots, result views and closes already confirmed through the footer pass
        ' straight through with no prompt.
        If _plotInstance.EvaluationPlotType = EvaluationPlotType.Sensogram OrElse isClosing OrElse IsResultView Then Return

        ' Avoid MDI tab being closed when the dialog is closed by the OS
        Dim args As New CloseFormEventArgs(DialogResult.Cancel)
        ' The OS close is treated as a footer cancel, so the user gets the same confirmation
        ' prompt.
        footer_closeForm(sender, args)
        ' isClosing is true only after a Yes answer, so answering No cancels the close.
        e.Cancel = Not isClosing

        Return

    End Sub

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Values other than VisiblePoints are distinct powers of two, so styles can be combined with
    ''' Or. VisiblePoints is zero and adds no bit.
    ''' </summary>
    Friend Enum AxisAutoScaleStyle As Integer
        VisiblePoints = 0
        IncludeHidden = 1
        ForceIntegerScale = 2
        PointMarker = 4
        PointLabel = 8
        InitializeAutoScale = 16
        AddMargin = 32
        IncludeCursors = 64
        IncludeAreaSelections = 128
    End Enum

    ''' <summary>
    ''' XAxis shares 0 with Bottom and YAxis shares 2 with Left, so these names are aliases for the
    ''' same values.
    ''' </summary>
    Friend Enum AxisPosition As Short
        XAxis = 0
        YAxis = 2
        Bottom = 0
        Top = 1
        Left = 2
        Right = 3
    End Enum

    Friend Enum AxisScaleType As Short
        Manual = 0
        Adjust = 1
        Incremental = 2
        User = 3
    End Enum

    Private Enum KeywordColumnType As Integer
        Keyword = 0
        RackPosition = 1
    End Enum

    Friend Enum LabelOrientation As Short
        Horizontal = 0
        VerticalTopDown = 1
        UpSideDown = 2
        VerticalBottomUp = 3
    End Enum

    Friend Enum LabelPosition As Short
        LeftTop = 0
        CenterTop = 1
        RightTop = 2
        LeftCenter = 3
        RightCenter = 4
        LeftBottom = 5
        CenterBottom = 6
        RightBottom = 7
    End Enum

    Friend Enum LineStyle As Integer
        Solid = 0
        Dash = 1
        Dot = 2
        DashDot = 3
        DashDotDot = 4
        Null = 5
        InsideFrame = 6
    End Enum

    Friend Enum MarkerStyle As Integer
        None = 0
        Cross = 1
        X = 2
        Square = 3
        SolidSquare = 4
        Diamond = 5
        SolidDiamond = 6
        TriUp = 7
        SolidTriUp = 8
        TriDown = 9
        SolidTriDown = 10
        ''' <summary>
        ''' These two values are separate high bits well above the 0 to 10 range of the basic
        ''' styles, so neither overlaps any of them.
        ''' </summary>
        ThreePointRPoint = 32768
        ThreePointAPoint = 16384
    End Enum

    Private Enum RankingValue As Integer
        High = 0
        Medium = 1
        Low = 2
    End Enum

#End Region

End Class
