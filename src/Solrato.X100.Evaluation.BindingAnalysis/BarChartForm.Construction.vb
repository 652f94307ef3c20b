' Builds the binding-analysis bar chart window. The constructor stores the analysis object and
' data reader, stops early when the analysis has no report point names, and otherwise sets up the
' curve, report point and cycle grids, the result grid, settings, chart and tool menu in a fixed
' order. Grids get their columns before they are resized. Bar items are created after the settings
' update and before the chart and table are drawn. The cycle grid gains a column per concentration
' variable found for the file's curves, and the form widens as those columns are added. Exceptions
' during construction are shown in a dialog rather than rethrown.
#Region "Imports"


Imports System.Drawing
Imports System.Math
Imports System.Windows.Forms

Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Chart

Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.X100.Evaluation.Shared
Imports BR = Solrato.Resources.SolratoResources
Imports Solrato.ExceptionManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.X100.SharedModules.Grid


#End Region

Partial Friend Class BarChartForm
    Inherits MDIChildBaseForm

#Region "Private fields"

    ''' <summary>
    ''' WithEvents lets this form handle events raised by the analysis object.
    ''' </summary>
    Private WithEvents _barChartInstance As BindingAnalysis
    ''' <summary>
    ''' Fixed palette of 23 colors.
    ''' </summary>
    Private _colors() As Color = {Color.Red, Color.ForestGreen, Color.Blue, Color.Magenta, Color.DarkTurquoise, Color.Goldenrod, Color.DarkGray, Color.DarkMagenta, _
                                 Color.LimeGreen, Color.Tomato, Color.BlueViolet, Color.Firebrick, Color.Violet, Color.DarkSlateGray, Color.Chocolate, Color.MediumOrchid, _
                                 Color.Maroon, Color.CornflowerBlue, Color.MediumVioletRed, Color.YellowGreen, Color.Turquoise, Color.DarkViolet, Color.Beige}

    Private _listOfColumnLables As New List(Of String)

    Private _dontUpdate As Boolean = False
    Private _selectedRowsTag As New ArrayList

    Private _toolsMenu As New ContextMenu
    Private _colorByMenuItem As New MenuItem
    Private _groupByMenuItem As New MenuItem
    Private _showColumnLabelsMenuItem As New MenuItem

    Private _severalSampleInjections As Boolean = False
    Private _axisUpdateCounter As Integer = 0

#End Region

