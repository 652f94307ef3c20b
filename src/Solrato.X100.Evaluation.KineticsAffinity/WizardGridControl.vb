' A grid control that lists curves, one per row, in a wizard and lets the user include or exclude
' them. Init must run first, since it creates the wrapper and context menu that the update methods
' and mouse handler use. DisplayHeader then sets the header row and shows or hides columns by
' wizard mode and by KinAffSettings. Toggling the check cell of a single row raises
' CurveIncludeStateChanged. A right-click menu applies Check or Uncheck to all selected rows
' through MultipleCurvesIncludeStateChanged. Selection and current-cell moves are blocked for rows
' whose check cell is not a CheckBox.
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.ExceptionManagement
Imports System.Collections.Specialized

Public Class WizardGridControl

#Region " Events "
    ''' <summary>
    ''' Raised for one row. subsetIndex is the Rmax# text minus one, while fileIndex and cycleNumber
    ''' are passed exactly as shown in the grid.
    ''' </summary>
    Friend Event CurveIncludeStateChanged(ByVal subsetIndex As Integer, ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal includeState As Boolean)
    ''' <summary>
    ''' Each string in selectedCurves has the form "Rmax#:File#-Cycle#", taken from the raw cell
    ''' text. A row showing 2, 1 and 5 gives "2:1-5", with no minus-one adjustment.
    ''' </summary>
    Friend Event MultipleCurvesIncludeStateChanged(ByVal selectedCurves As StringCollection, ByVal includeState As Boolean)
#End Region

#Region " Variables "
    Private _gridWrapper As GridWrapper
    Private _contextMenu As ContextMenu
    ''' <summary>
    ''' These captions are both the menu text and the keys the click handler compares against, so
    ''' changing one keeps the menu and the handler in step.
    ''' </summary>
    Private Const _INCLUDE_CURVES As String = "Check"
    Private Const _EXCLUDE_CURVES As String = "Uncheck"
#End Region

#Region " ctor "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

