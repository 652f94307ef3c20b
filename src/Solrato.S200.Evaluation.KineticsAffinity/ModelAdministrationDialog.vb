' Lets the user browse the built-in and user-defined math models for one mode (Kinetics or
' Affinity) in a grid, and add, edit, remove, import or export the user-defined ones. DoModal
' stores the mode and both model collections, builds the form and grid, and fills it through
' UpdateGrid. Every button handler finds the chosen row, looks the model up by its displayed name,
' changes the shared user-defined collection, and then calls UpdateGrid again to rebuild all rows.
' The caller passes the user-defined collection in and gets it back changed in place. The
' selection handler sets the buttons and the description for the chosen row.
Imports Solrato.Math.ExpressionEvaluator
Imports Solrato.Math
Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation.[Shared]

Partial Friend Class ModelAdministrationDialog

#Region " Member Variables "
    ''' <summary>
    ''' The current mode; its ToString text (e.g. "Kinetics") is matched against each user section's
    ''' Type attribute.
    ''' </summary>
    Dim _mode As EnumsAndHelp.KineticsAffinityMode
    Dim _preDefinedModels As ModelCreatorCollection
    ''' <summary>
    ''' The same collection object the caller passed to DoModal, so every Add, Remove and file
    ''' reload here changes what the caller holds.
    ''' </summary>
    Dim _userDefinedModels As UserDefinedModels
    ''' <summary>
    ''' Created in InitGrid, so UpdateGrid and the selection calls in DoModal must come after
    ''' InitGrid.
    ''' </summary>
    Dim _gridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper

    ''' <summary>
    ''' In practice this hidden cell holds only the _PRE_DEFINED or _USER_DEFINED marker, which the
    ''' handlers branch on.
    ''' </summary>
    Const _COL_HIDDEN As Integer = 1 'the column with the name and mode type
    ''' <summary>
    ''' Image column: index 0 is the red dot given to built-in models, and index 1 is the read-only
    ''' image given to expression-evaluator user models.
    ''' </summary>
    Const _COL_RED_DOT As Integer = 2
    Const _COL_NAME As Integer = 3
    Const _PRE_DEFINED As String = "PreDefined"
    Const _USER_DEFINED As String = "UserDefined"
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region "Public Methods"


    ''' <summary>
    ''' Shows the administrator dialog
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="mode">Kinetics or Affinity</param>
    ''' <param name="preDefinedModels">The pre-defined models</param>
    ''' <param name="userDefined">The user defined models. They might change when the administrator dialog is closed</param>
    ''' <remarks></remarks>
    Friend Overloads Sub DoModal(ByVal parent As Form, _
        ByVal icon As Icon, _
        ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
        ByVal preDefinedModels As ModelCreatorCollection, _
        ByRef userDefined As UserDefinedModels)

        ' The fields must be set before InitForm and UpdateGrid, which read them.
        _mode = mode
        _preDefinedModels = preDefinedModels
        _userDefinedModels = userDefined
        Me.Icon = icon

        InitForm()
        InitGrid()
        UpdateGrid()
        ' Selecting row 1 raises SelectionChanged, which sets the buttons and description text
        ' before the dialog appears.
        _gridWrapper.ClearSelections()
        _gridWrapper.SelectRow(1)

        ShowDialog(parent)

    End Sub

    Private Sub ShowHelp()
        Select Case _mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationKinetics)
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationAffinity)
        End Select

    End Sub

#End Region

#Region " Init "

    Private Sub InitForm()
        ' For example, Kinetics mode gives the title "Kinetics Models".
        Me.Text = _mode.ToString & " Models"
        Me.StartPosition = FormStartPosition.CenterParent

        _noSingleCycleTextBox.Text = "The model does not support single-cycle kinetics."
    End Sub

    ''' <summary>
    ''' Rebuilds every row from both collections: built-in models of the current mode first, then
    ''' user sections whose Type matches, each in collection order.
    ''' </summary>
    Private Sub UpdateGrid()
        Dim s As String = _mode.ToString
        With _grid
            _gridWrapper.BeginUpdate()
            .ReadOnly = False
            If .RowCount > 0 Then
                ' Clears the old rows before the row count changes, so no stale text or image
                ' stays in a reused row.
                .ClearCells(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(1, 0, .RowCount, .ColCount), True)
            End If

            ' The first pass only counts rows so RowCount is set before any cell is written. For
            ' example, 3 built-in Kinetics models plus 2 user sections typed "Kinetics" give
            ' RowCount 5: rows 1–3 built-in, rows 4–5 user-defined.
            Dim n As Integer = 0
            For Each predef As ModelCreatorItem In _preDefinedModels
                If predef.ModelType = _mode Then
                    n += 1
                End If
            Next
            For Each sec As XmlSection In _userDefinedModels
                If s = sec.GetAttribute("Type").Value Then
                    n += 1
                End If
            Next
            .RowCount = n

            Dim row As Integer = 1
            For Each predef As ModelCreatorItem In _preDefinedModels

                If predef.ModelType = _mode Then
                    .Item(row, _COL_HIDDEN).Text = _PRE_DEFINED
                    .Item(row, _COL_NAME).Text = predef.DisplayName
                    .Item(row, _COL_RED_DOT).ImageIndex = 0
                    row += 1
                End If
            Next

            For Each sec As XmlSection In _userDefinedModels
                If s = sec.GetAttribute("Type").Value Then
                    .Item(row, _COL_HIDDEN).Text = _USER_DEFINED
                    .Item(row, _COL_NAME).Text = sec.GetAttribute("Name").Value
                    Dim expEv As String
                    ' Older sections store the model type under FormulaType, and newer ones under
                    ' ExpressionType, so whichever key is present is read.
                    If sec.ContainsSetting("ExpressionType") Then expEv = "ExpressionType" Else expEv = "FormulaType"
                    Dim t As MathModelType = ModelBase.StringToModelType(sec.GetString(expEv))
                    ' Only expression-evaluator models get an image; other user models leave the
                    ' image cell empty. SelectionChanged uses index 1 to switch to view-only
                    ' behaviour.
                    If t = MathModelType.ExpressionEvaluatorModel Then .Item(row, _COL_RED_DOT).ImageIndex = 1
                    row += 1
                End If
            Next

            ' The grid stays read-only except while this method and InitGrid write cells.
            .ReadOnly = True
            _gridWrapper.EndUpdate(True)
        End With
    End Sub

    ''' <summary>
    ''' Sets up the grid once: loads the two bitmaps, builds the image column, applies appearance
    ''' and selection settings, and sets the column widths.
    ''' </summary>
    Private Sub InitGrid()
        'load the small images that is used as bullets (without a number)
        Dim stream As System.IO.Stream
        Dim formType As Type = Me.GetType
        'small red dot indicating that the instance has reference curves
        stream = formType.Assembly.GetManifestResourceStream(formType, "LittleRedDot.bmp")
        Dim _smallRedDot As New Bitmap(stream)
        'the 'circle-cross' dot used if was declared as not acceptable
        stream = formType.Assembly.GetManifestResourceStream(formType, "ReadOnlyModel.bmp")
        Dim _readOnlyModel As New Bitmap(stream)

        Dim redDotColumnStyle As Syncfusion.Windows.Forms.Grid.GridStyleInfo = _grid.ColStyles(_COL_RED_DOT)
        Dim images As New ImageList
        ' The order of these two Adds fixes the image indexes: 0 is the red dot and 1 is the
        ' read-only image.
        images.Images.Add(_smallRedDot)
        images.Images.Add(_readOnlyModel)
        redDotColumnStyle.ImageList = images
        redDotColumnStyle.CellType = "Image"
        redDotColumnStyle.ImageSizeMode = Syncfusion.Windows.Forms.Grid.GridImageSizeMode.Stretch

        _gridWrapper = New X100.SharedModules.Grid.GridWrapper(_grid, Nothing)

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
            .ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.AlwaysVisible
            _gridWrapper.DisableDragNDrop()
            .AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Table Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Cell Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Multiple Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Shift Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Keyboard Or _
                Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
            .ListBoxSelectionMode = SelectionMode.One

            .ColCount = 3
            ' Column 1 holds the built-in/user marker and is never shown.
            .HideCols(1) = True

            .ColWidths(_COL_RED_DOT) = 20
            ' The name column fills the rest of the width. For example, a 300-pixel grid, with
            ' columns 1–2 totalling 20 and a 17-pixel scroll bar, gives 300 − 20 − 2 − 17 = 261.
            .ColWidths(_COL_NAME) = .GridBounds.Width - .ColWidths.GetTotal(1, .ColCount - 1) - 2 - SystemInformation.VerticalScrollBarWidth
            .ReadOnly = True
            _gridWrapper.EndUpdate(False)
        End With
    End Sub

#End Region


#Region " Control Events "

    ''' <summary>
    ''' Creates a user model, either from the selected row as a template or from scratch, through
    ''' ModelEditingDialog; on OK the template section is added and the grid rebuilt.
    ''' </summary>
    Private Sub _newButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newButton.Click
        Try
            Dim template As XmlSection = Nothing
            Dim row As Integer = GetSelectedGridRow()
            Dim modelName As String = _grid(row, _COL_NAME).Text

            ' Yes copies the selected model, No starts empty, and Cancel does nothing.
            Dim dr As DialogResult = Util.EvalMessageBox("Do you want to use '" & modelName & "' as template?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Dim useTemplate As Boolean
            Dim editMode As EnumsAndHelp.ModelEditingMode
            Select Case dr
                Case System.Windows.Forms.DialogResult.Yes
                    useTemplate = True
                    Select Case _grid(row, _COL_HIDDEN).Text
                        Case _PRE_DEFINED
                            template = GetPreDefinedModelCreator(modelName).GetModelDefinition
                        Case _USER_DEFINED
                            template = GetUserDefinedModelSection(modelName)
                    End Select
                    ' The template's EditMode attribute must hold a ModelEditingMode member name,
                    ' or Enum.Parse throws and the exception dialog is shown.
                    editMode = CType([Enum].Parse(GetType(EnumsAndHelp.ModelEditingMode), template.GetAttribute("EditMode").Value), EnumsAndHelp.ModelEditingMode)
                Case System.Windows.Forms.DialogResult.No
                    useTemplate = False
                    template = Nothing
                    ' Only Kinetics asks the user for an editing mode; Affinity models always use
                    ' equation editing.
                    Select Case _mode
                        Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                            Dim dlg As New EditingModeDialog
                            dr = dlg.DoModal(Me, editMode)
                            If dr = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
                        Case EnumsAndHelp.KineticsAffinityMode.Affinity
                            editMode = EnumsAndHelp.ModelEditingMode.Equation
                    End Select
                Case System.Windows.Forms.DialogResult.Cancel
                    Exit Sub
            End Select

            Dim dlg2 As New ModelEditingDialog
            ' Passes the upper-cased names of every built-in model (any mode) and every user model
            ' of this mode.
            dr = dlg2.DoModal(Me, _mode, editMode, template, useTemplate, GetAllModelNames())

            If dr = System.Windows.Forms.DialogResult.OK Then
                _userDefinedModels.Add(template)
                UpdateGrid()
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only reachable for user-defined rows, because SelectionChanged disables the button for
    ''' built-in ones.
    ''' </summary>
    Private Sub _editButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editButton.Click
        Try
            Dim row As Integer = GetSelectedGridRow()
            Dim dlg As New ModelEditingDialog
            Dim modelName As String = _grid(row, _COL_NAME).Text

            Dim template As XmlSection = GetUserDefinedModelSection(modelName)
            ' The index is taken before editing so the old entry can be removed by position
            ' afterwards.
            Dim index As Integer = _userDefinedModels.IndexOf(template)
            Dim editMode As EnumsAndHelp.ModelEditingMode = CType([Enum].Parse(GetType(EnumsAndHelp.ModelEditingMode), template.GetAttribute("EditMode").Value), EnumsAndHelp.ModelEditingMode)
            Dim dr As DialogResult = dlg.DoModal(Me, _mode, editMode, template, False, GetAllModelNames())

            If dr = System.Windows.Forms.DialogResult.OK Then
                _userDefinedModels.RemoveAt(index)
                ' After editing, the section is appended again, so the model moves to the end of
                ' its mode's user rows.
                _userDefinedModels.Add(template)
                UpdateGrid()
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _removeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeButton.Click
        Try
            Dim row As Integer = GetSelectedGridRow()
            Dim modelName As String = _grid(row, _COL_NAME).Text
            Dim dr As DialogResult = _
                Util.EvalMessageBox("Do you want to remove '" & modelName & "' from the model database?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dr = System.Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            ' Remove is enabled only for user-defined rows, so the name is looked up among user
            ' sections of this mode.
            Dim template As XmlSection = GetUserDefinedModelSection(modelName)

            _gridWrapper.ClearSelections()
            _userDefinedModels.Remove(template)
            UpdateGrid()
            ' Keeps the cursor at the same row number, or on the last row if that row no longer
            ' exists. For example, removing row 5 of 5 moves it to row 4.
            _grid.CurrentCell.MoveTo(System.Math.Min(row, _grid.RowCount), 0)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Try
            ' Setting DialogResult on a form shown with ShowDialog closes it.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the buttons and description from the top row of the new selection; empty ranges are
    ''' ignored.
    ''' </summary>
    Private Sub _grid_SelectionChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridSelectionChangedEventArgs) Handles _grid.SelectionChanged
        Try
            If e.Range.IsEmpty Then
                Exit Sub
            End If
            _modelsPanel.SuspendLayout()
            _descriptionPanel.SuspendLayout()
            Dim row As Integer = e.Range.Top
            Dim modelName As String = _grid(row, _COL_NAME).Text


            ' Defaults are set first, then overridden below, so settings from the previous row
            ' never carry over.
            _newButton.Enabled = True
            _editButton.Text = "&Edit..."
            _noSingleCycleTextBox.Visible = False
            If _grid(row, _COL_HIDDEN).Text = _PRE_DEFINED Then
                _editButton.Enabled = False
                _removeButton.Enabled = False

                Dim predef As ModelCreatorItem = GetPreDefinedModelCreator(modelName)
                _descriptionTextBox.Text = predef.ModelDescription
            Else
                _editButton.Enabled = True
                _removeButton.Enabled = True
                ' Image index 1 marks an expression-evaluator model: New is disabled, Edit becomes
                ' View, and the single-cycle notice is shown.
                If _grid(row, _COL_RED_DOT).ImageIndex = 1 Then
                    _newButton.Enabled = False
                    _editButton.Text = "&View..."
                    _noSingleCycleTextBox.Visible = True
                End If

                Dim sec As XmlSection = GetUserDefinedModelSection(modelName)
                _descriptionTextBox.Text = sec.GetString("Description")
            End If
            _descriptionPanel.ResumeLayout()
            _modelsPanel.ResumeLayout()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _grid_CellDrawn(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) Handles _grid.CellDrawn
        Try
            'The strange thing happens is that the y-2 pixel of every selected row has a slightly different color than the other ones
            'This happens when ListSelectionMode = MultiSimple. When you select the first row, the color of the y-2 line is fine.
            'when you select the second row, the color of y-2 line for the first row turns to bold version of y-2 pixel, 
            'and when you select the third row, the color of the y-2 line of the *first* row turns back to original color, whereas the
            'y-2 line for the second row turn bold version of y-2 pixel. Selecting more rows only make the colors alternate.
            'What _must_ happen is that the selection color must be alpha-blended with the actual cell data color.
            'This is done in the original _Grid_.CellDrawn event. We make the code a bit simpler here by painting the whole
            'current cell with the selectionColor.alphablend()
            Dim curCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell = _grid.CurrentCell
            ' Only the current cell is overpainted; other cells keep the grid's normal drawing.
            If e.ColIndex = curCell.ColIndex AndAlso _
                e.RowIndex = curCell.RowIndex Then

                ' The brush is disposed after each paint, since this runs once per drawn cell.
                Using brush As New SolidBrush(_grid.AlphaBlendSelectionColor)
                    e.Graphics.FillRectangle(brush, e.Bounds)
                End Using
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


#End Region

#Region "Support Methods"

    ''' <summary>
    ''' Returns the top row of the first selection range, or 0 when nothing is selected.
    ''' </summary>
    Private Function GetSelectedGridRow() As Integer
        Dim row As Integer
        For Each a As Syncfusion.Windows.Forms.Grid.GridRangeInfo In _grid.Selections
            row = a.Top
            Exit For
        Next
        Return row
    End Function

    ''' <summary>
    ''' Matches on DisplayName across all built-in models whatever their mode; returns Nothing if no
    ''' name matches.
    ''' </summary>
    Private Function GetPreDefinedModelCreator(ByVal displayName As String) As ModelCreatorItem
        For Each item As ModelCreatorItem In _preDefinedModels
            If item.DisplayName = displayName Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Needs both the name and the current mode's Type to match, so a user model with the same name
    ''' in the other mode is not returned.
    ''' </summary>
    Private Function GetUserDefinedModelSection(ByVal modelName As String) As XmlSection
        Dim s As String = _mode.ToString
        For Each udSection As XmlSection In _userDefinedModels
            If udSection.GetAttribute("Name").Value = modelName AndAlso _
                udSection.GetAttribute("Type").Value = s Then
                Return udSection
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Names are upper-cased so later name comparisons ignore case. Built-in names come from every
    ''' mode, and user names from this mode only.
    ''' </summary>
    Private Function GetAllModelNames() As Specialized.StringCollection
        Dim modelNames As New Specialized.StringCollection
        For Each predef As ModelCreatorItem In _preDefinedModels
            modelNames.Add(predef.DisplayName.ToUpper)
        Next
        Dim s As String = _mode.ToString
        For Each sec As XmlSection In _userDefinedModels
            If sec.GetAttribute("Type").Value = s Then
                modelNames.Add(sec.GetAttribute("Name").Value.ToUpper)
            End If
        Next

        Return modelNames
    End Function

#End Region


    Private Sub _exportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _exportButton.Click
        Try
            ' The user models are written to file before ImportExportDialog opens.
            _userDefinedModels.SaveToFile()
            Dim dlg As New ImportExportDialog
            dlg.DoModal(Me, False, _mode)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _importButton_Click(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) Handles _importButton.Click
        Try
            _userDefinedModels.SaveToFile()
            Dim dlg As New ImportExportDialog
            Dim result As DialogResult = dlg.DoModal(Me, True, _mode)
            If result = DialogResult.OK Then
                ' After a successful import the collection is reread from file and the grid is
                ' rebuilt to show the imported models.
                _userDefinedModels.OpenFromFile()
                UpdateGrid()
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' Modes other than Kinetics and Affinity open no help topic.
            Select Case _mode
                Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                    ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationKinetics)
                Case EnumsAndHelp.KineticsAffinityMode.Affinity
                    ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelAdministrationAffinity)
            End Select

        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
