' Lets the user pick user-defined models and either import them from a chosen .model file into the
' local model store or export them from that store into a new file. DoModal drives the whole flow:
' it loads the local store, fills the available list from the chosen file (import) or from the
' store (export), shows the form, and performs the import or export only after the form closes
' with OK. The Add, Remove and Clear buttons move XmlSection objects between _available and
' _selected. Each change redraws the matching grid through UpdateGrid and refreshes the button
' states through UpdateForm. Grid rows are matched back to sections by their Type and Name
' attributes.
Imports Syncfusion.Windows.Forms.Grid
Imports System.Drawing
Imports Gb = Solrato.S200.SharedModules.Gui.ButtonsAndBoxes
Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.XmlManagement
Imports Solrato.Math

Partial Friend Class ImportExportDialog
    Inherits Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' The local model store, loaded in DoModal. In import mode, Add checks for name clashes
    ''' against it, and ImportModels adds the chosen sections to it.
    ''' </summary>
    Private _userDefinedModels As UserDefinedModels
    ''' <summary>
    ''' Sections listed in the left grid, filled once by InitImport or InitExport.
    ''' </summary>
    Private _available As ArrayList
    ''' <summary>
    ''' Sections chosen by the user, in the order they were added, holding the same objects as
    ''' _available. The selected grid mirrors this list row for row.
    ''' </summary>
    Private _selected As ArrayList
    ''' <summary>
    ''' Decides the labels, the branch taken in several handlers and which action runs after the
    ''' form closes.
    ''' </summary>
    Private _import As Boolean
    Private _availableGridWrapper As X100.SharedModules.Grid.GridWrapper
    Private _selectedGridWrapper As X100.SharedModules.Grid.GridWrapper
    Private _parent As Form
    Private _mode As EnumsAndHelp.KineticsAffinityMode

    ''' <summary>
    ''' Column indexes used by both grids; column 0 is the header column that InitGrid hides.
    ''' </summary>
    Private Const _COL_TYPE As Integer = 1
    Private Const _COL_NAME As Integer = 2

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public methods"

    ''' <summary>
    ''' Returns Cancel without showing the form when InitImport or InitExport fails. Otherwise it
    ''' returns the form's result, and OK is returned only after the import or export has run.
    ''' </summary>
    Friend Function DoModal(ByVal parent As Form, ByVal import As Boolean, _
                            ByVal mode As EnumsAndHelp.KineticsAffinityMode) As DialogResult
        _available = New ArrayList
        _selected = New ArrayList
        _import = import

        _availableGridWrapper = New X100.SharedModules.Grid.GridWrapper( _
            _availableGrid, Nothing)
        _selectedGridWrapper = New X100.SharedModules.Grid.GridWrapper( _
            _selectedGrid, Nothing)
        _parent = parent
        _mode = mode

        ' Icon needs to be set before StartPosition
        Me.Icon = _parent.Icon

        Me.StartPosition = FormStartPosition.CenterParent

        InitGrid(_availableGridWrapper)
        InitGrid(_selectedGridWrapper)

        ' The store is loaded before InitImport or InitExport because export lists its sections
        ' and Add checks names against it when importing.
        _userDefinedModels = New UserDefinedModels
        _userDefinedModels.OpenFromFile()

        If import Then
            If InitImport() = False Then
                Return DialogResult.Cancel
            End If
        Else
            If InitExport() = False Then
                Return DialogResult.Cancel
            End If
        End If

        UpdateGrid(_availableGridWrapper, _available)
        ' Selecting the first available row lets UpdateForm enable Add right away.
        _availableGridWrapper.SelectRow(1)
        UpdateGrid(_selectedGridWrapper, _selected)
        UpdateForm()

        ' ShowDialog blocks until a handler sets DialogResult. Nothing is written before this
        ' returns OK, so Cancel leaves every file untouched.
        If Me.ShowDialog() = DialogResult.OK Then
            If _import Then
                ImportModels()
            Else
                ExportModels()
            End If

            Return DialogResult.OK
        Else
            Return DialogResult.Cancel
        End If
    End Function