#Region " Internal Functions "
    ''' <summary>
    ''' Creates _gridWrapper, so BeginUpdate, EndUpdate and the right-click handler fail if this has
    ''' not been called. The setup is bracketed by BeginUpdate and EndUpdate(False) so the grid is
    ''' not repainted after each property change.
    ''' </summary>
    Friend Sub Init(ByVal mode As EnumsAndHelp.WizardGridMode)
        _gridWrapper = New GridWrapper(Me._grid, Nothing)
        With Grid
            _gridWrapper.BeginUpdate()
            .BorderStyle = BorderStyle.FixedSingle
            .TableStyle.HorizontalAlignment = GridHorizontalAlignment.Center
            ' Column 0 stays hidden; the right-click handler moves the current cell there so that
            ' no visible cell enters edit mode.
            .Cols.Hidden(0) = True

            .Model.Properties.BackgroundColor = Color.White
            .HorizontalThumbTrack = True
            .VerticalThumbTrack = True

            'The property set here causes the single click to start editing the
            'entries in the grid. In our case this property is enabled to override 
            'the initial (single click) activation of the current cell.
            '==> select and edit cells is not possible with SingleClick
            .ActivateCurrentCellBehavior = GridCellActivateAction.DblClickOnCell
            ' Cells and rows can be selected, but whole columns cannot.
            .AllowSelection = GridSelectionFlags.Any And Not GridSelectionFlags.Column
            .ListBoxSelectionMode = SelectionMode.MultiExtended
            .SelectCellsMouseButtonsMask = MouseButtons.Left
            .ControllerOptions = .ControllerOptions And (Not GridControllerOptions.OleDataSource)
            .WantTabKey = True

            'Switch of the command-stack.
            .CommandStack.Enabled = False
            'This property helps in showing the current cell border as a 
            'dotted line instead of a solid single line.
            .ShowCurrentCellBorderBehavior = GridShowCurrentCellBorder.VisibleWhenFocused
            _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
            _gridWrapper.EndUpdate(False)
        End With

        _contextMenu = New ContextMenu()
        _contextMenu.MenuItems.Add(_INCLUDE_CURVES, New EventHandler(AddressOf _contextMenu_IncludeExcludeCurves_Click))
        _contextMenu.MenuItems.Add(_EXCLUDE_CURVES, New EventHandler(AddressOf _contextMenu_IncludeExcludeCurves_Click))
    End Sub

    ''' <summary>
    ''' Writes captions into header row 0 for 12 columns. Sample is hidden in CutCurves mode, while
    ''' Rmax# and Curve are hidden in SelectCurves mode. File#, Assay Step and Ligand depend only on
    ''' KinAffSettings.
    ''' </summary>
    Friend Sub DisplayHeader(ByVal mode As EnumsAndHelp.WizardGridMode)
        With Grid
            .ColCount = 12

            Select Case mode
                Case EnumsAndHelp.WizardGridMode.SelectCurves
                    .Item(0, COL_CHECK).Text = "Include"
                Case EnumsAndHelp.WizardGridMode.CutCurves
                    .Item(0, COL_CHECK).Text = "Edit"
            End Select
            .ColWidths(COL_CHECK) = 50
            .ColStyles(COL_CHECK).HorizontalAlignment = GridHorizontalAlignment.Center

            .Item(0, COL_SUBSET).Text = "Rmax#"
            .ColWidths(COL_SUBSET) = 50

            .Item(0, COL_FILE).Text = "File#"
            .ColWidths(COL_FILE) = 50

            .Item(0, COL_CYCLE).Text = "Cycle#"
            .ColWidths(COL_CYCLE) = 50

            .Item(0, COL_SAMPLE).Text = "Sample"
            .ColWidths(COL_SAMPLE) = 150
            .ColStyles(COL_SAMPLE).HorizontalAlignment = GridHorizontalAlignment.Left

            .Item(0, COL_CURVE).Text = "Curve"
            .ColWidths(COL_CURVE) = 80
            .ColStyles(COL_CURVE).HorizontalAlignment = GridHorizontalAlignment.Left

            ' A unit is put in the header only when all rows share a single concentration unit;
            ' otherwise the header reads just "Conc".
            If KinAffSettings.OnlyOneConcentrationUnit Then
                .Item(0, COL_CONC).Text = "Conc" + ControlChars.CrLf + "(" + KinAffSettings.ConcentrationUnit(1) + ")"
            Else
                .Item(0, COL_CONC).Text = "Conc"
            End If
            .ColWidths(COL_CONC) = 80

            .Item(0, COL_ASSAY_STEP).Text = "Assay Step"
            .ColWidths(COL_ASSAY_STEP) = 120
            .ColStyles(COL_ASSAY_STEP).HorizontalAlignment = GridHorizontalAlignment.Left

            .Item(0, COL_FLOW).Text = "Flow" + ControlChars.CrLf + "(µl/min)"
            .ColWidths(COL_FLOW) = 80
            .ColStyles(COL_FLOW).Format = "F0"

            .Item(0, COL_ASS).Text = "Contact Time" + ControlChars.CrLf + "(s)"
            .ColWidths(COL_ASS) = 85

            .ColStyles(COL_ASS).Format = "F0"

            .Item(0, COL_DISS).Text = "Diss. Time" + ControlChars.CrLf + "(s)"
            .ColWidths(COL_DISS) = 85
            .ColStyles(COL_DISS).Format = "F0"

            .Item(0, COL_LIGAND).Text = "Ligand"
            .ColWidths(COL_LIGAND) = 150
            .ColStyles(COL_LIGAND).HorizontalAlignment = GridHorizontalAlignment.Left

            .HideCols(COL_SUBSET) = (mode = EnumsAndHelp.WizardGridMode.SelectCurves)
            .HideCols(COL_FILE) = Not KinAffSettings.MoreThanOneResultFile
            .HideCols(COL_SAMPLE) = (mode = EnumsAndHelp.WizardGridMode.CutCurves)
            .HideCols(COL_CURVE) = (mode = EnumsAndHelp.WizardGridMode.SelectCurves)
            .HideCols(COL_ASSAY_STEP) = Not KinAffSettings.ShowAssayStepColumn
            .HideCols(COL_LIGAND) = Not KinAffSettings.ShowLigandColumn
        End With

    End Sub

    ''' <summary>
    ''' The cleared range starts at row 0, so header captions are wiped too, and DisplayHeader must
    ''' run again to restore them.
    ''' </summary>
    Friend Sub Clear()
        If _grid.RowCount > 0 Then
            _grid.ClearCells(GridRangeInfo.Cells(0, 0, _grid.RowCount, _grid.ColCount), True)
        End If
    End Sub

    Friend ReadOnly Property Grid() As GridControl
        Get
            Return _grid
        End Get
    End Property

    ''' <summary>
    ''' Calls to BeginUpdate and EndUpdate should be paired. Unlike Init, EndUpdate passes True to
    ''' the wrapper.
    ''' </summary>
    Friend Sub BeginUpdate()
        _gridWrapper.BeginUpdate()
    End Sub

    Friend Sub EndUpdate()
        _gridWrapper.EndUpdate(True)
    End Sub

