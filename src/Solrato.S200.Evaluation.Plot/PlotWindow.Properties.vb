' Exposes the plot window's state and controls to the rest of the class: a result-view flag, a
' table linking chart curves to sensorgram curves, the value and parameter grids, and the ranking,
' cut-off and report-point adjustment settings. The settings-based properties read
' `_plotInstance.PlotSettings` on every call rather than caching it, so `_plotInstance` must be
' assigned before any of them is used. `CurrentCutOff` chooses which curve's cut-off applies from
' the fragment-screen flag and the current curve selection. The WithEvents control fields let
' `Handles` clauses attach to the events of the adjustment, cut-off, ranking and curve-fit
' controls.
Imports Solrato.Math
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Framework
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules

Partial Friend Class PlotWindow
    Inherits MDIChildBaseForm


#Region " Private/Protected Fields "
#End Region ' Private/Protected Fields

#Region " Properties "

    Public Event PlotCanceled As EventHandler

    Friend Property IsResultView() As Boolean
        Get
            Return _isResultView
        End Get
        Set(ByVal value As Boolean)
            _isResultView = value
        End Set
    End Property

    ''' <summary>
    ''' A non-generic Hashtable, so keys and values come back as Object and callers must cast them.
    ''' The setter stores the reference it is given, so later changes to that table are seen through
    ''' this property.
    ''' </summary>
    Friend Property ChartCurvesToSensorgramCurves() As System.Collections.Hashtable
        Get
            Return _chartCurvesToSensorgramCurves
        End Get
        Set(ByVal value As System.Collections.Hashtable)
            _chartCurvesToSensorgramCurves = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the value grid control itself. ReadOnly only stops the control from being replaced;
    ''' callers can still change its cells and layout directly.
    ''' </summary>
    Friend ReadOnly Property Table() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _valueGridControl
        End Get
    End Property

    Friend ReadOnly Property ParameterTable() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _parameterGridControl
        End Get
    End Property

    ''' <summary>
    ''' Not cached: each read goes through `_plotInstance`, so a change to the plot settings shows
    ''' up here at once.
    ''' </summary>
    Private ReadOnly Property RankingCutOff() As RankingCutOff
        Get
            Return _plotInstance.PlotSettings.RankingCutOff
        End Get
    End Property

    ''' <summary>
    ''' Reads the Y-axis setting, which is separate from the X-axis adjustment below, so the two
    ''' axes can be adjusted differently.
    ''' </summary>
    Private ReadOnly Property YAxisReportPointAdjustment() As ReportPointAdjustment
        Get
            Return _plotInstance.PlotSettings.ReportPointYAxisAdjustment
        End Get
    End Property

    Private ReadOnly Property XAxisReportPointAdjustment() As ReportPointAdjustment
        Get
            Return _plotInstance.PlotSettings.ReportPointXAxisAdjustment
        End Get
    End Property

    ''' <summary>
    ''' Auto-implemented, so it stays Nothing until something assigns it.
    ''' </summary>
    Private Property AnnotationPopUpMenuHandler() As AnnotationHandlerContextMenuStrip

    Private ReadOnly Property CurrentCutOff() As CutOff
        Get
            If _plotInstance.PlotSettings.IsFragmentScreen Then
                ' With exactly one curve selected, that curve's name is used. `OfType(Of String)`
                ' skips any non-string entries, and `First` throws if none of the entries is a
                ' string.
                If _plotInstance.PlotSettings.SelectedCurveNames.Count = 1 Then
                    Return _plotInstance.GetCutOff(_plotInstance.PlotSettings.SelectedCurveNames.OfType(Of String)().First())
                Else
                    ' With no curves selected or several selected, the cut-off of the curve named
                    ' by `GetVisibleCurveName` is used instead.
                    Return _plotInstance.GetCutOff(GetVisibleCurveName())
                End If
            Else
                Return _plotInstance.GetCutOff(String.Empty)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each adjustment step has a picture box declared with it here, and five of them also have a
    ''' button.
    ''' </summary>
    Private WithEvents _mfAdjustmentPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _afcAdjustmentPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _captureAdjustmentPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _mwAdjustmentPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _blankSubtractionPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _captureAdjustmentButton As System.Windows.Forms.Button
    Private WithEvents _mwAdjustmentButton As System.Windows.Forms.Button
    Private WithEvents _medianFilteringButton As System.Windows.Forms.Button
    Private WithEvents _adjustmentForControlsButton As System.Windows.Forms.Button
    Private WithEvents _blankSubtractionButton As System.Windows.Forms.Button
    Private WithEvents _rankingCutOffTabPage As System.Windows.Forms.TabPage
    Private WithEvents _cutOffPanel As System.Windows.Forms.Panel
    Private WithEvents _cutOffLevelLabel As System.Windows.Forms.Label
    Private WithEvents _editCutOffButton As System.Windows.Forms.Button
    Private WithEvents _cutOffResponseLabel As System.Windows.Forms.Label
    Private WithEvents _autoCutOffPanel As System.Windows.Forms.Panel
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents _noStDevLabel As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents _cutOffControlSamplesComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The manual and automatic cut-off choices are two radio buttons, so only one of them can be
    ''' checked within their container.
    ''' </summary>
    Private WithEvents _manualCutOffRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _autoCutOffRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _rankingPanel As System.Windows.Forms.Panel
    Private WithEvents _rankingGridPanel As System.Windows.Forms.Panel
    Private WithEvents _rankingGridControl As Syncfusion.Windows.Forms.Grid.GridControl
    Private WithEvents _createDefaultRankingButton As System.Windows.Forms.Button
    Private WithEvents _deleteRankingButton As System.Windows.Forms.Button
    Private WithEvents _editRankingButton As System.Windows.Forms.Button
    Private WithEvents _newRankingButton As System.Windows.Forms.Button
    Private WithEvents _rankingModeGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _cutOffRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _rankingRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _noneRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _fitTabPage As System.Windows.Forms.TabPage
    Private WithEvents _parametersPanel As System.Windows.Forms.Panel
    Private WithEvents _parameterGridControl As Syncfusion.Windows.Forms.Grid.GridControl
    Private WithEvents _curveFitOptionsPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' These check boxes hold the curve-fit options shown in `_curveFitOptionsPanel`.
    ''' </summary>
    Private WithEvents _FitByColorCb As System.Windows.Forms.CheckBox
    Private WithEvents _displayCurveParametersCb As System.Windows.Forms.CheckBox
    Private WithEvents _fourParameterCb As System.Windows.Forms.CheckBox
    Private WithEvents _linearCurveFitCb As System.Windows.Forms.CheckBox
    Private WithEvents _turnOffCurveFitCb As System.Windows.Forms.CheckBox
    Private WithEvents _verticalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _cutOffListControl As CutOffListControl

#End Region ' Properties
End Class
