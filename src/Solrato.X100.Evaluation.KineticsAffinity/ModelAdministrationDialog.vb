' Shows the predefined and user-defined models of one mode (Kinetics or Affinity) in a grid, and
' lets the user create, edit, remove, import and export user-defined models. DoModal stores the
' mode and both collections, builds the grid and opens the form modally. The grid is rebuilt from
' the two collections after every change. A hidden column tags each row as predefined or
' user-defined, and the handlers use that tag and the displayed name to find the matching item in
' the collections again. All edits go into the user-defined collection passed to DoModal, which is
' written to its file before import or export.
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.XmlManagement

Friend Class ModelAdministrationDialog

    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Members "

    ''' <summary>
    ''' Which model family the dialog shows; it filters every collection lookup and sets the title
    ''' and help topic.
    ''' </summary>
    Private _mode As EnumsAndHelp.KineticsAffinityMode
    Private _preDefinedModels As ModelCreatorCollection
    ''' <summary>
    ''' Same object the caller passed to DoModal, so adds, removals and re-imports made here stay in
    ''' the caller's collection.
    ''' </summary>
    Private _userDefinedModels As UserDefinedModels
    Private _gridWrapper As GridWrapper

    ''' <summary>
    ''' Column 0 is the default header column, which InitGrid hides, so data starts at column 1. The
    ''' hidden column holds the PreDefined/UserDefined tag used by the handlers.
    ''' </summary>
    Private Const _COL_HIDDEN As Integer = 1
    Private Const _COL_RED_DOT As Integer = 2
    Private Const _COL_NAME As Integer = 3
    Private Const _PRE_DEFINED As String = "PreDefined"
    Private Const _USER_DEFINED As String = "UserDefined"
#End Region

#Region " Public functions "

    ''' <summary>
    ''' The order matters: InitGrid creates _gridWrapper, which UpdateGrid uses. Row 1 is the first
    ''' data row because row 0 is the hidden header row. ShowDialog blocks until the form closes.
    ''' </summary>
    Friend Sub DoModal _
        (ByVal parent As Form, _
         ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
         ByVal preDefinedModels As ModelCreatorCollection, _
         ByRef userDefined As UserDefinedModels)

        _mode = mode
        _preDefinedModels = preDefinedModels
        _userDefinedModels = userDefined

        InitForm()
        InitGrid()
        UpdateGrid()
        _gridWrapper.ClearSelections()
        _gridWrapper.SelectRow(1)

        ShowHelp()

        ShowDialog(parent)
    End Sub

#End Region

