Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Windows.Forms.ReportControl

''' <summary>
''' The results table: row 0 holds the headers of the visible Columns, then one row per model fit
''' of KinData in its current order. Column 0 is the row-header column.
''' </summary>
Public Class SelectionViewUserControl
    Inherits UserControl

    ''' <summary>
    ''' Raised by the check-box click after the fit's flag has been toggled and the table redrawn,
    ''' so handlers already see the new state.
    ''' </summary>
    Public Event RowExcluded As EventHandler(Of ModelFitEventArgs)
    Public Event RowIncluded As EventHandler(Of ModelFitEventArgs)
    Public Event NewArrangeOrder As EventHandler
    Public Event SelectionCleared As EventHandler
    ''' <summary>
    ''' Raised only when the user moves the current cell onto a fit row; moves made by SelectFitRow
    ''' stay silent.
    ''' </summary>
    Public Event CurrentRowMoved As EventHandler(Of ModelFitEventArgs)
    Public Event SelectionChanged As EventHandler(Of ItemsChangedEventArgs)
    Public Event RowViewDetails As EventHandler(Of ModelFitEventArgs)
    Public Event AnnotationsChanged As EventHandler(Of ItemsChangedEventArgs)

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the grid's events.
    ''' </summary>
    Private WithEvents _grid As New GridControl
    Private ReadOnly _menu As New ContextMenuStrip
    ''' <summary>
    ''' Grid row r shows _fits(r - 1). The order is copied from KinData by KineticDataUpdated and
    ''' changes only when that method runs.
    ''' </summary>
    Private _fits As New List(Of ModelFit)
    ''' <summary>
    ''' Grid column c shows _visibleColumns(c - 1). It stays Nothing until UpdateColumns runs with
    ''' Columns set.
    ''' </summary>
    Private _visibleColumns As ColumnDefinitionList
    ' Set while the code itself moves the current cell or the selection, so no event goes out.
    Private _selecting As Boolean

    Public Sub New()
        _grid.Dock = DockStyle.Fill
        _grid.ContextMenuStrip = _menu
        Controls.Add(_grid)
    End Sub

    Public Property KinData As IKineticData
    Public Property Columns As ColumnDefinitionList
    Public Property IsKaKd As Boolean
    Public Property IsKd As Boolean
    Friend Property ViewMode As ScreeningViewMode

    Public ReadOnly Property Grid As GridControl
        Get
            Return _grid
        End Get
    End Property

    Public Sub AddSeparator()
        _menu.Items.Add(New ToolStripSeparator)
    End Sub

    Public Sub AddCustomMenu(ByVal item As ToolStripItem)
        _menu.Items.Add(item)
    End Sub

    Public Sub UpdateColumnsAndData()
        ' Columns come first because UpdateView draws nothing without _visibleColumns.
        UpdateColumns()
        KineticDataUpdated(False)
        UpdateView()
    End Sub

    Public Sub UpdateColumns()
        ' With no Columns, the previous columns and headers are kept.
        If Columns Is Nothing Then Exit Sub
        _visibleColumns = Columns.GetVisibleColumns()
        ' Column 0 is not counted, so three visible columns give grid columns 0 to 3.
        _grid.ColCount = _visibleColumns.Count
        For col As Integer = 1 To _visibleColumns.Count
            _grid(0, col).Text = _visibleColumns(col - 1).NameAndUnit
            _grid.ColStyles(col).CellType = _visibleColumns(col - 1).CellType.ToString
        Next
    End Sub

    ''' <summary>
    ''' Takes the fits of KinData in their current order; appended data only adds rows, so both
    ''' cases read the whole list again.
    ''' </summary>
    Public Sub KineticDataUpdated(ByVal appendedData As Boolean)
        ' Clearing before the check means a missing KinData empties the table.
        _fits.Clear()
        If KinData Is Nothing Then Exit Sub
        For i As Integer = 0 To KinData.ModelFitCount - 1
            _fits.Add(KinData.ModelFitAtPos(i))
        Next
    End Sub

    Public Sub UpdateView()
        ' RowCount is set even without columns, so the row count always follows the fit count.
        _grid.RowCount = _fits.Count
        If _visibleColumns Is Nothing Then Exit Sub
        For row As Integer = 1 To _fits.Count
            Dim fit As ModelFit = _fits(row - 1)
            ' The row header shows the 1-based position, so the third fit shows "3".
            _grid(row, 0).Text = row.ToString
            For col As Integer = 1 To _visibleColumns.Count
                Dim column As ColumnDefinition = _visibleColumns(col - 1)
                Dim result As ParameterResult = column.GetValue(fit)
                ' The column list formats the one-element array and First takes its single text.
                ' Tag keeps the raw value only when the result has one, and Nothing otherwise.
                _grid(row, col).Text = _visibleColumns.GetColumnValues({fit}, column.NameAndUnit).First
                _grid(row, col).Tag = If(result.HasValue, CObj(result.Value), Nothing)
            Next
        Next
        _grid.Refresh()
    End Sub

    Public Sub SelectFitRow(ByVal fit As ModelFit)
        ' A fit not in the list gives -1 + 1 = 0 and is ignored.
        Dim row As Integer = _fits.IndexOf(fit) + 1
        If row = 0 Then Exit Sub
        ' The flag silences CurrentRowMoved during the move. Finally resets it even if MoveTo
        ' throws.
        _selecting = True
        Try
            ' Column 1 is the first data column.
            _grid.CurrentCell.MoveTo(row, 1)
        Finally
            _selecting = False
        End Try
    End Sub

    Public Sub SelectFitRow(ByVal fitId As Integer)
        ' FirstOrDefault passes Nothing when no fit has that ID.
        SelectFitRow(_fits.FirstOrDefault(Function(f) f.ID = fitId))
    End Sub

    Public Sub SelectFitRows(ByVal fits As IEnumerable(Of ModelFit))
        ' The old selection is replaced, and fits not in the table are skipped. Neither step
        ' raises SelectionChanged or SelectionCleared.
        _selecting = True
        Try
            _grid.Selections.Clear()
            For Each fit As ModelFit In fits
                Dim row As Integer = _fits.IndexOf(fit) + 1
                If row > 0 Then _grid.Selections.Add(GridRangeInfo.Row(row))
            Next
        Finally
            _selecting = False
        End Try
    End Sub

    Public Function GetSelectedFitRows() As IEnumerable(Of ModelFit)
        Dim result As New List(Of ModelFit)
        For Each range As GridRangeInfo In _grid.Selections.Ranges
            ' Each range is clipped to the data rows. For example, rows 0 to 5 with three fits
            ' give rows 1 to 3, which drops the header.
            For row As Integer = System.Math.Max(range.Top, 1) To System.Math.Min(range.Bottom, _fits.Count)
                ' Contains drops fits found again in overlapping ranges. Order follows the ranges,
                ' then the rows within each range.
                If Not result.Contains(_fits(row - 1)) Then result.Add(_fits(row - 1))
            Next
        Next
        Return result
    End Function

    Public Sub Deselect()
        _selecting = True
        Try
            _grid.Selections.Clear()
        Finally
            _selecting = False
        End Try
    End Sub

    ''' <summary>
    ''' One report row per table row (headers first), the cell texts separated by tabs.
    ''' </summary>
    Public Sub PrintTable(ByVal e As PrepareReportSectionEventArgs, ByVal variableName As String)
        ' The table variable takes pictures of the template's size, one table row each (as PrintHandler's grids).
        For Each m As System.Drawing.Imaging.Metafile In New Grid.GridWrapper(_grid).CreateMetafiles(e.GetColumnVariableProperty(variableName, VariableProperties.MetafileWidth), e.GetColumnVariableProperty(variableName, VariableProperties.MetafileHeight))
            ' Each metafile from the grid becomes the variable of one new report table row.
            e.TableRows.AddTableRow.SetColumnVariable(variableName, m)
        Next
    End Sub

    Private Function FitAt(ByVal row As Integer) As ModelFit
        ' The header row and rows past the end give Nothing, which the handlers below use to
        ' ignore such clicks.
        If row < 1 OrElse row > _fits.Count Then Return Nothing
        Return _fits(row - 1)
    End Function

    Private Sub _grid_CurrentCellMoved(ByVal sender As Object, ByVal e As GridCurrentCellMovedEventArgs) Handles _grid.CurrentCellMoved
        Dim fit As ModelFit = FitAt(_grid.CurrentCell.RowIndex)
        If fit IsNot Nothing AndAlso Not _selecting Then RaiseEvent CurrentRowMoved(Me, New ModelFitEventArgs(fit))
    End Sub

    Private Sub _grid_CellDoubleClick(ByVal sender As Object, ByVal e As GridCellClickEventArgs) Handles _grid.CellDoubleClick
        Dim fit As ModelFit = FitAt(e.RowIndex)
        If fit IsNot Nothing Then RaiseEvent RowViewDetails(Me, New ModelFitEventArgs(fit))
    End Sub

    ''' <summary>
    ''' A header click arranges the fits by that column.
    ''' </summary>
    Private Sub _grid_CellClick(ByVal sender As Object, ByVal e As GridCellClickEventArgs) Handles _grid.CellClick
        ' Only header cells of data columns arrange the table; the corner cell and the row-header
        ' column are ignored.
        If e.RowIndex = 0 AndAlso e.ColIndex > 0 AndAlso KinData IsNot Nothing Then
            KinData.Arrange(_visibleColumns(e.ColIndex - 1))
            ' Arrange reorders KinData, so the fits are read again and redrawn before listeners
            ' learn of the new order.
            KineticDataUpdated(False)
            UpdateView()
            RaiseEvent NewArrangeOrder(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' The check-box column (Kinetics Summary "Show") includes or excludes its fit.
    ''' </summary>
    Private Sub _grid_CheckBoxClick(ByVal sender As Object, ByVal e As GridCellClickEventArgs) Handles _grid.CheckBoxClick
        Dim fit As ModelFit = FitAt(e.RowIndex)
        If fit Is Nothing Then Exit Sub
        ' The fit's flag is toggled directly, and UpdateView then redraws the check box from it.
        fit.IsCheckedInKineticsSummary = Not fit.IsCheckedInKineticsSummary
        UpdateView()
        If fit.IsCheckedInKineticsSummary Then
            RaiseEvent RowIncluded(Me, New ModelFitEventArgs(fit))
        Else
            RaiseEvent RowExcluded(Me, New ModelFitEventArgs(fit))
        End If
    End Sub

    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
        ' Selections set by SelectFitRows or Deselect are not reported.
        If _selecting Then Exit Sub
        Dim fits As IEnumerable(Of ModelFit) = GetSelectedFitRows()
        ' An empty selection, or one covering only the header, raises SelectionCleared instead.
        If fits.Any Then
            RaiseEvent SelectionChanged(Me, New ItemsChangedEventArgs(fits))
        Else
            RaiseEvent SelectionCleared(Me, EventArgs.Empty)
        End If
    End Sub

End Class
