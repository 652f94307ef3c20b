' A grid user control that lists curves one per row, with a check-box column in column 1, and
' raises events when the user includes or excludes curves. Init must run first, because it creates
' the grid wrapper and the context menu that BeginUpdate, EndUpdate and the mouse handler use.
' DisplayHeader then lays out the ten visible columns, and the caller fills the rows between
' BeginUpdate and EndUpdate. Each row identifies its curve through the Rmax#, File# and Cycle#
' text in columns 2 to 4, which the handlers read back. Rows whose column 1 cell is not a check
' box can be neither selected nor made current.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules.Grid

Partial Public Class WizardGridControl
    Inherits UserControl

    ''' <summary>
    ''' Raised when the current cell changes to column 1 while that column is enabled. The subset
    ''' index is zero-based, and the file and cycle numbers are passed as shown in the grid.
    ''' </summary>
    Friend Event CurveIncludeStateChanged(ByVal subsetIndex As Integer, ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal includeState As Boolean)
    ''' <summary>
    ''' Raised from the context menu with one "Rmax:File-Cycle" string per selected row and the
    ''' state chosen from the menu.
    ''' </summary>
    Friend Event MultipleCurvesIncludeStateChanged(ByVal selectedCurves As System.Collections.Specialized.StringCollection, ByVal includeState As Boolean)
    Private _gridWrapper As GridWrapper
    Private _contextMenu As ContextMenu
    ''' <summary>
    ''' Menu item texts; the click handler also matches on them to decide whether to include or
    ''' exclude.
    ''' </summary>
    Private Const _INCLUDE_CURVES As String = "Check"
    Private Const _EXCLUDE_CURVES As String = "Uncheck"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Wraps the designer grid and sets its look and selection rules inside one wrapper update. It
    ''' then builds the right-click menu, whose two items share a single handler.
    ''' </summary>
    Friend Sub Init(ByVal mode As EnumsAndHelp.WizardGridMode)
        Dim itsGrid As Syncfusion.Windows.Forms.Grid.GridControl
        _gridWrapper = New GridWrapper(_grid, Nothing)
        itsGrid = Me.Grid

        _gridWrapper.BeginUpdate()
        itsGrid.BorderStyle = BorderStyle.FixedSingle
        itsGrid.TableStyle.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
        ' Column 0 stays hidden. MouseDown still parks the current cell there when it moves to a
        ' row.
        itsGrid.Cols.Hidden(0) = True
        itsGrid.Model.Properties.BackgroundColor = Color.White
        itsGrid.HorizontalThumbTrack = True
        itsGrid.VerticalThumbTrack = True
        itsGrid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
        ' Any selection except whole columns is allowed. Together with MultiExtended and the
        ' removal of SelectCells below, rows are selected list-box style rather than by dragging
        ' cell ranges.
        itsGrid.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Any And Not Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Column
        itsGrid.ListBoxSelectionMode = SelectionMode.MultiExtended
        itsGrid.SelectCellsMouseButtonsMask = MouseButtons.Left
        itsGrid.ControllerOptions = itsGrid.ControllerOptions And Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.SelectCells
        itsGrid.WantTabKey = True
        itsGrid.CommandStack.Enabled = False
        itsGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.HideAlways
        _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        _gridWrapper.EndUpdate(False)

        _contextMenu = New System.Windows.Forms.ContextMenu
        _contextMenu.MenuItems.Add(_INCLUDE_CURVES, AddressOf _contextMenu_IncludeExcludeCurves_Click)
        _contextMenu.MenuItems.Add(_EXCLUDE_CURVES, AddressOf _contextMenu_IncludeExcludeCurves_Click)
    End Sub

    ''' <summary>
    ''' Sets the header texts, widths and formats of columns 1 to 10. Column 1 is titled by mode,
    ''' and other columns are hidden according to the mode, the Rmax count and the settings.
    ''' </summary>
    Friend Sub DisplayHeader(ByVal mode As EnumsAndHelp.WizardGridMode, ByVal multipleRmax As Boolean)
        With Grid
            .ColCount = 10
            Select Case mode
                Case EnumsAndHelp.WizardGridMode.SelectCurves
                    .Item(0, 1).Text = "Include"
                Case EnumsAndHelp.WizardGridMode.CutCurves
                    .Item(0, 1).Text = "Edit"
            End Select
            .ColWidths(1) = 50
            .ColStyles(1).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .Item(0, 2).Text = "Rmax#"
            .ColWidths(2) = 50
            .Item(0, 3).Text = "File#" 'DCS File Number
            .ColWidths(3) = 50
            .Item(0, 4).Text = "Cycle#" ' 1 curve per cycle, 1st curve number and 2nd curve number will be the same
            .ColWidths(4) = 50
            .Item(0, 5).Text = "Curve"
            .ColWidths(5) = 80
            .ColStyles(5).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            If KinAffSettings.OnlyOneConcentrationUnit Then
                ' The unit goes into the header only when all concentrations share one unit;
                ' otherwise the header reads just "Conc".
                .Item(0, 6).Text = "Conc" + ControlChars.Lf + "(" + KinAffSettings.ConcentrationUnit(1) + ")"
            Else
                .Item(0, 6).Text = "Conc"
            End If

            .ColWidths(6) = 80
            .Item(0, 7).Text = "Assay Step"
            .ColWidths(7) = 120
            .ColStyles(7).HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left

            .Item(0, 8).Text = "Flow" + ControlChars.Lf + "(µl/min)" 'Flow rate
            .ColWidths(8) = 80
            ' F0 shows no decimals, so a flow of 30.4 displays as "30"; the same applies to both
            ' time columns.
            .ColStyles(8).Format = "F0"

            .Item(0, 9).Text = "Contact Time" + ControlChars.Lf + "(s)" 'Contact time
            .ColWidths(9) = 85
            .ColStyles(9).Format = "F0"

            .Item(0, 10).Text = "Diss. Time" + ControlChars.Lf + "(s)" 'Start of Flow to Start of Wash
            .ColWidths(10) = 85
            .ColStyles(10).Format = "F0"

            ' The Rmax# and Curve columns are hidden only when selecting curves with a single
            ' Rmax. In CutCurves mode they always show.
            .HideCols(2) = (mode = EnumsAndHelp.WizardGridMode.SelectCurves) AndAlso (Not multipleRmax)
            .HideCols(3) = Not KinAffSettings.MoreThanOneResultFile
            .HideCols(5) = (mode = EnumsAndHelp.WizardGridMode.SelectCurves) AndAlso (Not multipleRmax)
            .HideCols(7) = Not KinAffSettings.ShowAssayStepColumn

            ' Columns 2 to 10 are read-only, which leaves column 1 as the only editable column.
            For i As Integer = 2 To .ColCount
                .ColStyles(i).ReadOnly = True
            Next
        End With
    End Sub

    ''' <summary>
    ''' Clears every cell from the header row 0 through the last row and column, but only when the
    ''' grid has rows.
    ''' </summary>
    Friend Sub Clear()
        If _grid.RowCount > 0 Then
            _grid.ClearCells(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(0, 0, _grid.RowCount, _grid.ColCount), True)
        End If
    End Sub

    Friend ReadOnly Property Grid() As Syncfusion.Windows.Forms.Grid.GridControl
        Get
            Return _grid
        End Get
    End Property

    ''' <summary>
    ''' Pass-through to the wrapper. Callers should pair it with EndUpdate.
    ''' </summary>
    Friend Sub BeginUpdate()
        _gridWrapper.BeginUpdate()
    End Sub

    Friend Sub EndUpdate()
        _gridWrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Reports a single check-box change. Example: a row showing Rmax# "2", File# "1" and Cycle#
    ''' "5" raises the event with subset 1, file 1 and cycle 5. Cells whose text cannot convert
    ''' throw, and the exception is shown in a dialog.
    ''' </summary>
    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Dim itsSelectCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell
        Dim itsSubsetIndex As Integer
        Dim itsFileIndex As Integer
        Dim itsCycleNumber As Integer
        Dim itsIncludeCurveState As Boolean

        Try
            itsSelectCell = _grid.CurrentCell
            If itsSelectCell.ColIndex <> 1 Then Exit Sub
            If Not _grid.ColStyles(1).Enabled Then Return
            itsSubsetIndex = CInt(_grid(itsSelectCell.RowIndex, 2).Text) - 1
            itsFileIndex = CInt(_grid(itsSelectCell.RowIndex, 3).Text)
            itsCycleNumber = CInt(_grid(itsSelectCell.RowIndex, 4).Text)
            ' The cell value is converted with CBool, so it must hold a value that VB can read as
            ' a Boolean.
            itsIncludeCurveState = CBool(_grid(itsSelectCell.RowIndex, itsSelectCell.ColIndex).CellValue)
            RaiseEvent CurveIncludeStateChanged(itsSubsetIndex, itsFileIndex, itsCycleNumber, itsIncludeCurveState)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    'This event is used to show cell as selected when checkbox is also in other state. 
    Private Sub _grid_CellDrawn(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _grid.CellDrawn
        Dim itsSelectCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell

        Try
            itsSelectCell = _grid.CurrentCell
            ' Paints over the bounds of the current cell after it is drawn, on every redraw.
            If e.ColIndex = itsSelectCell.ColIndex AndAlso e.RowIndex = itsSelectCell.RowIndex Then
                Using backgroundBrush As SolidBrush = New SolidBrush(_grid.AlphaBlendSelectionColor)
                    e.Graphics.FillRectangle(backgroundBrush, e.Bounds)
                End Using
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels any selection that covers a row whose column 1 cell is not a check box. Example:
    ''' dragging over rows 3 to 6 when row 5 is blank in column 1 selects nothing.
    ''' </summary>
    Private Sub _grid_SelectionChanging(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangingEventArgs) Handles _grid.SelectionChanging
        Dim Index As Integer

        Try
            If e.Range.IsEmpty Then Return
            For Index = e.Range.Top To e.Range.Bottom
                If _grid(Index, 1).CellType <> "CheckBox" Then
                    ' Check mark column includes rows that must be blank so that they cannot be selected
                    e.Cancel = True
                    Return
                End If
            Next
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the current cell from entering any row without a check box in column 1, for the same
    ''' reason.
    ''' </summary>
    Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
        Try
            If (_grid(e.RowIndex, 1).CellType <> "CheckBox") Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Right-clicking a data row opens the include/exclude menu, but only while column 1 is
    ''' enabled. If the clicked cell lies outside the current selection, the selection is cleared
    ''' and the current cell moves to that row first, so the menu then acts on that row.
    ''' </summary>
    Private Sub _grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _grid.MouseDown
        Dim itsRowIndex As Integer
        Dim itsColIndex As Integer
        Dim itsSelectedRanges As Syncfusion.Windows.Forms.Grid.GridRangeInfoList = New Syncfusion.Windows.Forms.Grid.GridRangeInfoList

        Try
            If Not _grid.ColStyles(1).Enabled Then Return
            If e.Button <> MouseButtons.Right Then Return
            _grid.PointToRowCol(New System.Drawing.Point(e.X, e.Y), itsRowIndex, itsColIndex)
            If itsRowIndex = 0 Then Return
            _grid.Selections.GetSelectedRanges(itsSelectedRanges, False)
            If Not itsSelectedRanges.AnyRangeIntersects(GridWrapper.CreateCellRange(itsRowIndex, itsColIndex, itsRowIndex, itsColIndex)) Then
                _gridWrapper.ClearSelections()
                _grid.CurrentCell.MoveTo(itsRowIndex, 0)
            End If
            _contextMenu.Show(Me._grid, New Point(e.X, e.Y))

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collects one identifier for each row in the selected row ranges and raises a single event
    ''' with the state given by the clicked item's text.
    ''' </summary>
    Private Sub _contextMenu_IncludeExcludeCurves_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim includeCurve As Boolean
        Dim rngIn As Syncfusion.Windows.Forms.Grid.GridRangeInfo

        Try
            Select Case (CType(sender, MenuItem).Text)
                Case _INCLUDE_CURVES
                    includeCurve = True
                Case _EXCLUDE_CURVES
                    includeCurve = False
            End Select

            Dim selectedCurves As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection
            Dim rmaxNo As String
            Dim fileNo As String
            Dim cycleNo As String
            Dim Index As Integer
            For Each rngIn In _grid.Selections.GetSelectedRows(True, False)
                For Index = rngIn.Top To rngIn.Bottom
                    ' Rmax No : File No - Cycle No
                    rmaxNo = _grid(Index, 2).Text
                    fileNo = _grid(Index, 3).Text
                    cycleNo = _grid(Index, 4).Text
                    ' Example: Rmax# "2", File# "1" and Cycle# "5" give "2:1-5". Unlike the
                    ' single-curve event, the Rmax number here is passed as text without the minus
                    ' one.
                    selectedCurves.Add(rmaxNo & ":" & fileNo & "-" & cycleNo)
                Next
            Next
            RaiseEvent MultipleCurvesIncludeStateChanged(selectedCurves, includeCurve)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the Delete key as handled so the grid does not act on it in the current cell.
    ''' </summary>
    Private Sub _grid_CurrentCellKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _grid.CurrentCellKeyDown
        Try
            If e.KeyCode = Keys.Delete Then e.Handled = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub
End Class