#End Region

#Region "Private methods: Init"

    ''' <summary>
    ''' Loads every section of the chosen file into _available. The first section that is a custom
    ''' expression, or whose Type is neither Affinity nor Kinetics, shows a message and aborts the
    ''' whole import, even if other sections would have been accepted.
    ''' </summary>
    Private Function InitImport() As Boolean
        Me.Text = "Import Models"
        _importExportButton.Text = "&Import"
        _importExportGroupBox.Text = "I&mport"

        Dim dlg As New OpenFileDialog
        dlg.DefaultExt = "*.model"
        dlg.Filter = "Model Files (*.model)|*.model"
        dlg.FileName = ""

        If dlg.ShowDialog(_parent) <> DialogResult.OK Then
            Return False
        End If

        Dim path As String = dlg.FileName

        ' A separate instance reads the chosen file, so _userDefinedModels stays unchanged until
        ' ImportModels runs.
        Dim userDefinedModels As New UserDefinedModels
        userDefinedModels.OpenFromFile(path)

        For Each section As XmlSection In userDefinedModels
            Dim type As String

            ' The model type is read from ExpressionType when that setting exists, otherwise from
            ' FormulaType.
            If ModelBase.StringToModelType( _
                    section.GetString(If(section.ContainsSetting("ExpressionType"), "ExpressionType", "FormulaType"))) _
                = MathModelType.CustomExpression Then
                [Shared].Util.EvalMessageBox("Model is not supported.", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                Return False
            Else
                type = section.GetAttribute("Type").Value
                If type = "Affinity" Or type = "Kinetics" Then
                    _available.Add(section)
                Else
                    Dim message As String

                    ' Expression sections get a message naming Concentration; any other
                    ' unsupported type is named as it stands.
                    If type = "Expression" Then
                        message = "Models for Concentration cannot be imported into the " & _
                            _mode.ToString() & " model list."
                    Else
                        message = "Models of type " & type & _
                        " cannot be imported into the " & _mode.ToString() & " model list."
                    End If

                    [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Lists every section of the local store. An empty store shows a message and returns False, so
    ''' DoModal cancels without showing the form.
    ''' </summary>
    Private Function InitExport() As Boolean
        Me.Text = "Export Models"
        _importExportButton.Text = "&Export"
        _importExportGroupBox.Text = "E&xport"

        For Each section As XmlSection In _userDefinedModels
            _available.Add(section)
        Next

        If _available.Count = 0 Then
            [Shared].Util.EvalMessageBox("No user-defined models available.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Return True
    End Function

    Private Sub InitGrid(ByVal wrapper As X100.SharedModules.Grid.GridWrapper)
        Dim grid As GridControl = wrapper.Grid
        wrapper.BeginUpdate()

        ' Initialize the grid
        grid.ReadOnly = False
        wrapper.RemoveYellowishColorToneInHeaders()
        wrapper.SetBackgroundColor(Color.White)
        wrapper.HideDefaultHeaderColumn(True)
        grid.Model.Options.DefaultGridBorderStyle = GridBorderStyle.None
        grid.CommandStack.Enabled = False
        wrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        wrapper.ColumnsResizePreventZeroSizeColumns = True
        grid.HScroll = False
        grid.VerticalThumbTrack = True
        grid.ActivateCurrentCellBehavior = GridCellActivateAction.None

        ' Make current cell have border 
        grid.ShowCurrentCellBorderBehavior = GridShowCurrentCellBorder.AlwaysVisible

        wrapper.DisableDragNDrop()
        ' The bitwise mask allows every selection kind except whole columns.
        grid.AllowSelection = GridSelectionFlags.Any And Not GridSelectionFlags.Column
        grid.ListBoxSelectionMode = SelectionMode.One

        ' Initialize contents of the grid

        grid.ColCount = 2
        grid(0, _COL_TYPE).Text = "Type"
        grid.ColWidths(_COL_TYPE) = 60
        grid(0, _COL_NAME).Text = "Name"
        ' The Name column takes the remaining width: grid width minus columns 1 to ColCount-1
        ' (only the 60-pixel Type column), minus 2, minus the scroll bar width. For example, a
        ' 300-pixel grid with a 17-pixel scroll bar gives 300-60-2-17 = 221.
        grid.ColWidths(_COL_NAME) = _
            grid.GridBounds.Width - _
            grid.ColWidths.GetTotal(1, grid.ColCount - 1) - 2 - _
            SystemInformation.VerticalScrollBarWidth

        ' Grids stay read-only so users cannot edit cells; UpdateGrid lifts this only while it
        ' writes.
        grid.ReadOnly = True
        wrapper.EndUpdate(False)
    End Sub

#End Region

#Region "Private methods: Other"

    ''' <summary>
    ''' Rebuilds a grid from a list. It clears the old data rows, sets RowCount to the list size,
    ''' and writes each section's Type and Name in list order. With three sections, rows 1, 2 and 3
    ''' are filled, so row index minus one is the list index.
    ''' </summary>
    Private Sub UpdateGrid(ByVal wrapper As X100.SharedModules.Grid.GridWrapper, ByVal contents As ArrayList)
        Dim grid As GridControl = wrapper.Grid

        wrapper.BeginUpdate()

        ' Set grid to writeable
        grid.ReadOnly = False

        ' Remove all rows in the grid
        If grid.RowCount > 0 Then
            ' Rows 1 to RowCount are cleared across all columns before RowCount changes, so no
            ' text from the previous contents stays in reused rows.
            grid.ClearCells(GridRangeInfo.Cells(1, 0, grid.RowCount, grid.ColCount), True)
        End If

        grid.RowCount = contents.Count

        ' Iterate over collection and create rows in grid
        Dim row As Integer = 1
        For Each section As XmlSection In contents
            grid(row, _COL_TYPE).Text = section.GetAttribute("Type").Value
            grid(row, _COL_NAME).Text = section.GetAttribute("Name").Value
            row += 1
        Next

        ' Set grid to read-only again
        grid.ReadOnly = True
        wrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Add needs a data row selected in the available grid, where 0 means none. Clear and
    ''' Import/Export need at least one selected section.
    ''' </summary>
    Private Sub UpdateForm()
        _addButton.Enabled = GetSelectedGridRow(_availableGrid) > 0
        _removeButton.Enabled = GetSelectedGridRow(_availableGrid) > 0 And _
                                _selected.Count > 0

        _clearButton.Enabled = _selected.Count > 0
        _importExportButton.Enabled = _selected.Count > 0

        ' With an empty selection, the current cell is moved off the grid so CellDrawn paints no
        ' highlight there. With exactly one entry, row 1 is selected. With more entries, the
        ' existing selection is kept.
        If (_selected.Count = 0) Then
            _selectedGrid.CurrentCell.MoveTo(-1, 0)
        ElseIf (_selected.Count = 1) Then
            _selectedGridWrapper.SelectRow(1)
        End If
    End Sub

    ''' <summary>
    ''' Returns the top row of the first selection range. With no selection, Return Nothing yields 0
    ''' for an Integer, which callers read as "no row" because data rows start at 1.
    ''' </summary>
    Private Function GetSelectedGridRow(ByVal grid As GridControl) As Integer
        Dim range As GridRangeInfo
        For Each range In grid.Selections
            Return range.Top
        Next

        Return Nothing
    End Function

