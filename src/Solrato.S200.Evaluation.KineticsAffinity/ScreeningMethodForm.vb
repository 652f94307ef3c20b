' The form lets the user pick one group of fits and screenings to save as the default evaluation
' method. OnLoad groups FitsAndScreenings by their preview text, and LoadDataIntoGrid sets up and
' fills a grid with one row per group while grid events are ignored. Clicks on a row or on its
' radio button go through CheckRadioButton, which records the chosen group and redraws every row.
' OK stays disabled until a group is chosen. The caller reads CurrentFitAndScreening after the
' dialog closes with OK, while Skip closes it with Cancel.
Option Strict On

Imports Syncfusion.Windows.Forms.Grid
Imports System.Collections.Specialized
Imports System.Globalization
Imports Solrato.X100.SharedModules.Grid

Friend Class ScreeningMethodForm
    Inherits System.Windows.Forms.Form

    Private Const _HIDDEN_COLUMN As Integer = 0     ' contains the unique index of each column
    Private Const _INCLUDED_COLUMN As Integer = 1   ' radio button: mark that the column should be used as a default method.
    Private Const _SETTINGS_COLUMN As Integer = 2   ' read only: displays the settings of each method groupt

    Private Const _COLUMN_COUNT As Integer = 2      'not counting the hidden column

    ''' <summary>
    ''' These are the radio cell values written by PopulateGrid and CheckRadioButton; 0 selects the
    ''' single entry of the choice list set in LoadDataIntoGrid, and -1 selects none.
    ''' </summary>
    Private Const _UNCHECKED As Integer = -1
    Private Const _CHECKED As Integer = 0

    ''' <summary>
    ''' True while LoadDataIntoGrid configures and fills the grid, so every handler returns early
    ''' and the setup writes are not taken as user actions.
    ''' </summary>
    Private _ignoreGridEvents As Boolean
    ''' <summary>
    ''' Holds one entry per distinct PreviewText; grid row r shows entry r - 1 because row 0 is the
    ''' header.
    ''' </summary>
    Private _methodGroups As ScreeningMethodSettings()
    ''' <summary>
    ''' A value of -1 means no group is chosen, so OK stays disabled and CurrentFitAndScreening
    ''' returns Nothing.
    ''' </summary>
    Private _currentIndex As Integer
    Public Property DisplayName As String
    Public Property Mode As EnumsAndHelp.KineticsAffinityMode
    Public Property FitsAndScreenings As ScreeningModelBaseFlat()
    Public ReadOnly Property CurrentFitAndScreening As ScreeningModelBaseFlat
        Get
            If _currentIndex > -1 Then
                ' Every item in a group shares the same PreviewText, so the first item stands for
                ' the whole group's settings.
                Return _methodGroups(_currentIndex).FitsAndScreenings.First()
            Else
                Return Nothing
            End If
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Me.Text = "Save Evaluation Method - " & DisplayName
        ' The designer texts serve as format templates, so any placeholder in them receives
        ' DisplayName.
        _messageLabel.Text = String.Format(NumberFormatInfo.CurrentInfo, _messageLabel.Text, DisplayName)
        _skipButton.Text = String.Format(NumberFormatInfo.CurrentInfo, _skipButton.Text, DisplayName)
        ' FitsAndScreenings must be set before the form loads. GroupBy keeps the order in which
        ' keys first appear, so items with texts A, B, A, C, B give rows A (2 items), B (2) and C
        ' (1).
        _methodGroups = FitsAndScreenings.GroupBy(Function(f) f.PreviewText, Function(text, fc) New ScreeningMethodSettings(text, fc.ToArray())).ToArray()
        ' Resetting before the grid is filled means PopulateGrid writes every radio as unchecked.
        _currentIndex = -1
        LoadDataIntoGrid()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Sets only appearance and interaction: a white background, taller rows, the hidden first
    ''' column, no undo stack, selection with the left mouse button only, no dragging or dropping,
    ''' and Tab leaving the grid; no data is written here.
    ''' </summary>
    Private Shared Sub InitGridSettings(ByVal grid As GridControl)
        Dim wrapper As New GridWrapper(grid, Nothing)
        wrapper.RemoveYellowishColorToneInHeaders()
        wrapper.AddCopyPasteMenu(grid.ContextMenu, True, False, False, False, True)
        wrapper.ColumnsResizePreventZeroSizeColumns = True
        grid.Model.Properties.BackgroundColor = Color.White
        ' Grid default is to 4 pixels of space between the rows
        '  Graph from Solrato X has 2 irregular shaped pixels between rows
        '  To increase the legibility of the grid, one more pixel has been added between rows
        With grid
            .DefaultRowHeight += 2
        End With
        grid.BorderStyle = BorderStyle.FixedSingle

        ' Prevent unwanted row/col headers, menus & resizing
        grid.NumberedColHeaders = False
        grid.Cols.Hidden(_HIDDEN_COLUMN) = True ' don't show hidden column containing indexes
        grid.CommandStack.Enabled = False
        grid.SelectCellsMouseButtonsMask = MouseButtons.Left
        grid.VerticalThumbTrack = True
        grid.HorizontalThumbTrack = True
        grid.VScrollPixel = True
        grid.HScrollPixel = True
        grid.ActivateCurrentCellBehavior = GridCellActivateAction.None
        grid.ControllerOptions = grid.ControllerOptions And (Not CType(4, GridControllerOptions))
        grid.AllowDragSelectedCols = False
        grid.AllowDragSelectedRows = False
        grid.AllowDrop = False

        grid.WantTabKey = False         ' preferring Windows behavior of tabbing out of grid.
        grid.ListBoxSelectionMode = SelectionMode.None
        grid.AllowSelection = CType(253, GridSelectionFlags)

    End Sub

    Private Sub PopulateGrid()
        _grid.Selections.Clear()
        ' The row count equals the group count, so rows 1 to RowCount map to groups 0 to count -
        ' 1.
        _grid.RowCount = _methodGroups.Count()
        For row As Integer = 1 To _grid.RowCount
            _grid.RowStyles(row).VerticalAlignment = GridVerticalAlignment.Top

            ' Only the row whose group index equals _currentIndex is checked; while it is -1, none
            ' are.
            _grid(row, _INCLUDED_COLUMN).CellValue = If(_currentIndex = row - 1, _CHECKED, _UNCHECKED)
            _grid(row, _SETTINGS_COLUMN).CellValue = _methodGroups(row - 1).FullText
        Next
    End Sub

    Private Sub LoadDataIntoGrid()

        ' A new context menu is created on each load and added to components so it is disposed
        ' with the form. It must exist before InitGridSettings, which attaches the copy and paste
        ' menu to it.
        Me._grid.ContextMenu = New System.Windows.Forms.ContextMenu()
        If components Is Nothing Then
            components = New System.ComponentModel.Container()
        End If
        components.Add(Me._grid.ContextMenu)

        With Me._grid
            ' The Finally block makes sure painting resumes and event suppression ends even if
            ' setup throws.
            .BeginUpdate()
            _ignoreGridEvents = True
            Try

                InitGridSettings(_grid) ' do this before PopulateGrid or some cell style assignments won't take for ListBody rows.

                Const defaultZero As Integer = 0
                ' A ColCount of 2 gives columns 0 to 2: the hidden column plus the radio and
                ' settings columns.
                .ColCount = _COLUMN_COUNT
                .Cols.Hidden(_HIDDEN_COLUMN) = True ' don't show fit column

                'Column header for the grid
                .Item(defaultZero, _INCLUDED_COLUMN).Text = "Use As" & Environment.NewLine & "Defaults"
                .ColStyles(_INCLUDED_COLUMN).CellType = "RadioButton"

                'Grid Displays First Column Too Close to Edge at High Resolution
                .ColStyles(_INCLUDED_COLUMN).ChoiceList = New StringCollection() From {""} 'fix for check box location on high resolution

                .ColStyles(_INCLUDED_COLUMN).HorizontalAlignment = GridHorizontalAlignment.Center
                .ColStyles(_INCLUDED_COLUMN).BorderMargins = New GridMarginsInfo(20, 0, 30, 0)
                Dim courierNewFont As New Font("Courier New", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

                .Item(defaultZero, _SETTINGS_COLUMN).Text = "Settings"
                .ColStyles(_SETTINGS_COLUMN).CellType = "Static"
                .ColStyles(_SETTINGS_COLUMN).Font = New GridFontInfo(courierNewFont)

                PopulateGrid()

                ' resize to fit
                .ColWidths.ResizeToFit(GridRangeInfo.Table(), GridResizeToFitOptions.IncludeHeaders)
                .RowHeights.ResizeToFit(GridRangeInfo.Table(), GridResizeToFitOptions.IncludeHeaders)

            Finally
                .EndUpdate()
                .Refresh()
                _ignoreGridEvents = False
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Takes a zero-based group index and rewrites every row, not only the old and new ones. For
    ''' example, index 1 checks and bolds row 2, clears all other rows, and enables OK.
    ''' </summary>
    Private Sub CheckRadioButton(ByVal index As Integer)
        Static borderA As New GridBorder(GridBorderStyle.Solid3D, Color.Blue)
        _currentIndex = index
        With Me._grid
            For row As Integer = 1 To .RowCount
                If row - 1 = index Then
                    .Item(row, _INCLUDED_COLUMN).CellValue = _CHECKED
                    .Item(row, _SETTINGS_COLUMN).Font.Bold = True
                Else
                    .Item(row, _INCLUDED_COLUMN).CellValue = _UNCHECKED
                    .Item(row, _SETTINGS_COLUMN).Font.Bold = False
                End If
            Next row

            UpdateButtons()
        End With
    End Sub

    Private Sub UpdateButtons()
        _okButton.Enabled = _currentIndex > -1
    End Sub

    Private Sub _grid_CellButtonClicked(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellButtonClickedEventArgs) Handles _grid.CellButtonClicked
        Try
            If _ignoreGridEvents Then Return
            ' Converts the grid row to a group index; row 3 selects group 2.
            CheckRadioButton(e.RowIndex - 1)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _grid_CellClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs) Handles _grid.CellClick
        Try
            If _ignoreGridEvents Then Return
            ' Row 0 is the header and is ignored; a click anywhere in a data row, including the
            ' settings text, selects that group.
            If e.RowIndex > 0 Then
                CheckRadioButton(e.RowIndex - 1)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellActivating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellActivatingEventArgs) Handles _grid.CurrentCellActivating
        Try
            If _ignoreGridEvents Then Return
            ' Sends activation to the hidden column 0 so that no visible cell becomes current.
            e.ColIndex = 0
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
        Try
            If _ignoreGridEvents Then Return
            ' Column 1 (the radio column) may become current; any other target is redirected to
            ' the hidden column.
            If e.ColIndex <> 1 Then
                e.ColIndex = 0
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub __grid_CurrentCellDeleting(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridClearingCellsEventArgs) Handles _grid.ClearingCells
        Try
            If _ignoreGridEvents Then Return
            ' Marking the event handled stops cell clearing, such as the Delete key, from erasing
            ' grid contents.
            e.Handled = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' Setting DialogResult closes the modal dialog; OK can only be clicked after a group
            ' is chosen, so CurrentFitAndScreening is then not Nothing.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _skipButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _skipButton.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ScreeningCreateMethod)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub
End Class

''' <summary>
''' Holds one group's preview text and items, and builds the display text once in the constructor.
''' </summary>
Friend Class ScreeningMethodSettings
    Private ReadOnly _text As String
    Private ReadOnly _fitsAndScreenings As ScreeningModelBaseFlat()
    Private ReadOnly _fullText As String
    Public ReadOnly Property Text As String
        Get
            Return _text
        End Get
    End Property
    Public ReadOnly Property FitsAndScreenings As ScreeningModelBaseFlat()
        Get
            Return _fitsAndScreenings
        End Get
    End Property
    Public ReadOnly Property FullText As String
        Get
            Return _fullText
        End Get
    End Property
    Public Sub New(ByVal text As String, ByVal fitsAndScreenings As ScreeningModelBaseFlat())
        _text = text
        _fitsAndScreenings = fitsAndScreenings
        ' Each item's ModelFit is passed on so the display text can list the curve sets the group
        ' is used for.
        _fullText = CreateFullText(_text, _fitsAndScreenings.Select(Function(f) f.ModelFit).ToArray())
    End Sub

    ''' <summary>
    ''' Appends to the preview text an empty row, a heading and an indented row of distinct
    ''' sample/ligand pairs; an empty or missing ligand shows as N/A, which gives pairs such as
    ''' "S1/L1, S2/N/A".
    ''' </summary>
    Private Shared Function CreateFullText(ByVal text As String, ByVal fits As IEnumerable(Of ModelFit)) As String
        Dim gen = New S200.Evaluation.Shared.EvalItemPreviewGenerator()
        gen.AddEmptyRow()
        gen.AddRow("Used for the following curve sets in the current evaluation")
        Dim sampleAndLigand = String.Join(", ", fits.Select(Function(f) f.Key.SampleName & "/" & If(String.IsNullOrEmpty(f.Key.LigandName), "N/A", f.Key.LigandName)).Distinct().ToArray())
        ' A list longer than 70 characters keeps its first 67 and gains "...", so an 85-character
        ' list becomes exactly 70.
        If sampleAndLigand.Length > 70 Then sampleAndLigand = sampleAndLigand.Substring(0, 67) & "..."
        gen.AddIndentedRow(sampleAndLigand)
        Return text & gen.ToString()
    End Function

End Class