#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Reacts only when the current cell is in column 1, and reads the check state from that cell's
    ''' CellValue. The Rmax#, File# and Cycle# texts must parse as integers; otherwise the
    ''' conversion throws and an error dialog is shown.
    ''' </summary>
    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Try
            Dim cell As GridCurrentCell = _grid.CurrentCell

            If cell.ColIndex <> 1 Then
                Exit Sub
            End If

            ' Rmax# is shown one-based, so a shown 3 becomes subset index 2.
            Dim subsetIndex As Integer = CType(_grid(cell.RowIndex, COL_SUBSET).Text, Integer) - 1
            Dim fileIndex As Integer = CType(_grid(cell.RowIndex, COL_FILE).Text, Integer)
            Dim cycleNumber As Integer = CType(_grid(cell.RowIndex, COL_CYCLE).Text, Integer)
            Dim includeCurves As Boolean = CType(_grid(cell.RowIndex, cell.ColIndex).CellValue, Boolean)

            RaiseEvent CurveIncludeStateChanged(subsetIndex, fileIndex, cycleNumber, includeCurves)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after each cell is drawn and overlays the current cell with the alpha-blended selection
    ''' color, so it stays highlighted even when it is not in the selection.
    ''' </summary>
    Private Sub _grid_CellDrawn(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _grid.CellDrawn
        Try
            Dim cell As GridCurrentCell = _grid.CurrentCell
            If e.ColIndex = cell.ColIndex AndAlso e.RowIndex = cell.RowIndex Then
                Using br As New SolidBrush(_grid.AlphaBlendSelectionColor)
                    e.Graphics.FillRectangle(br, e.Bounds)
                End Using
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the whole selection change if any row in the new range lacks a CheckBox in the check
    ''' column. A range covering rows 2 to 5 where row 4 is plain text is therefore rejected
    ''' entirely.
    ''' </summary>
    Private Sub _grid_SelectionChanging(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangingEventArgs) Handles _grid.SelectionChanging
        Try
            If e.Range.IsEmpty Then
                Exit Sub
            End If
            For row As Integer = e.Range.Top To e.Range.Bottom
                If _grid.Item(row, COL_CHECK).CellType <> "CheckBox" Then
                    e.Cancel = True
                    Exit Sub
                End If
            Next row
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the current cell on rows whose check column holds a CheckBox, using the same rule as
    ''' the selection handler.
    ''' </summary>
    Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
        Try
            If _grid.Item(e.RowIndex, COL_CHECK).CellType <> "CheckBox" Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles right-clicks on data rows only; clicks on header row 0 are ignored. A click inside
    ''' the existing selection keeps it, so the menu acts on every selected row. A click outside it
    ''' first reduces the selection to the clicked row.
    ''' </summary>
    Private Sub _grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _grid.MouseDown
        Dim row As Integer
        Dim col As Integer
        Dim selectedRanges As GridRangeInfoList = New GridRangeInfoList
        Try
            If e.Button <> MouseButtons.Right Then
                Exit Sub
            End If

            _grid.PointToRowCol(New Point(e.X, e.Y), row, col)
            If row = 0 Then
                Exit Sub
            End If

            'Check if clicked point coincides with selected ranges. 
            'If not, then clear existing selections
            _grid.Selections.GetSelectedRanges(selectedRanges, False)
            If selectedRanges.AnyRangeIntersects(GridWrapper.CreateCellRange(row, col, row, col)) = False Then
                Me._gridWrapper.ClearSelections()
                ' Moving to hidden column 0 avoids activating an editable cell. This move is still
                ' subject to the CurrentCellMoving check.
                _grid.CurrentCell.MoveTo(row, 0)
            End If

            Me._contextMenu.Show(_grid, New Point(e.X, e.Y))

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both menu items and told apart by caption. Any other caption would leave
    ''' includeState False.
    ''' </summary>
    Private Sub _contextMenu_IncludeExcludeCurves_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim includeState As Boolean

            Select Case CType(sender, MenuItem).Text
                Case _INCLUDE_CURVES
                    includeState = True
                Case _EXCLUDE_CURVES
                    includeState = False
            End Select

            Dim selectedCurves As StringCollection = New StringCollection()
            Dim subsetIndex As String
            Dim fileIndex As String
            Dim cycleNumber As String
            ' Walks every row of every selected row range, so a row covered by overlapping ranges
            ' can be added more than once.
            For Each range As GridRangeInfo In _grid.Selections.GetSelectedRows(True, False)
                For row As Integer = range.Top To range.Bottom
                    subsetIndex = _grid(row, COL_SUBSET).Text
                    fileIndex = _grid(row, COL_FILE).Text
                    cycleNumber = _grid(row, COL_CYCLE).Text
                    selectedCurves.Add(subsetIndex + ":" + fileIndex + "-" + cycleNumber)
                Next row
            Next range

            RaiseEvent MultipleCurvesIncludeStateChanged(selectedCurves, includeState)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

#End Region

End Class
