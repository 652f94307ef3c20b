Imports Solrato.Math
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid

''' <summary>
''' Fit mode and start value of each parameter of a predefined model that has fit options (the
''' Parameters button of the fit step). Row 1 holds the model name, row 2 the headers, and from
''' row 3 there is one row per parameter. OK writes the choices into the model's template.
''' </summary>
Friend Class ParameterFitDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' Set by DoModal before the grid is built; InitGrid shows it in the title cell that spans all
    ''' three columns.
    ''' </summary>
    Private _modelName As String
    ''' <summary>
    ''' The template whose items are edited in place. UpdateGrid stores each shown item in the Tag
    ''' of its name cell, so DoModal and the accept handler can get the item back by row.
    ''' </summary>
    Private _parametersTemplate As TemplateParameterListItem
    Private _gridWrapper As GridWrapper
    ''' <summary>
    ''' Column indices start at 1 because InitGrid hides the grid's default header column and row.
    ''' </summary>
    Private Const _COL_NAME As Integer = 1
    Private Const _COL_FIT As Integer = 2
    Private Const _COL_INIT_VAL As Integer = 3

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The call order matters. InitGrid creates _gridWrapper, which UpdateGrid needs, and it lays
    ''' out the two fixed rows before UpdateGrid appends rows from row 3. The template changes only
    ''' when ShowDialog returns OK; any other result leaves it untouched.
    ''' </summary>
    Friend Sub DoModal(ByVal parent As System.Windows.Forms.Form, ByVal modelName As String, ByVal parametersTemplate As TemplateParameterListItem)
        _modelName = modelName
        _parametersTemplate = parametersTemplate

        Me.Text = "Parameter Settings"
        Me.Icon = parent.Icon
        Me.StartPosition = FormStartPosition.CenterParent

        InitGrid()
        UpdateGrid()

        If Me.ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            ' Rows 1 and 2 are the title and the headers. If no parameter has fit options,
            ' RowCount stays 2 and this loop writes nothing.
            For rowIndex As Integer = 3 To _grid.RowCount
                Dim parameter As TemplateParameterItem = CType(_grid(rowIndex, _COL_NAME).Tag, TemplateParameterItem)
                ' The combo entries come from FitToString, so StringToFit turns the chosen text
                ' back into the fit value.
                parameter.Fit = ParameterFitTranslation.StringToFit(_grid(rowIndex, _COL_FIT).Text)
                parameter.StartValueExpression = _grid(rowIndex, _COL_INIT_VAL).Text
            Next
        End If
    End Sub

    Private Sub InitGrid()
        _gridWrapper = New GridWrapper(_grid, Nothing)
        _gridWrapper.BeginUpdate()

        _grid.ReadOnly = False
        _gridWrapper.ClearCellsInGrid(False)
        _gridWrapper.RemoveYellowishColorToneInHeaders()
        _gridWrapper.SetBackgroundColor(Color.White)
        _grid.BorderStyle = BorderStyle.FixedSingle
        _gridWrapper.HideDefaultHeaderColumn(True)
        _gridWrapper.HideDefaultHeaderRow(True)
        _grid.CommandStack.Enabled = False
        _grid.HScroll = False
        _grid.ActivateCurrentCellBehavior = GridCellActivateAction.SetCurrent
        _gridWrapper.DisableDragNDrop()

        ' Only the title row and the header row exist here; UpdateGrid raises RowCount for each
        ' parameter row.
        _grid.RowCount = 2
        _grid.ColCount = 3
        _gridWrapper.SetCoveredCell(1, 1, 1, 3, _modelName)
        _grid.RowStyles(2).Font.Bold = True
        _grid.ColWidths(_COL_NAME) = 80
        _grid.Item(2, _COL_NAME).Text = "Parameter"
        _grid.ColWidths(_COL_FIT) = 80
        _grid.Item(2, _COL_FIT).Text = "Fit"
        _grid.ColWidths(_COL_INIT_VAL) = 100
        _grid.Item(2, _COL_INIT_VAL).Text = "Initial value"
        ' The header row cannot be edited. The loops in DoModal and Verify start below it.
        _grid.RowStyles(2).ReadOnly = True

        _gridWrapper.EndUpdate(False)
    End Sub

    Private Sub UpdateGrid()
        _gridWrapper.BeginUpdate()
        ' rowIndex advances only for parameters that get a row, so rows stay contiguous. RowCount
        ' is raised to each new row before its cells are written. Example: parameters with 0, 1
        ' and 3 fit options give no row, a read-only row 3, and a row 4 with a three-choice combo.
        Dim rowIndex As Integer = 3
        For Each parameter As TemplateParameterItem In _parametersTemplate
            ' Parameters without fit options get no row, so DoModal never writes to them.
            If parameter.FitOptions.Count > 0 Then
                _grid.RowCount = rowIndex
                With _grid
                    .Item(rowIndex, _COL_NAME).Text = parameter.Name
                    .Item(rowIndex, _COL_NAME).Tag = parameter
                    .Item(rowIndex, _COL_NAME).ReadOnly = True
                    ' A single option leaves no choice: the fit is shown as read-only text.
                    If parameter.FitOptions.Count = 1 Then
                        .Item(rowIndex, _COL_FIT).Text = parameter.FitAsString
                        .Item(rowIndex, _COL_FIT).ReadOnly = True
                    Else
                        Dim cboList As New Specialized.StringCollection
                        For Each fit As ParameterFit In parameter.FitOptions.GetFitOptions()
                            cboList.Add(ParameterFitTranslation.FitToString(fit))
                        Next
                        .Item(rowIndex, _COL_FIT).CellType = "ComboBox"
                        .Item(rowIndex, _COL_FIT).ChoiceList = cboList
                        ' An exclusive list keeps the cell text to one of the translated names.
                        ' StringToFit in DoModal and in the accept handler therefore only sees
                        ' those names for combo rows.
                        .Item(rowIndex, _COL_FIT).ExclusiveChoiceList = True
                        .Item(rowIndex, _COL_FIT).Text = ParameterFitTranslation.FitToString(parameter.Fit)
                    End If
                    ' The start value is shown as its expression text, and Verify checks its
                    ' syntax when OK is pressed.
                    .Item(rowIndex, _COL_INIT_VAL).Text = parameter.StartValueExpression
                End With
                rowIndex += 1
            End If
        Next
        _gridWrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Stops at the first start value that fails the syntax check and puts that cell into edit.
    ''' </summary>
    Private Function Verify() As Boolean
        ' Uses the same row range as DoModal, so every start value that will be written back is
        ' checked first.
        For rowIndex As Integer = 3 To _grid.RowCount
            If Not CurveMathUtil.CurveCalcCharSyntaxCheck(_grid(rowIndex, _COL_INIT_VAL).Text) Then
                [Shared].Util.EvalMessageBox("Invalid initial value.", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                _grid.Focus()
                _grid.CurrentCell.MoveTo(rowIndex, _COL_INIT_VAL)
                _grid.CurrentCell.BeginEdit()
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' If Verify fails, DialogResult stays unset and the dialog stays open for correction. Setting
    ''' it to OK closes the dialog and lets DoModal write the rows back.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Not Verify() Then Return
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' Errors are shown to the user rather than raised, and the dialog stays open.
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ParameterSettingsPreDefined, True)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Try
            ' A combo choice is confirmed at once, so the start value below follows it.
            If Me._grid.CurrentCellRenderer.GetType().Name = "GridComboBoxCellRenderer" Then
                Me._grid.CurrentCell.ConfirmChanges()
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellAcceptedChanges(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _grid.CurrentCellAcceptedChanges
        Try
            ' Another fit takes that fit's start value.
            If _grid.CurrentCell.ColIndex = _COL_FIT Then
                Dim rowIndex As Integer = _grid.CurrentCell.RowIndex
                Dim parameter As TemplateParameterItem = CType(_grid(rowIndex, _COL_NAME).Tag, TemplateParameterItem)
                Dim fit As ParameterFit = ParameterFitTranslation.StringToFit(_grid(rowIndex, _COL_FIT).Text)
                ' This replaces whatever start value was in that row with the value the fit
                ' options give for the newly chosen fit.
                _grid(rowIndex, _COL_INIT_VAL).Text = parameter.FitOptions.GetInitVal(fit)
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