#End Region

#Region "Private methods: Common event handlers"

    ''' <summary>
    ''' Paints over the current cell with the grid's alpha-blend selection color after normal
    ''' drawing. Like every handler here, it shows exceptions in a dialog instead of letting them
    ''' escape.
    ''' </summary>
    Private Sub _grid_CellDrawn( _
     ByVal sender As Object, _
     ByVal e As GridDrawCellEventArgs) _
     Handles _availableGrid.CellDrawn, _selectedGrid.CellDrawn

        Try
            ' In grid, there is no highlight when the list loses the focus for the current row.

            Dim grid As GridControl = DirectCast(sender, GridControl)

            Dim currentCell As GridCurrentCell = grid.CurrentCell
            If e.ColIndex = currentCell.ColIndex AndAlso e.RowIndex = currentCell.RowIndex Then
                Using Brush As New SolidBrush(grid.AlphaBlendSelectionColor)
                    e.Graphics.FillRectangle(Brush, e.Bounds)
                End Using
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

#Region "Private methods: Import/export GUI"

    ''' <summary>
    ''' Copies the selected available row into the selection. The Type text is parsed as a
    ''' KineticsAffinityMode, so a Type outside that enum throws and is reported by the Catch. An
    ''' already-selected Type and Name pair is ignored silently. When importing, a name that already
    ''' exists in the store for the same mode is refused with a message.
    ''' </summary>
    Private Sub _addButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addButton.Click
        Try
            Dim row As Integer = GetSelectedGridRow(_availableGrid)
            Dim type As String = _availableGrid(row, _COL_TYPE).Text
            Dim modeAddSection As EnumsAndHelp.KineticsAffinityMode = _
                CType([Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), type),  _
                    EnumsAndHelp.KineticsAffinityMode)
            Dim name As String = _availableGrid(row, _COL_NAME).Text

            If (GetSelected(type, name) IsNot Nothing) Then
                Return
            End If

            If (_import AndAlso _userDefinedModels.Item(name, modeAddSection) IsNot Nothing) Then
                [Shared].Util.EvalMessageBox("There is already a model with the name '" & name & _
                    "'." & vbCrLf & "This model must be removed before the new model " & _
                    "can be imported!", MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
                Return
            End If

            ' GetAvailable returns the very section object shown in the available grid, so
            ' _selected and _available share instances.
            _selected.Add(GetAvailable(type, name))
            UpdateGrid(_selectedGridWrapper, _selected)
            UpdateForm()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first section in _selected whose Type and Name match the selected row. Exit For
    ''' is required because the list is modified inside its own For Each.
    ''' </summary>
    Private Sub _removeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeButton.Click
        Try
            Dim row As Integer = GetSelectedGridRow(_selectedGrid)
            Dim type As String = _selectedGrid(row, _COL_TYPE).Text
            Dim name As String = _selectedGrid(row, _COL_NAME).Text
            Dim section As XmlSection

            For Each section In _selected
                If (type = section.GetAttribute("Type").Value) AndAlso _
                (name = section.GetAttribute("Name").Value) Then
                    _selected.Remove(section)
                    Exit For
                End If
            Next

            UpdateGrid(_selectedGridWrapper, _selected)
            UpdateForm()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _clearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _clearButton.Click
        Try
            _selected.Clear()
            UpdateGrid(_selectedGridWrapper, _selected)
            UpdateForm()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When exporting, sets OK at once and DoModal then runs ExportModels. When importing, it sorts
    ''' the selected names by Type and closes with OK without asking if the relevant list for the
    ''' current _mode is empty. Otherwise it asks for confirmation, and Cancel there leaves the form
    ''' open with the selection intact.
    ''' </summary>
    Private Sub _importExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _importExportButton.Click
        Try
            Dim type As String
            Dim affinityModels As System.Collections.Specialized.StringCollection

            If Not _import Then
                Me.DialogResult = DialogResult.OK
                Return
            End If

            ' Figure out which models are affinity and kinetics
            affinityModels = New _
                System.Collections.Specialized.StringCollection
            Dim kineticsModels As New _
                System.Collections.Specialized.StringCollection

            Dim entry As XmlSection
            ' Affinity-type names go into kineticsModels and Kinetics-type names into
            ' affinityModels. The message below prints kineticsModels under the Affinity heading
            ' and affinityModels under Kinetics.
            For Each entry In _selected
                type = entry.GetAttribute("Type").Value
                If type = EnumsAndHelp.KineticsAffinityMode.Affinity.ToString() Then
                    kineticsModels.Add(entry.GetAttribute("Name").Value)
                ElseIf type = EnumsAndHelp.KineticsAffinityMode.Kinetics.ToString() Then
                    affinityModels.Add(entry.GetAttribute("Name").Value)
                End If
            Next

            ' Return if no models are being import into current.
            If _mode = EnumsAndHelp.KineticsAffinityMode.Affinity And _
                affinityModels.Count = 0 Then
                Me.DialogResult = DialogResult.OK
                Return
            ElseIf _mode = EnumsAndHelp.KineticsAffinityMode.Kinetics And _
                kineticsModels.Count = 0 Then
                Me.DialogResult = DialogResult.OK
                Return
            End If

            ' Build message
            Dim message As String = "The following models will be imported:" & _
                vbCrLf & vbCrLf & "Affinity" & vbCrLf
            ' The "[No models]" placeholder keeps both headings in the message even when one group
            ' is empty.
            If kineticsModels.Count = 0 Then
                message = message & "  [No models]" & vbCrLf
            Else
                For Each model As String In kineticsModels
                    message = message & "  " & model & vbCrLf
                Next
            End If
            message = message & vbCrLf & "Kinetics" & vbCrLf
            If affinityModels.Count = 0 Then
                message = message & "  [No models]" & vbCrLf
            Else
                For Each model As String In affinityModels
                    message = message & "  " & model & vbCrLf
                Next
            End If

            ' Only OK sets DialogResult and closes the form; Cancel returns to the lists.
            If [Shared].Util.EvalMessageBox(message, MessageBoxButtons.OKCancel, _
                MessageBoxIcon.Question) = DialogResult.OK Then
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Linear search by Type and Name: the first match wins, and Nothing is returned when there is
    ''' none.
    ''' </summary>
    Private Function GetAvailable(ByVal type As String, ByVal name As String) As XmlSection
        Dim section As XmlSection

        For Each section In _available
            If (type = section.GetAttribute("Type").Value) AndAlso _
                (name = section.GetAttribute("Name").Value) Then
                Return section
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same search over _selected; Add uses it to reject a pair that is already chosen.
    ''' </summary>
    Private Function GetSelected(ByVal type As String, ByVal name As String) As XmlSection
        Dim section As XmlSection

        For Each section In _selected
            If (type = section.GetAttribute("Type").Value) AndAlso _
                (name = section.GetAttribute("Name").Value) Then
                Return section
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Appends each selected section to the local store, then writes the store back to its default
    ''' file. It runs only after an OK close in import mode.
    ''' </summary>
    Private Sub ImportModels()
        For Each section As XmlSection In _selected
            _userDefinedModels.Add(section)
        Next

        _userDefinedModels.SaveToFile()
    End Sub

    ''' <summary>
    ''' Asks for the target file only after the main form has closed. Cancelling here writes
    ''' nothing, yet DoModal still returns OK. The new store holds only the selected sections, so
    ''' the file contains exactly those.
    ''' </summary>
    Private Sub ExportModels()
        Dim dlg As New SaveFileDialog
        dlg.CheckPathExists = True
        dlg.DefaultExt = "*.model"
        dlg.Filter = "Model Files (*.model)|*.model"
        dlg.FileName = ""
        If dlg.ShowDialog = DialogResult.OK Then
            Dim fileName As String = dlg.FileName
            Dim exportFile As New UserDefinedModels

            For Each section As XmlSection In _selected
                exportFile.Add(section)
            Next

            exportFile.SaveToFile(fileName)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Opens the import or export help topic to match the current mode.
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            If _import Then
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ImportModels)
            Else
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ExportModels)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