#Region " Private functions "

    ''' <summary>
    ''' Each button handler also calls this in its Finally block, so the mode's help topic is shown
    ''' again after any nested dialog. A mode other than the two handled shows nothing.
    ''' </summary>
    Private Sub ShowHelp()
        Select Case _mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationKinetics, False)
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationAffinity, False)
        End Select
    End Sub

    Private Sub InitForm()
        ' Gives titles such as "Kinetics Models".
        Me.Text = _mode.ToString() & " Models"
        Me.StartPosition = FormStartPosition.CenterParent

        'Set the icon
        Dim stream As System.IO.Stream
        Dim formType As System.Type = Me.GetType()
        ' The resource is looked up relative to the form type's namespace. The Using block
        ' disposes the stream once the icon has been built from it.
        stream = formType.Assembly.GetManifestResourceStream(formType, "KineticsAffinity.ico")
        Using stream
            Me.Icon = New Icon(stream)
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds every row from scratch. The loops first count the rows that match the mode and set
    ''' RowCount, then fill them: predefined models first, then user-defined ones, each in
    ''' collection order. For example, in Kinetics mode, with 3 predefined Kinetics models, 2 user
    ''' Kinetics models and 1 user Affinity model, RowCount is 5, rows 1 to 3 are predefined and
    ''' rows 4 and 5 are user-defined.
    ''' </summary>
    Private Sub UpdateGrid()
        Dim kaMode As String = _mode.ToString()

        With _grid
            _gridWrapper.BeginUpdate()
            ' The grid is kept read-only for the user and is only unlocked while cells are written
            ' here.
            .ReadOnly = False

            If (.RowCount > 0) Then
                ' Clears from row 1, column 0 through the last cell, so leftover text and images
                ' from the previous build do not survive.
                .ClearCells(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(1, 0, .RowCount, .ColCount), True)
            End If

            're-calculate row count
            Dim newRowCount As Integer = 0

            Dim i As ModelCreatorItem
            For Each i In _preDefinedModels
                If i.ModelType = _mode Then
                    newRowCount += 1
                End If
            Next

            Dim kaSection As XmlSection
            For Each kaSection In _userDefinedModels
                ' The user section's Type attribute is compared with the mode's enum name as plain
                ' text.
                If (kaMode = kaSection.GetAttribute("Type").Value) Then
                    newRowCount += 1
                End If
            Next
            .RowCount = newRowCount

            Dim row As Integer = 1

            For Each i In _preDefinedModels
                If i.ModelType = _mode Then
                    .Item(row, _COL_HIDDEN).Text = _PRE_DEFINED
                    .Item(row, _COL_NAME).Text = i.DisplayName
                    ' Image index 0 is the red dot that InitGrid puts into column 2's image list.
                    ' Only predefined rows get it, which marks them visually.
                    .Item(row, _COL_RED_DOT).ImageIndex = 0
                    row += 1
                End If
            Next

            For Each kaSection In _userDefinedModels
                If (kaMode = kaSection.GetAttribute("Type").Value) Then
                    .Item(row, _COL_HIDDEN).Text = _USER_DEFINED
                    .Item(row, _COL_NAME).Text = kaSection.GetAttribute("Name").Value
                    row += 1
                End If
            Next
            .ReadOnly = True
            _gridWrapper.EndUpdate(True)

        End With
    End Sub

    ''' <summary>
    ''' Column 2 gets an image list holding the single red-dot bitmap. This must be in place before
    ''' UpdateGrid sets ImageIndex 0.
    ''' </summary>
    Private Sub InitGrid()

        Dim formType As System.Type = Me.GetType()
        Dim stream2 As System.IO.Stream = formType.Assembly.GetManifestResourceStream(formType, "LittleRedDot.bmp")
        Dim littleRedDot As Bitmap = New Bitmap(stream2)

        With _grid
            Dim col2 As Syncfusion.Windows.Forms.Grid.GridStyleInfo = CType(.ColStyles(2), Syncfusion.Windows.Forms.Grid.GridStyleInfo)
            Dim myImageList As New ImageList
            myImageList.Images.Add(littleRedDot)
            col2.ImageList = myImageList
            col2.CellType = "Image"
            col2.ImageSizeMode = CType(1, Syncfusion.Windows.Forms.Grid.GridImageSizeMode)
        End With

        'A GridWrapper must be used to execute different events such as style change, 
        'columns resizing and moving
        _gridWrapper = New GridWrapper(_grid, Nothing)

        With _grid
            _gridWrapper.BeginUpdate()
            .ReadOnly = False
            _gridWrapper.RemoveYellowishColorToneInHeaders()
            _gridWrapper.SetBackgroundColor(Color.White)
            .BorderStyle = BorderStyle.FixedSingle
            _gridWrapper.HideDefaultHeaderColumn(True)
            _gridWrapper.HideDefaultHeaderRow(True)
            .Model.Options.DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.None
            .CommandStack.Enabled = False
            _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
            _gridWrapper.ColumnsResizePreventZeroSizeColumns = True
            .HScroll = False
            .VerticalThumbTrack = True
            .ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
            .ShowCurrentCellBorderBehavior = CType(1, Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder)
            _gridWrapper.DisableDragNDrop()
            .AllowSelection = CType(253, Syncfusion.Windows.Forms.Grid.GridSelectionFlags)
            ' Together with hiding both header rows and columns, this makes the grid act as a
            ' single-selection list.
            .ListBoxSelectionMode = SelectionMode.One 'Not possible to make this through the designer

            .ColCount = 3
            .HideCols(_COL_HIDDEN) = True
            .ColWidths(_COL_RED_DOT) = 20
            ' The name column fills the width left over after columns 1 and 2, minus 2 and the
            ' width of a vertical scroll bar. This keeps the horizontal scroll bar, disabled
            ' above, from being needed.
            .ColWidths(_COL_NAME) = .GridBounds.Width - .ColWidths.GetTotal(1, .ColCount - 1) - 2 - SystemInformation.VerticalScrollBarWidth

            .ReadOnly = True
            _gridWrapper.EndUpdate(False)

        End With
    End Sub

    ''' <summary>
    ''' Yes uses the selected model as a template: its definition section and its EditMode attribute
    ''' seed the editor, and the editor is forced to show its editing-mode step. No starts empty:
    ''' Kinetics asks for the editing mode first, and Affinity always uses Equation. Cancel, or
    ''' cancelling the mode dialog, returns early, but Finally still restores the help topic.
    ''' </summary>
    Private Sub _newButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newButton.Click
        Try
            Dim section As XmlSection = Nothing
            Dim mode As EnumsAndHelp.ModelEditingMode
            Dim forceEditingModeDialog As Boolean

            ' Returns row 0 if nothing is selected.
            Dim row As Integer = GetSelectedGridRow()
            Dim selectedModelName As String = _grid.Item(row, _COL_NAME).Text

            Dim answer As DialogResult = _
                Evaluation.Shared.Util.EvalMessageBox( _
                    "Do you want to use '" & selectedModelName & "' as template?", _
                    MessageBoxButtons.YesNoCancel, _
                    MessageBoxIcon.Question)

            Select Case answer
                Case DialogResult.Yes
                    forceEditingModeDialog = True
                    Select Case _grid.Item(row, _COL_HIDDEN).Text
                        Case _PRE_DEFINED
                            ' Predefined templates are found by display name alone, without
                            ' checking the mode.
                            section = GetPreDefinedModelCreator(selectedModelName).GetModelDefinition()

                        Case _USER_DEFINED
                            section = GetUserDefinedModelSection(selectedModelName)
                    End Select
                    mode = CType([Enum].Parse(GetType(EnumsAndHelp.ModelEditingMode), section.GetAttribute("EditMode").Value), EnumsAndHelp.ModelEditingMode)

                Case DialogResult.No
                    forceEditingModeDialog = False
                    section = Nothing
                    Select Case _mode
                        Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                            Dim dlg As New EditingModeDialog
                            If dlg.DoModal(Me, mode) = DialogResult.Cancel Then
                                Return
                            End If

                        Case EnumsAndHelp.KineticsAffinityMode.Affinity
                            mode = EnumsAndHelp.ModelEditingMode.Equation

                    End Select
                Case DialogResult.Cancel
                    Return
            End Select

            Dim dlg2 As New ModelEditingDialog

            ' Passes all existing names in upper case to the editor. The section is added to the
            ' user collection only when the editor returns OK.
            If (dlg2.DoModal(Me, _mode, mode, section, forceEditingModeDialog, GetAllModelNames()) = DialogResult.OK) Then
                _userDefinedModels.Add(section)
                UpdateGrid()
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelp()
        End Try
    End Sub

    ''' <summary>
    ''' The Edit button is enabled only for user-defined rows (see the SelectionChanged handler), so
    ''' the name lookup is expected to find a section.
    ''' </summary>
    Private Sub _editButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editButton.Click
        Try
            Dim row As Integer = GetSelectedGridRow()

            Dim dlg As New ModelEditingDialog

            Dim selectedModelName As String = _grid.Item(row, _COL_NAME).Text
            Dim section As XmlSection = GetUserDefinedModelSection(selectedModelName)
            ' The index is taken before the editor runs, because the edit may change the name used
            ' for lookups.
            Dim index As Integer = _userDefinedModels.IndexOf(section)

            Dim mode As EnumsAndHelp.ModelEditingMode = _
                CType([Enum].Parse(GetType(EnumsAndHelp.ModelEditingMode), section.GetAttribute("EditMode").Value), EnumsAndHelp.ModelEditingMode)

            If (dlg.DoModal(Me, _mode, mode, section, False, GetAllModelNames()) = DialogResult.OK) Then
                ' Removing and re-adding moves the edited model to the end of the user collection,
                ' so it shows up as the last row after the rebuild.
                _userDefinedModels.RemoveAt(index)
                _userDefinedModels.Add(section)
                UpdateGrid()
                ' Updated here because the rebuilt grid does not refresh the description box by
                ' itself.
                _descriptionTextBox.Text = section.GetString("Description")
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelp()
        End Try
    End Sub

    Private Sub _removeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeButton.Click
        Try
            Dim row As Integer = GetSelectedGridRow()
            Dim selectedModelName As String = _grid.Item(row, _COL_NAME).Text

            If (Evaluation.Shared.Util.EvalMessageBox("Do you want to remove '" & selectedModelName & "' from the model database?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then
                Return
            End If

            Dim section As XmlSection = GetUserDefinedModelSection(selectedModelName)

            ' Selections are cleared before the row disappears, so no selection points past the
            ' new row count.
            _gridWrapper.ClearSelections()
            _userDefinedModels.Remove(section)
            UpdateGrid()
            ' Keeps the cursor at the same position, limited to the new last row. For example,
            ' removing row 5 of 5 moves it to row min(5, 4) = 4.
            _grid.CurrentCell.MoveTo(System.Math.Min(row, _grid.RowCount), 0)

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelp()
        End Try
    End Sub

    Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult on a modal form closes it. Nothing is saved here; the user
            ' collection already holds every change.
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the top row of the new range is used, which matches the one-row selection mode. Buttons
    ''' and description follow the row's hidden tag: predefined rows cannot be edited or removed.
    ''' </summary>
    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
        Try
            If (e.Range.IsEmpty) Then
                Return
            End If

            Dim row As Integer = e.Range.Top
            Dim selectedModelName As String = _grid(row, _COL_NAME).Text

            If (_grid(row, _COL_HIDDEN).Text = _PRE_DEFINED) Then
                _editButton.Enabled = False
                _removeButton.Enabled = False
                Dim item As ModelCreatorItem = GetPreDefinedModelCreator(selectedModelName)
                _descriptionTextBox.Text = item.ModelDescription
            Else
                _editButton.Enabled = True
                _removeButton.Enabled = True
                Dim section As XmlSection = GetUserDefinedModelSection(selectedModelName)
                _descriptionTextBox.Text = section.GetString("Description")
            End If

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' After each cell is drawn, the current cell is painted over with the grid's alpha-blend
    ''' selection colour, so it stays highlighted.
    ''' </summary>
    Private Sub _grid_CellDrawn(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _grid.CellDrawn
        Dim curCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell = _grid.CurrentCell

        Try
            If (e.ColIndex = curCell.ColIndex AndAlso e.RowIndex = curCell.RowIndex) Then

                Using brush As New SolidBrush(_grid.AlphaBlendSelectionColor)
                    e.Graphics.FillRectangle(brush, e.Bounds)
                End Using

            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the top row of the first selection range. It returns 0 when there is no selection,
    ''' because the loop never runs.
    ''' </summary>
    Private Function GetSelectedGridRow() As Integer
        Dim row As Integer

        For Each rowInfo As Syncfusion.Windows.Forms.Grid.GridRangeInfo In _grid.Selections
            row = rowInfo.Top
            Exit For
        Next

        Return row
    End Function

    ''' <summary>
    ''' Returns the first model whose display name matches, regardless of mode, or Nothing if none
    ''' matches.
    ''' </summary>
    Private Function GetPreDefinedModelCreator(ByVal displayName As String) As ModelCreatorItem
        Dim preDef As ModelCreatorItem
        For Each preDef In _preDefinedModels
            If preDef.DisplayName = displayName Then
                Return preDef
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Both name and type must match, so models of another mode with the same name are never
    ''' returned. It returns Nothing when nothing matches.
    ''' </summary>
    Private Function GetUserDefinedModelSection(ByVal modelName As String) As XmlSection
        Dim modelType As String = _mode.ToString()
        Dim kaSection As XmlSection
        For Each kaSection In _userDefinedModels
            If (kaSection.GetAttribute("Name").Value = modelName AndAlso _
                    kaSection.GetAttribute("Type").Value = modelType) Then
                Return kaSection
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Contains the upper-cased names of all predefined models of every mode, plus the user-defined
    ''' models of the current mode only.
    ''' </summary>
    Private Function GetAllModelNames() As Specialized.StringCollection
        Dim toReturn As New Specialized.StringCollection()

        Dim preDef As ModelCreatorItem
        For Each preDef In _preDefinedModels
            toReturn.Add(preDef.DisplayName.ToUpper())
        Next

        Dim modelType As String = _mode.ToString()
        Dim kaSection As XmlSection

        For Each kaSection In _userDefinedModels
            If (kaSection.GetAttribute("Type").Value = modelType) Then
                toReturn.Add(kaSection.GetAttribute("Name").Value.ToUpper())
            End If
        Next

        Return toReturn
    End Function

    Private Sub _exportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _exportButton.Click
        Try
            ' The in-memory collection is written to file before the dialog opens. The False
            ' argument marks the dialog as export.
            _userDefinedModels.SaveToFile()
            Dim dlg As New ImportExportDialog
            dlg.DoModal(Me, False, _mode)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelp()
        End Try
    End Sub

    Private Sub _importButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _importButton.Click
        Try
            ' Saved first so that pending edits are on file. After an OK import, the collection is
            ' reloaded from file and the grid is rebuilt to match.
            _userDefinedModels.SaveToFile()
            Dim dlg As New ImportExportDialog
            Dim result As DialogResult = dlg.DoModal(Me, True, _mode)
            If result = DialogResult.OK Then
                _userDefinedModels.OpenFromFile()
                UpdateGrid()
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelp()
        End Try
    End Sub

    ''' <summary>
    ''' Same topics as ShowHelp, but passes True as the third argument to ShowHelpTopic.
    ''' </summary>
    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            Select Case _mode
                Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                    KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationKinetics, True)
                Case EnumsAndHelp.KineticsAffinityMode.Affinity
                    KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationAffinity, True)
            End Select
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
