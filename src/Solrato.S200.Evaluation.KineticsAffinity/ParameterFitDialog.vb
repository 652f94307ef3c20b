' A modal dialog for editing the fit mode and initial value expression of each visible parameter
' in a model's parameter template. DoModal copies what it needs from the model into fields.
' InitGrid then builds a title row and a heading row, and UpdateGrid adds one row per visible
' parameter from row 3 on, keeping the parameter item in the name cell's Tag. Grid events keep the
' initial value in step with fit changes and the Default button. The OK button runs Verify, and
' DoModal writes the grid back into the template items only when the dialog returns OK.
Option Explicit On
Option Strict On

Imports System.Collections.Generic
Imports Solrato.X100.SharedModules.Grid
Imports Solrato.Math
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms
Imports Solrato.S200.Evaluation.[Shared]

Friend Class ParameterFitDialog
    Inherits CloseableBaseForm

    Private _modelName As String
    Private _isPreDefined As Boolean
    Private _parametersTemplate As TemplateParameterListItem
    Private _gridWrapper As GridWrapper

    ''' <summary>
    ''' Captures the mode and model so that Verify can ask whether a blank initial value is
    ''' acceptable for a row's parameter without keeping the model itself.
    ''' </summary>
    Private _allowEmptyStartValueDelegate As Func(Of TemplateParameterItem, Boolean)

    'Colums in grid
    Private _readOnlyMode As Boolean
    ''' <summary>
    ''' Grid columns are counted from 1 because column 0 is the default header column, which
    ''' InitGrid hides; the same holds for row 0.
    ''' </summary>
    Private Const _COL_NAME As Integer = 1
    Private Const _COL_FIT As Integer = 2
    Private Const _COL_INIT_VAL As Integer = 3
    Private Const _COL_DEFAULT_BUTTON As Integer = 4


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The fields must be set before InitGrid and UpdateGrid run, since both read them;
    ''' _readOnlyMode in particular decides the width of the button column.
    ''' </summary>
    Friend Overloads Sub DoModal(ByVal parent As System.Windows.Forms.Form, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal model As ModelBase, ByVal readOnlyMode As Boolean)
        _modelName = model.ModelName
        _isPreDefined = model.IsPreDefined()
        _parametersTemplate = model.ParametersTemplate
        _allowEmptyStartValueDelegate = Function(p As TemplateParameterItem) model.AllowEmptyStartValue(mode, p)
        _readOnlyMode = readOnlyMode

        'Init
        Icon = parent.Icon
        Me.Text = "Parameter Settings"
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

        'Show form
        InitGrid()
        UpdateGrid()
        ' In read-only mode the OK button is hidden and the grid disabled, so the user can only
        ' close and the write-back below does not run from a click.
        If _readOnlyMode Then
            _okButton.Visible = False
            _cancelButton.Text = "Close"
            _grid.ReadOnly = True
            _grid.Enabled = False
        End If

        ' Rows 1 and 2 are the title and headings, so parameter rows start at 3; each row's Tag
        ' holds the item UpdateGrid put there, and Cancel leaves every item unchanged.
        If ShowDialog(parent) = DialogResult.OK Then
            ' save changes to template
            For row As Integer = 3 To _grid.RowCount
                Dim updateParam As TemplateParameterItem = CType(_grid(row, _COL_NAME).Tag, TemplateParameterItem)
                updateParam.Fit = ParameterFitTranslation.StringToFit(_grid(row, _COL_FIT).Text)
                updateParam.StartValueExpression = _grid(row, _COL_INIT_VAL).Text
            Next
        End If

    End Sub

    Private Sub InitGrid()
        ' The wrapper is created here, so InitGrid must run before UpdateGrid, which uses it.
        _gridWrapper = New GridWrapper(_grid, Nothing)
        _gridWrapper.BeginUpdate()

        _grid.ReadOnly = False

        _gridWrapper.ClearCellsInGrid(False)
        _gridWrapper.RemoveYellowishColorToneInHeaders()
        _gridWrapper.SetBackgroundColor(System.Drawing.Color.White)
        _grid.BorderStyle = BorderStyle.FixedSingle

        _gridWrapper.HideDefaultHeaderColumn(True)
        _gridWrapper.HideDefaultHeaderRow(True)
        ' Turning off the command stack keeps grid edits out of the grid's undo history.
        _grid.CommandStack.Enabled = False

        _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        _gridWrapper.ColumnsResizePreventZeroSizeColumns = True

        _grid.SelectCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.Left
        _grid.HScroll = False
        _grid.VerticalThumbTrack = True
        _grid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.SetCurrent

        _gridWrapper.DisableDragNDrop()
        _grid.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Table Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Cell Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Multiple Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Shift Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Keyboard Or _
            Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend

        ' Two fixed rows: row 1 is the title and row 2 the bold column headings; UpdateGrid grows
        ' RowCount from this base.
        _grid.RowCount = 2
        _grid.ColCount = 4

        ' Merges row 1 across all four columns to show the model name as a title.
        _gridWrapper.SetCoveredCell(1, 1, 1, 4, _modelName)
        _grid.RowStyles(2).Font.Bold = True

        'Parameter name column 
        _grid.ColWidths(_COL_NAME) = 80
        _grid(2, _COL_NAME).Text = "Name"

        'Fit  column
        _grid.ColWidths(_COL_FIT) = 80
        _grid(2, _COL_FIT).Text = "Fit"

        'Initial value column
        _grid.ColWidths(_COL_INIT_VAL) = 100
        _grid(2, _COL_INIT_VAL).Text = "Initial value"

        'Default button column
        _grid.ColWidths(_COL_DEFAULT_BUTTON) = If(_readOnlyMode, 0, 50)

        ' Keeps the heading texts from being edited even though the grid itself is editable.
        _grid.RowStyles(2).ReadOnly = True

        _gridWrapper.EndUpdate(False)
    End Sub

    ''' <summary>
    ''' Counts visible parameters first so RowCount can be set in one step, then fills rows in
    ''' template order. Example: 5 items with 3 visible gives RowCount 5 and rows 3 to 5, because
    ''' row advances only on visible items.
    ''' </summary>
    Private Sub UpdateGrid()
        _gridWrapper.BeginUpdate()

        Dim visibleParameterCount As Integer = 0
        For Each rp As TemplateParameterItem In _parametersTemplate
            If IsParameterVisible(rp) Then
                visibleParameterCount += 1
            End If
        Next

        _grid.RowCount = 2 + visibleParameterCount

        With _grid
            Dim row As Integer = 3
            For Each parameter As TemplateParameterItem In _parametersTemplate
                If IsParameterVisible(parameter) Then
                    'Name
                    .Item(row, _COL_NAME).Text = parameter.Name
                    .Item(row, _COL_NAME).Tag = parameter
                    .Item(row, _COL_NAME).ReadOnly = True

                    'Fit
                    If _isPreDefined AndAlso parameter.FitOptions.Count() = 1 Then
                        'Set read only when there is no choise
                        .Item(row, _COL_FIT).Text = parameter.FitAsString
                        .Item(row, _COL_FIT).ReadOnly = True
                    Else
                        'Create list of choices
                        Dim fitList As New System.Collections.Specialized.StringCollection
                        Dim fitIterator As List(Of ParameterFit)
                        ' Non-predefined models always offer the same three fits, while predefined
                        ' ones offer only the options their parameter lists.
                        If Not _isPreDefined Then
                            fitIterator = New List(Of ParameterFit)
                            fitIterator.Add(ParameterFit.Fit_Infinite)
                            fitIterator.Add(ParameterFit.Fit)
                            fitIterator.Add(ParameterFit.Fix)
                        Else
                            fitIterator = parameter.FitOptions.GetFitOptions()
                        End If
                        For Each fit As ParameterFit In fitIterator
                            fitList.Add(ParameterFitTranslation.FitToString(fit))
                        Next

                        'Create combobox for editing fit.
                        .Item(row, _COL_FIT).CellType = "ComboBox"
                        .Item(row, _COL_FIT).ChoiceList = fitList
                        ' Exclusive choices stop the user from typing a fit that StringToFit would
                        ' later have to parse.
                        .Item(row, _COL_FIT).ExclusiveChoiceList = True
                        .Item(row, _COL_FIT).Text = ParameterFitTranslation.FitToString(parameter.Fit)
                    End If

                    'Initial value column
                    _grid(row, _COL_INIT_VAL).Text = parameter.StartValueExpression

                    'Show push button
                    .Item(row, _COL_DEFAULT_BUTTON).CellType = "PushButton"
                    .Item(row, _COL_DEFAULT_BUTTON).Description = "Default"
                    .Item(row, _COL_DEFAULT_BUTTON).CellAppearance = Syncfusion.Windows.Forms.Grid.GridCellAppearance.Raised

                    row += 1
                End If
            Next
        End With

        _gridWrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Predefined parameters show when they have at least one fit option; other parameters show
    ''' only when MapTo is Nada.
    ''' </summary>
    Private Function IsParameterVisible(ByVal parameter As TemplateParameterItem) As Boolean
        If _isPreDefined Then
            Return parameter.FitOptions.Count() > 0
        End If
        Return parameter.MapTo = EnumsAndHelp.PrmMapTo.Nada
    End Function

    ''' <summary>
    ''' Checks every parameter row and stops at the first bad one. A blank value passes only if the
    ''' model permits it; any other text, including a blank that is not permitted, must pass the
    ''' syntax check.
    ''' </summary>
    Private Function Verify() As Boolean
        Dim initialValueExpression As String
        Dim emptyInitialValueIsPermitted As Boolean

        For row As Integer = 3 To _grid.RowCount
            initialValueExpression = _grid(row, _COL_INIT_VAL).Text
            If String.IsNullOrEmpty(initialValueExpression) Then
                Dim updateParam As TemplateParameterItem = CType(_grid(row, _COL_NAME).Tag, TemplateParameterItem)
                emptyInitialValueIsPermitted = _allowEmptyStartValueDelegate.Invoke(updateParam)
            Else
                emptyInitialValueIsPermitted = False
            End If
            ' On failure the cursor is put into the offending cell with its text selected and
            ' editing started, and False keeps the dialog open.
            If Not emptyInitialValueIsPermitted AndAlso Not CurveMathUtil.CurveCalcCharSyntaxCheck(initialValueExpression) Then
                Util.EvalMessageBox("Invalid initial value", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _grid.Focus()
                _grid.CurrentCell.MoveTo(row, _COL_INIT_VAL)
                CType(_grid.CurrentCell.Renderer.Control, Syncfusion.Windows.Forms.Grid.GridTextBoxControl).SelectAll()
                _grid.CurrentCell.BeginEdit()
                Return False
            End If
        Next

        Return True
    End Function

#Region "GUI events"
    ''' <summary>
    ''' Setting DialogResult closes the modal dialog, and DoModal then skips the write-back.
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ParameterSettingsPreDefined)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' DialogResult is set only when Verify succeeds, so a failed check leaves the dialog open on
    ''' the bad cell.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Verify() Then
                DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For combobox cells, confirming at once raises CurrentCellAcceptedChanges as soon as a new
    ''' fit is picked, so the initial value updates without the user leaving the cell.
    ''' </summary>
    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Try
            If _grid.CurrentCellRenderer.GetType().Name = "GridComboBoxCellRenderer" Then
                'Make combobox change take effect right away
                _grid.CurrentCell.ConfirmChanges()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the new fit with the template's stored fit, not with the grid's previous choice,
    ''' because the template changes only after OK. For non-predefined models the stored start value
    ''' is kept when the fit is unchanged or swaps between Fit and Fit_Infinite. Example: stored Fit
    ''' with "1e5", then picking Fit_Infinite keeps "1e5", while picking Fix clears the cell.
    ''' Switching back to Fit restores "1e5".
    ''' </summary>
    Private Sub _grid_CurrentCellAcceptedChanges(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _grid.CurrentCellAcceptedChanges
        Try
            Dim row As Integer = _grid.CurrentCell.RowIndex
            If _grid.CurrentCell.ColIndex = _COL_FIT Then
                'Update initial value with default value, if fit is changed
                Dim parameter As TemplateParameterItem = CType(_grid(row, _COL_NAME).Tag, TemplateParameterItem)
                Dim fit As ParameterFit = ParameterFitTranslation.StringToFit(_grid(row, _COL_FIT).Text)
                ' Predefined models supply a start value of their own for each fit option.
                If _isPreDefined Then
                    _grid(row, _COL_INIT_VAL).Text = parameter.FitOptions.GetInitVal(fit)
                Else
                    Dim initVal As String = String.Empty
                    If parameter.Fit = fit OrElse _
                       (parameter.Fit = ParameterFit.Fit_Infinite AndAlso fit = ParameterFit.Fit) OrElse _
                       (parameter.Fit = ParameterFit.Fit AndAlso fit = ParameterFit.Fit_Infinite) Then
                        initVal = parameter.StartValueExpression
                    End If
                    _grid(row, _COL_INIT_VAL).Text = initVal
                End If
                'NB e.Cancel = True causes the combobox to be set to read-only mode!!!
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Default button resets the row to the parameter's first fit option and that option's
    ''' start value.
    ''' </summary>
    Private Sub _grid_CellButtonClicked(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellButtonClickedEventArgs) Handles _grid.CellButtonClicked
        Try
            Dim row As Integer = e.RowIndex
            Select Case e.ColIndex
                Case _COL_DEFAULT_BUTTON
                    Dim parameter As TemplateParameterItem = CType(_grid.Item(row, _COL_NAME).Tag, TemplateParameterItem)
                    ' Index 0 of FitOptions is taken as the default fit.
                    Dim defaultFit As ParameterFit = parameter.FitOptions.GetFitOption(0)
                    _grid.Item(row, _COL_FIT).Text = ParameterFitTranslation.FitToString(defaultFit)
                    _grid.Item(row, _COL_INIT_VAL).Text = parameter.FitOptions.GetInitVal(defaultFit)
            End Select
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

End Class