#Region "Constructors"


    ''' <summary>
    ''' The caller reads cancel to decide whether to show the form. It is set True when the file has
    ''' no report points, and False only after every setup step has finished.
    ''' </summary>
    Public Sub New(ByVal barChartInstance As BindingAnalysis, ByVal reader As DataReader, ByRef cancel As Boolean)

        InitializeComponent()

        Try
            _barChartInstance = barChartInstance
            _dataReader = reader

            ' Zoom history starts empty for a new window.
            _zoomStack = New Stack

            _duringResize = False

            ' Check if file contains at least one report point !
            If Not AnyReportPointsInFile() Then
                Util.EvalMessageBox("File does not contain any report points.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Exit Sub leaves the grids and chart uninitialized, so the form must not be shown
                ' when cancel is True.
                cancel = True
                Exit Sub
            End If

            InitializeCurveGrid()
            InitializeReportPointGrid()
            InitializeCycleGrid()

            InitializeResultGrid()

            InitializeBarChartSettings()

            InitializeChart()
            InitializeToolMenuButton()

            ' A published method fixes the response type, so the user cannot change it here.
            If _barChartInstance.CreatedByPublishedMethod Then
                _responseTypeComboBox.Enabled = False
            End If

            ' Resizing happens after all columns exist, so the widths take every added column into
            ' account.
            ResizeCurveGrid()
            ResizeReportPointGrid()
            ResizeCycleGrid()

            UpdatebarChartSettings()

            ' Items are built only after the settings update above, and the chart and table are
            ' refreshed only after that.
            _barChartInstance.CreateBarItems()

            UpdateChart()
            UpdateTable()

            cancel = False
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when the analysis lists zero report point names.
    ''' </summary>
    Private Function AnyReportPointsInFile() As Boolean

        Dim result As Boolean = True

        If _barChartInstance.ListOfReportPointNames().Count = 0 Then
            result = False
        End If

        Return result

    End Function

#End Region

#Region "Initialize sub"

    ''' <summary>
    ''' IgnoreReadOnly is switched on so header cells and styles can be written, then switched off
    ''' again at the end. Each AddColToGridModel appends one column, which the following constant
    ''' index then addresses, so the call order must match the column constants.
    ''' </summary>
    Private Sub InitializeCurveGrid()

        InitializeGrid(_curveGrid, _curveWrapper)
        _curveGrid.IgnoreReadOnly = True
        _curveWrapper.AddColToGridModel()
        _curveGrid(0, _COLOR_COL).CellValue = "Color"
        _curveGrid.ColStyles(_COLOR_COL).BaseStyle = "Static"

        _curveWrapper.AddColToGridModel()
        _curveGrid.ColStyles(_CURVE_COL).HorizontalAlignment = GridHorizontalAlignment.Right
        _curveGrid(0, _CURVE_COL).CellValue = "Curve"

        _curveGrid.IgnoreReadOnly = False
    End Sub

    ''' <summary>
    ''' Same pattern as the curve grid: a color column, then a right-aligned report point column.
    ''' </summary>
    Private Sub InitializeReportPointGrid()

        InitializeGrid(_reportPointGrid, _reportPointWrapper)
        _reportPointGrid.IgnoreReadOnly = True
        _reportPointWrapper.AddColToGridModel()
        _reportPointGrid(0, _COLOR_COL).CellValue = "Color"
        _reportPointGrid.ColStyles(_COLOR_COL).BaseStyle = "Static"

        _reportPointWrapper.AddColToGridModel()
        _reportPointGrid.ColStyles(_REPORT_POINT_COL).HorizontalAlignment = GridHorizontalAlignment.Right

        _reportPointGrid(0, _REPORT_POINT_COL).CellValue = _REPORT_POINT

        _reportPointGrid.IgnoreReadOnly = False
    End Sub

    Private Sub InitializeCycleGrid()

        InitializeGrid(_cycleGrid, _cyclegridWrapper)
        _cycleGrid.IgnoreReadOnly = True
        _cyclegridWrapper.AddColToGridModel()
        _cycleGrid(0, _COLOR_COL).CellValue = "Color"
        _cycleGrid.ColStyles(_COLOR_COL).BaseStyle = "Static"

        _cyclegridWrapper.AddColToGridModel()
        _cycleGrid(0, _FILE_COL).CellValue = "File"
        _cycleGrid.ColStyles(_FILE_COL).HorizontalAlignment = GridHorizontalAlignment.Right

        _cyclegridWrapper.AddColToGridModel()
        _cycleGrid(0, _CYCLE_COL).CellValue = "Cycle #"
        _cycleGrid.ColStyles(_CYCLE_COL).HorizontalAlignment = GridHorizontalAlignment.Right

        _cyclegridWrapper.AddColToGridModel()
        _cycleGrid(0, _CYCLE_PURPOSE_COL).CellValue = "Cycle Purpose"
        _cycleGrid.ColStyles(_CYCLE_PURPOSE_COL).HorizontalAlignment = GridHorizontalAlignment.Right

        _cyclegridWrapper.AddColToGridModel()
        _cycleGrid(0, _SAMPLE_COL).CellValue = "Sample Name"
        _cycleGrid.ColStyles(_SAMPLE_COL).HorizontalAlignment = GridHorizontalAlignment.Right

        Dim listOfCurveNames As New List(Of String)

        Dim sel As New DataSelection

        ' Maps each titration variable's real name to its cycle-grid column index; it is filled in
        ' the loop below.
        _cycleTableConcColumns = New Dictionary(Of String, Int32)

        For Each cn As String In _dataReader.CurveNames()
            listOfCurveNames.Add(cn)
        Next

        ' Cleared before repopulating, so only variables for the reader's current curves remain.
        _barChartInstance.Settings.Variables.Clear()

        _barChartInstance.Settings.Variables.PopulateVariablesForSelectedCurves(listOfCurveNames, _dataReader)

        Dim titColIndex As Int32

        ' With a Conc column the titration columns start at index 7, otherwise at 6. For example,
        ' Conc plus Conc_#1 and Conc_#2 gives indices 7 and 8.
        If _barChartInstance.Settings.Variables.GetDisplayNames().Contains("Conc") Then
            _cyclegridWrapper.AddColToGridModel()
            _cycleGrid(0, _CONC_COL).CellValue = "Conc" + vbLf + _barChartInstance.Settings.ConcentrationUnit
            _cycleGrid.ColStyles(_CONC_COL).HorizontalAlignment = GridHorizontalAlignment.Left
            _cycleGrid.ColWidths(_CONC_COL) = 70

            _barChartInstance.Settings.HasConcColumn = True

            titColIndex = 7
        Else
            titColIndex = 6
        End If

        Dim titrationConcColumns As New ArrayList

        For Each var As Object In _barChartInstance.Settings.Variables.GetDisplayNames()
            Dim varStr As String = CStr(var)
            If varStr.StartsWith("Conc_#") Then
                titrationConcColumns.Add(varStr)
            End If
        Next

        ' The names are sorted as strings, so Conc_#10 comes before Conc_#2.
        titrationConcColumns.Sort()

        _barChartInstance.Settings.TitrationConcColumns = titrationConcColumns

        For Each c As String In titrationConcColumns
            _cyclegridWrapper.AddColToGridModel()
            _cycleGrid(0, titColIndex).CellValue = c + vbLf + _barChartInstance.Settings.ConcentrationUnit
            _cycleGrid.ColStyles(titColIndex).HorizontalAlignment = GridHorizontalAlignment.Left

            ' Dictionary.Add throws on a repeated real name, and the constructor's catch reports
            ' that error.
            _cycleTableConcColumns.Add(_barChartInstance.Settings.Variables.GetRealName(c), titColIndex)

            _cycleGrid.ColWidths(titColIndex) = 70

            titColIndex += 1

            ' Each titration column adds 90 pixels while the form is narrower than 950. A width of
            ' 900 becomes 990 after one column, and later columns add nothing.
            If Me.Width < 950 Then
                Me.Width += 90
            End If
        Next

        Dim copyPasteMenu As New ContextMenu

        AddGridCustomMenu(copyPasteMenu)

        ' The same context menu carries both the custom grid items and the copy/paste entries.
        _cyclegridWrapper.AddCopyPasteMenu(copyPasteMenu, True, False, False, False, True)

        _cycleGrid.IgnoreReadOnly = False
    End Sub

#End Region


End Class
