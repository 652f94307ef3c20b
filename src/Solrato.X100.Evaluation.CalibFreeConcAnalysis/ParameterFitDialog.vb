' Shows a modal grid for editing the fit mode and start-value expression of each fittable
' parameter in a template, and writes the edits back only when the user confirms with OK. DoModal
' stores the model name and both templates, then InitGrid builds a title row and a column header
' row, and UpdateGrid adds one data row per parameter that has at least one fit option. Each name
' cell's Tag holds its parameter object. The grid event handlers use that Tag to reset the start
' value when the fit changes, or to restore both values from the matching default parameter. The
' OK button runs Verify on every start value before the dialog closes.
Imports Solrato.Math
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid

Friend Class ParameterFitDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    Private _modelName As String
    ''' <summary>
    ''' Template being edited; its items are reached through the name-cell Tags and changed in place
    ''' on OK.
    ''' </summary>
    Private _parametersTemplate As CalibFreeConcAnalysis.TemplateParameterListItem
    ''' <summary>
    ''' Reference template searched by parameter name when a Default button is clicked.
    ''' </summary>
    Private _parametersTemplateDefault As CalibFreeConcAnalysis.TemplateParameterListItem
    Private _gridWrapper As GridWrapper
    ''' <summary>
    ''' One-based column indexes; row 1 is the model title, row 2 the column headers, and data rows
    ''' start at row 3.
    ''' </summary>
    Private Const _COL_NAME As Integer = 1
    Private Const _COL_FIT As Integer = 2
    Private Const _COL_INIT_VAL As Integer = 3
    Private Const _COL_DEFAULT_BUTTON As Integer = 4

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The fields must be set before InitGrid and UpdateGrid run, because those read the model name
    ''' and the template.
    ''' </summary>
    Friend Sub DoModal(ByVal parent As System.Windows.Forms.Form, ByVal modelName As String, ByVal parametersTemplate As CalibFreeConcAnalysis.TemplateParameterListItem, ByVal parametersTemplateDefault As CalibFreeConcAnalysis.TemplateParameterListItem)
        _modelName = modelName
        _parametersTemplate = parametersTemplate
        _parametersTemplateDefault = parametersTemplateDefault

        Me.Text = "Parameter Settings"
        Me.StartPosition = FormStartPosition.CenterParent

        InitGrid()
        UpdateGrid()

        If Me.ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            ' RowCount is the last row index, so the loop covers every data row; with two fittable
            ' parameters RowCount is 4 and rows 3 and 4 are written back.
            For rowIndex = 3 To _grid.RowCount
                Dim parameter = CType(_grid(rowIndex, _COL_NAME).Tag, TemplateParameterItem)
                ' Converts the displayed fit text back to the enum value, the reverse of the
                ' FitToString calls used to fill the cell.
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

        _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        _gridWrapper.ColumnsResizePreventZeroSizeColumns = True
        _grid.SelectCellsMouseButtonsMask = MouseButtons.Left
        _grid.HScroll = False
        _grid.VerticalThumbTrack = True
        _grid.ActivateCurrentCellBehavior = GridCellActivateAction.SetCurrent

        _gridWrapper.DisableDragNDrop()
        _grid.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.Table Or GridSelectionFlags.Cell Or GridSelectionFlags.Multiple Or GridSelectionFlags.Shift Or GridSelectionFlags.Keyboard Or GridSelectionFlags.AlphaBlend
        ' Only the two header rows exist at this point; UpdateGrid grows the row count once it
        ' knows how many parameters qualify.
        _grid.RowCount = 2
        _grid.ColCount = 4

        ' Merges row 1 across all four columns into one cell showing the model name.
        _gridWrapper.SetCoveredCell(1, 1, 1, 4, _modelName)
        _grid.RowStyles(2).Font.Bold = True

        _grid.ColWidths(_COL_NAME) = 80
        _grid.Item(2, _COL_NAME).Text = My.Resources.HEADER_COL_PARAMETER_NAME
        _grid.ColWidths(_COL_FIT) = 80
        _grid.Item(2, _COL_FIT).Text = My.Resources.HEADER_COL_PARAMETER_FIT
        _grid.ColWidths(_COL_INIT_VAL) = 100
        _grid.Item(2, _COL_INIT_VAL).Text = My.Resources.HEADER_COL_PARAMETER_INITIAL_VALUE
        _grid.ColWidths(_COL_DEFAULT_BUTTON) = 50

        ' Makes the header captions read-only while the data rows below stay editable.
        _grid.RowStyles(2).ReadOnly = True

        _gridWrapper.EndUpdate(False)

    End Sub

    Private Sub UpdateGrid()
        _gridWrapper.BeginUpdate()

        Dim parametersCount = 0
        ' Counts first so RowCount can be set before filling. Counting and filling use the same
        ' FitOptions test, so the rows filled match the rows allocated.
        For Each parameter As TemplateParameterItem In _parametersTemplate
            If parameter.FitOptions.Count > 0 Then
                parametersCount = parametersCount + 1
            End If
        Next

        _grid.RowCount = 2 + parametersCount
        With _grid
            Dim rowIndex = 3 'starts with 3rd row
            For Each parameter As TemplateParameterItem In _parametersTemplate
                If parameter.FitOptions.Count > 0 Then
                    .Item(rowIndex, _COL_NAME).Text = parameter.Name
                    ' This Tag is the only link from a row back to its parameter; DoModal, the
                    ' fit-change handler and the Default button all read it.
                    .Item(rowIndex, _COL_NAME).Tag = parameter
                    .Item(rowIndex, _COL_NAME).ReadOnly = True
                    ' A single fit option has no alternative, so it is shown as read-only text.
                    ' Several options become a combo box, and its exclusive choice list allows
                    ' only the listed fits.
                    If parameter.FitOptions.Count = 1 Then
                        .Item(rowIndex, _COL_FIT).Text = parameter.FitAsString
                        .Item(rowIndex, _COL_FIT).ReadOnly = True
                    Else
                        Dim cboList As New System.Collections.Specialized.StringCollection
                        For Each fit As ParameterFit In parameter.FitOptions.GetFitOptions()
                            cboList.Add(ParameterFitTranslation.FitToString(fit))
                        Next
                        .Item(rowIndex, _COL_FIT).CellType = "ComboBox"
                        .Item(rowIndex, _COL_FIT).ChoiceList = cboList
                        .Item(rowIndex, _COL_FIT).ExclusiveChoiceList = True
                        .Item(rowIndex, _COL_FIT).Text = ParameterFitTranslation.FitToString(parameter.Fit)
                    End If
                    _grid.Item(rowIndex, _COL_INIT_VAL).Text = parameter.StartValueExpression
                    .Item(rowIndex, _COL_DEFAULT_BUTTON).CellType = "PushButton"
                    .Item(rowIndex, _COL_DEFAULT_BUTTON).Description = "Default"
                    .Item(rowIndex, _COL_DEFAULT_BUTTON).CellAppearance = GridCellAppearance.Raised
                    rowIndex = rowIndex + 1
                End If
            Next
        End With

        _gridWrapper.EndUpdate(True)
    End Sub

    Private Function Verify() As Boolean
        ' Stops at the first start value that fails the syntax check. It shows the message, puts
        ' the cursor in that cell with its text selected and editing started, and returns False so
        ' the dialog stays open.
        For rowIndex = 3 To _grid.RowCount
            If Not CurveMathUtil.CurveCalcCharSyntaxCheck(_grid(rowIndex, _COL_INIT_VAL).Text) Then
                Dim msg As String = My.Resources.MESSAGE_INVALID_INIT_VALUE
                [Shared].Util.EvalMessageBox(msg, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                With _grid
                    .Focus()
                    .CurrentCell.MoveTo(rowIndex, _COL_INIT_VAL)
                    CType(.CurrentCell.Renderer.Control, TextBoxBase).SelectAll()
                    .CurrentCell.BeginEdit()
                    Return False
                End With
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Linear search by exact name; returns Nothing when no default parameter has that name.
    ''' </summary>
    Private Function getDefaultParameter(ByVal parameterName As String) As TemplateParameterItem
        For Each parameterDefault As TemplateParameterItem In _parametersTemplateDefault
            If parameterDefault.Name = parameterName Then
                Return parameterDefault
            End If
        Next
        Return Nothing
    End Function

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub


    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' Setting DialogResult is what closes the modal form, so returning here keeps it open
            ' for correction.
            If Not Verify() Then
                Return
            End If

            ' Makes ShowDialog in DoModal return OK, which triggers the write-back loop.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub


    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            CalibrationFreeConc.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Parameters, True)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Try
            ' Commits a combo-box choice as soon as it changes, which raises
            ' CurrentCellAcceptedChanges and updates the start value right away.
            If Me._grid.CurrentCellRenderer.GetType().Name = "GridComboBoxCellRenderer" Then
                Me._grid.CurrentCell.ConfirmChanges()
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellAcceptedChanges(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _grid.CurrentCellAcceptedChanges
        Try
            Dim rowIndex As Integer = _grid.CurrentCell.RowIndex
            ' Only fit changes are handled. Choosing a fit replaces any start value the user typed
            ' with that fit's initial value from the parameter's own options.
            If _grid.CurrentCell.ColIndex = _COL_FIT Then 'The fit has changed -> set the default initial value
                Dim parameter = CType(_grid(rowIndex, _COL_NAME).Tag, TemplateParameterItem)
                Dim fit = ParameterFitTranslation.StringToFit(_grid(rowIndex, _COL_FIT).Text)
                Me._grid(rowIndex, _COL_INIT_VAL).Text = parameter.FitOptions.GetInitVal(fit)
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub _grid_CellButtonClicked(ByVal sender As Object, ByVal e As GridCellButtonClickedEventArgs) Handles _grid.CellButtonClicked
        Try
            Dim rowIndex As Integer = e.RowIndex
            Dim colIndex As Integer = e.ColIndex
            Me._grid.CurrentCell.MoveTo(rowIndex, colIndex)
            If e.ColIndex = _COL_DEFAULT_BUTTON Then
                Dim parameter = CType(_grid(rowIndex, _COL_NAME).Tag, TemplateParameterItem)
                Dim parameterDefault = getDefaultParameter(parameter.Name)
                ' The first fit option of the default parameter is taken as the default fit. The
                ' start value also comes from the default parameter's options, not from the edited
                ' one's.
                Dim fit As ParameterFit = parameterDefault.FitOptions.GetFitOption(0)
                Me._grid(rowIndex, _COL_FIT).Text = ParameterFitTranslation.FitToString(fit)
                Me._grid(rowIndex, _COL_INIT_VAL).Text = parameterDefault.FitOptions.GetInitVal(fit)
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub

    Private Sub ParameterFitDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                ' Escape closes through the base form; the template is changed only when
                ' ShowDialog returns OK.
                CloseDialog()
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(ParentForm, ex)
        End Try
    End Sub


End Class
