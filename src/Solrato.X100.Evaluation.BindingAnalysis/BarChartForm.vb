' Declares the state of a bar-chart MDI child form: a data reader, wrappers for the curve, report
' point, cycle and result grids, column indices for those grids, menu captions and the NA keys for
' bars with no class. Column constants are per grid, so one number can name different columns:
' column 2 is the curve in the curve table but the file in the cycle table. Dispose releases the
' designer components before the base form.
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Chart
Imports Syncfusion.Windows.Forms.Chart

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class BarChartForm
    Inherits MDIChildBaseForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private _dataReader As DataReader
    Private _curveWrapper As GridWrapper
    Private _reportPointWrapper As GridWrapper
    Private _cyclegridWrapper As GridWrapper
    Private _resultGridWrapper As GridWrapper

    Private _resultGridsortedColumn As Integer

    Private _initialisationFinished As Boolean

    Private _colorIndexCounter As Integer
    Private _seriesCol As ColumnItemCollection

    Private _pendingUpdate As Boolean

    Private _zoomStack As Stack

    Private _duringResize As Boolean

    Private _cycleTableConcColumns As Dictionary(Of String, Integer)
    Private _resultMappingTable As Dictionary(Of String, Integer)

    Const _COLOR_COL As Integer = 1
#Region "Curve Table"
    Const _CURVE_COL As Integer = 2
#End Region
#Region "Cycle Table"
    ''' <summary>
    ''' Cycle-table columns start at 2 because column 1 is the shared _COLOR_COL; the concentration
    ''' sits at 6.
    ''' </summary>
    Const _FILE_COL As Integer = 2
    Const _CYCLE_COL As Integer = 3
    Const _CYCLE_PURPOSE_COL As Integer = 4
    Const _SAMPLE_COL As Integer = 5
    Const _CONC_COL As Integer = 6
#End Region

#Region "Report Point Table"
    Const _REPORT_POINT_COL As Integer = 2
#End Region

#Region "Result Grid"
    ''' <summary>
    ''' Result-grid indices run from 1 to 6 and put the curve at 3, so values moved between the
    ''' result grid and the cycle table cannot reuse the cycle-table constants.
    ''' </summary>
    Const _RESULT_FILE_COL As Integer = 1
    Const _RESULT_CYCLE_COL As Integer = 2
    Const _RESULT_CURVE_COL As Integer = 3
    Const _RESULT_CYCLE_PURPOSE_COL As Integer = 4
    Const _RESULT_SAMPLE_COL As Integer = 5
    Const _RESULT_CONC_COL As Integer = 6
#End Region

    Const _TAG_COLUMN As Integer = 3

    Const _CUSTOM_MENU_EXCLUDE_CYCLE As String = "Exclude Cycle(s)"
    Const _CUSTOM_MENU_INCLUDE_CYCLE As String = "Include Cycle(s)"
    Const _CUSTOM_MENU_COPY_GRAPH As String = "Copy Graph"

    Const _TOOLS_MENU_COLOR_BY As String = "Color By"
    Const _TOOLS_MENU_GROUP_BY As String = "Group By"

    Const _TOOLS_MENU_SHOW_COLUMN_LABELS As String = "Show Column Labels"

    ''' <summary>
    ''' Color keys of cycles without a purpose, sample name or concentration: the "NA" that
    ''' BindingAnalysis.CreateBarItems gives such bars.
    ''' </summary>
    Const _UNKOWN_CYCLE_PURPOSE As String = "NA"
    Const _UNKOWN_SAMPLE_NAME As String = "NA"
    Const _UNKOWN_CONC As String = "NA"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are disposed only on an explicit Dispose (disposing True) and only if the
        ' designer created a container; MyBase.Dispose runs in both cases.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
