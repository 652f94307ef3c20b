' Shows an editable grid of fitted model parameters and writes the user's edits back into the
' model objects after the dialog closes with OK. The constructor picks a layout by model type.
' Kinetics models get one row per included curve and a column for each visible template parameter.
' Affinity models get one row per subset and a column for every template parameter. Row 0 holds
' parameter names with the TemplateParameterItem in its Tag, row 1 a Global/Local/NotFit combo,
' row 2 a shared value, and each row from 3 a FittedParameterItem Tag. Changing a combo reruns
' UpdateParameterColumn, the OK button runs Verify, and only after ShowDialog returns OK does
' DoModal copy fit modes and values into the tagged objects.
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Windows.Forms
Imports Solrato.Math

Friend Class ParametersDialog

    Inherits CloseableBaseForm

#Region "Member variables"
    ''' <summary>
    ''' Created in Init, so both layout methods call Init before they touch the grid through it.
    ''' </summary>
    Private _gridWrapper As GridWrapper

    Private _listedParameters As ArrayList ' < ModelParameterSet >

    'Flags used when changes are commited
    Private _isUserDefined As Boolean
    Private _isPreDefined As Boolean

#End Region 'Member variables

#Region "Const"

    ''' <summary>
    ''' Column 0 holds the curve or Rmax row labels; parameter columns start at 1.
    ''' </summary>
    Private Const _COL_CURVE As Integer = 0
    ''' <summary>
    ''' Fixed header rows: parameter name, fit mode combo, and the shared value used only while the
    ''' column fits globally. Curve rows start at 3, which every loop hard-codes.
    ''' </summary>
    Private Const _ROW_PARAMETER As Integer = 0
    Private Const _ROW_FIT_COMBO As Integer = 1
    Private Const _ROW_GLOBAL As Integer = 2
    ''' <summary>
    ''' Three significant digits, e.g. 0.012345 shows as "0.0123". A cell still showing its value
    ''' keeps the full value when committed; only changed text is parsed.
    ''' </summary>
    Private Const _DOUBLE_FORMATTER As String = "G3"

    ''' <summary>
    ''' Bounds for the client size computed in DoModal, so a wide or tall grid scrolls instead of
    ''' growing the dialog past them.
    ''' </summary>
    Private Const _MIN_WIDTH As Integer = 300
    Private Const _MAX_WIDTH As Integer = 900
    Private Const _MIN_HEIGHT As Integer = 200
    Private Const _MAX_HEIGHT As Integer = 600

    ''' <summary>
    ''' Names of the two base styles built in Init; UpdateParameterColumn assigns them to switch
    ''' cells between editable white and read-only gray.
    ''' </summary>
    Private Const _ENABLED_CELL As String = "Enabled"
    Private Const _DISABLED_CELL As String = "Disabled"
#End Region 'Const

#Region "Methods"

    ' Just to prevent instantiating without parameters. Danger with default constructor,
    ' which is a trap by design.
    Private Sub New()
        ' Only builds the form's components; without a model no grid layout, wrapper or base
        ' styles are set up.
        MyBase.New()
        InitializeComponent()

    End Sub

    ' Constructor
    Friend Sub New(ByVal model As ModelBase)
        MyBase.New()

        InitializeComponent()

        ' A mode outside these four cases runs neither layout method, so Init is never called and
        ' _gridWrapper stays Nothing.
        Select Case model.ModelType
            Case EnumsAndHelp.KineticsAffinityMode.Affinity, EnumsAndHelp.KineticsAffinityMode.AffinityScreen
                AffinityModel(model)

            Case EnumsAndHelp.KineticsAffinityMode.Kinetics, EnumsAndHelp.KineticsAffinityMode.KineticScreen
                KineticsModel(model)

        End Select

    End Sub

    ' initialize
    Private Sub Init()
        ' Must run before any grid population: it creates _gridWrapper, clears old cells and
        ' defines the Enabled and Disabled base styles that UpdateParameterColumn assigns.
        Text = "Parameters"

        _gridWrapper = New GridWrapper(_grid, Nothing)
        _gridWrapper.BeginUpdate()
        _grid.ReadOnly = False
        _gridWrapper.ClearCellsInGrid(False)
        _gridWrapper.RemoveYellowishColorToneInHeaders()
        _gridWrapper.SetBackgroundColor(Color.White)

        _grid.BorderStyle = BorderStyle.FixedSingle
        _grid.DefaultColWidth = 75

        ' With the command stack off, cell edits are not recorded for undo.
        _grid.CommandStack.Enabled = False
        _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        _gridWrapper.ColumnsResizePreventZeroSizeColumns = True

        _grid.SelectCellsMouseButtonsMask = MouseButtons.Left

        _grid.HScroll = False
        _grid.VerticalThumbTrack = True ' determines whether the vertical scroll bar thumb will scroll the contents of the control while the user drags the thumb
        _grid.ActivateCurrentCellBehavior = GridCellActivateAction.None
        _gridWrapper.DisableDragNDrop()

        _grid.AllowSelection = GridSelectionFlags.Row _
                               Or GridSelectionFlags.Table _
                               Or GridSelectionFlags.Cell _
                               Or GridSelectionFlags.Multiple _
                               Or GridSelectionFlags.Shift _
                               Or GridSelectionFlags.Keyboard _
                               Or GridSelectionFlags.AlphaBlend

        'basestyle cellStyleEnabled object
        _gridWrapper.CreateBaseStyle(_ENABLED_CELL)
        _gridWrapper.SetBaseStyleEnabled(_ENABLED_CELL, True)
        _gridWrapper.SetBaseStyleBackColor(_ENABLED_CELL, Color.White)
        _gridWrapper.SetBaseStyleReadOnly(_ENABLED_CELL, False)

        'basestyle cellStyleEnabled
        _gridWrapper.CreateBaseStyle(_DISABLED_CELL)
        _gridWrapper.SetBaseStyleEnabled(_DISABLED_CELL, False)
        _gridWrapper.SetBaseStyleBackColor(_DISABLED_CELL, Color.Gray)
        _gridWrapper.SetBaseStyleReadOnly(_DISABLED_CELL, True)

        ' Ends this batch without a refresh; each layout method opens its own batch afterwards and
        ' refreshes when it finishes.
        _gridWrapper.EndUpdate(False)
    End Sub

#Region "DoModal"
    ''' <summary>
    ''' Sizes the form to the populated grid, shows it modally, and on OK commits the grid into the
    ''' tagged parameter objects; any other result leaves them untouched and returns Cancel.
    ''' </summary>
    Friend Function DoModal(ByVal parent As Form) As DialogResult
        MyBase.SuspendLayout()
        Icon = parent.Icon
        StartPosition = FormStartPosition.CenterParent

        ' Example: padding 4 on each side, columns totalling 500 and a 17 pixel scroll bar give 4
        ' + 500 + 2 + 17 + 4 = 527, inside the clamp; twenty 75 pixel columns would reach 1527 and
        ' clamp to 900.
        Dim width As Integer = DockPadding.Left() _
                               + _grid.ColWidths.GetTotal(0, _grid.ColCount) + 2 _
                               + SystemInformation.VerticalScrollBarWidth _
                               + DockPadding.Right()
        If width < _MIN_WIDTH Then
            width = _MIN_WIDTH
        ElseIf width > _MAX_WIDTH Then
            width = _MAX_WIDTH
        End If

        ' Height adds the horizontal scroll bar and the button panel in the same way, so a grid
        ' with one curve row still gets the 200 pixel minimum.
        Dim height As Integer = DockPadding.Top() _
                                + _grid.RowHeights.GetTotal(0, _grid.RowCount) + 2 _
                                + SystemInformation.HorizontalScrollBarHeight _
                                + _buttonPanel.Height _
                                + DockPadding.Bottom()
        If height < _MIN_HEIGHT Then
            height = _MIN_HEIGHT
        ElseIf height > _MAX_HEIGHT Then
            height = _MAX_HEIGHT
        End If

        ClientSize = New Size(width, height)
        MyBase.ResumeLayout()

        ' In the shown handlers OK is set only after Verify passes, so the texts parsed below are
        ' numbers in the current culture.
        If (ShowDialog(parent) = DialogResult.OK) Then

            Dim curve As Integer
            Dim stringval As String
            Dim parameter As FittedParameterItem
            Dim doubleValue As Double
            Dim shownValue As Double
            Dim templateParameter As TemplateParameterItem
            Dim isGlobal As Boolean

            For curve = 1 To _grid.ColCount

                ' The combo text is written to the template's Fit first, and IsGlobal is read back
                ' from it to decide where every row of this column takes its value from.
                templateParameter = CType(_grid.Item(_ROW_PARAMETER, curve).Tag, TemplateParameterItem)
                templateParameter.Fit = ParameterFitTranslation.StringToFit(_grid.Item(_ROW_FIT_COMBO, curve).Text)
                isGlobal = templateParameter.IsGlobal()

                For row As Integer = 3 To _grid.RowCount

                    parameter = CType(_grid.Item(row, curve).Tag, FittedParameterItem)


                    ' For a global column every curve row receives the same value from row 2,
                    ' compared against the average stored in that cell's Tag; otherwise each row
                    ' compares against its own current value.
                    If isGlobal Then
                        stringval = _grid.Item(_ROW_GLOBAL, curve).Text
                        shownValue = CDbl(_grid.Item(_ROW_GLOBAL, curve).Tag)
                    Else
                        stringval = _grid.Item(row, curve).Text
                        shownValue = parameter.Value
                    End If
                    ' format stringval into double, unless the cell still shows the value it
                    ' was filled with
                    If stringval = shownValue.ToString(_DOUBLE_FORMATTER) Then
                        ' Example: 1234.5 shows as "1.23E+03"; left alone it commits as 1234.5,
                        ' while typing "1230" commits exactly 1230.
                        doubleValue = shownValue
                    Else
                        doubleValue = Double.Parse(stringval, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo)
                    End If
                    ' The value goes into the object returned by GetParameter during layout, so
                    ' the caller sees the change on that object without any further copy.
                    parameter.Value = doubleValue

                Next 'Parameter

            Next 'Curve

            Return DialogResult.OK

        End If

        Return DialogResult.Cancel

    End Function
#End Region 'DoModal

#Region "Verify"
    ''' <summary>
    ''' Checks that every editable value parses as a number in the current culture. On the first
    ''' failure it warns, moves to that cell with its text selected in edit mode, and returns False
    ''' so the dialog stays open.
    ''' </summary>
    Private Function Verify() As Boolean

        Dim stringval As String
        Dim doubleval As Double
        Dim isGlobal As Boolean

        For col As Integer = 1 To _grid.ColCount

            ' Global mode is detected by comparing the combo's display text with the text
            ' ParameterFitTranslation produces for Global, the same translation DoModal and
            ' UpdateParameterColumn use.
            isGlobal = (_grid.Item(_ROW_FIT_COMBO, col).Text = _
                        ParameterFitTranslation.FitToString(ParameterFit.Global))

            For row As Integer = 3 To _grid.RowCount

                If isGlobal Then
                    stringval = _grid.Item(_ROW_GLOBAL, col).Text
                Else
                    stringval = _grid.Item(row, col).Text
                End If

                ' format stringval into double
                If Not Double.TryParse(stringval, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo, doubleval) Then
                    [Shared].Util.EvalMessageBox("Invalid initial value", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    _grid.Focus()
                    If isGlobal Then
                        _grid.CurrentCell.MoveTo(_ROW_GLOBAL, col)
                    Else
                        _grid.CurrentCell.MoveTo(row, col)
                    End If

                    CType(_grid.CurrentCell.Renderer.Control, GridTextBoxControl).SelectAll()
                    _grid.CurrentCell.BeginEdit()

                    Return False
                End If

                ' A global column has only one cell to check, row 2, so the remaining curve rows
                ' are skipped.
                If isGlobal Then
                    Exit For
                End If

            Next 'Parameter

        Next 'Curve
        Return True
    End Function
#End Region 'Verify

#Region "KineticsModel"
    ''' <summary>
    ''' Lays out one row per included curve across all subsets and one column per visible parameter
    ''' of ExpParametersTemplate; hidden parameters get no column and are never committed.
    ''' </summary>
    Private Sub KineticsModel(ByVal model As ModelBase)
        Dim colCount As Integer
        Dim row As Integer
        Dim col As Integer
        Dim cycle As Integer
        Dim parameter As FittedParameterItem

        Dim parametersFitChoice As Specialized.StringCollection

        Dim kinModel As ModelKinetics

        kinModel = CType(model, ModelKinetics)

        _isPreDefined = kinModel.IsPreDefined
        _isUserDefined = kinModel.IsUserDefined

        Init()

        'initalize choicesList
        parametersFitChoice = New Specialized.StringCollection
        parametersFitChoice.Add(ParameterFitTranslation.FitToString(ParameterFit.Global))
        parametersFitChoice.Add(ParameterFitTranslation.FitToString(ParameterFit.Local))
        parametersFitChoice.Add(ParameterFitTranslation.FitToString(ParameterFit.NotFit))

        _gridWrapper.BeginUpdate()

        'center items
        _grid.Model.TableStyle.HorizontalAlignment = GridHorizontalAlignment.Center
        _grid.RowStyles.Item(_ROW_FIT_COMBO).HorizontalAlignment = _
            GridHorizontalAlignment.Left

        ' Rows run from 0 to RowCount, so 2 + N leaves exactly rows 3 through N + 2 for N curves;
        ' N must agree with the Included filter used in the loop below.
        _grid.RowCount = 2 + kinModel.CurveSet.NoIncludedCurves

        Dim templateParameter As TemplateParameterItem

        ' Number of parameters displayed in dialog
        For Each templateParameter In kinModel.ExpParametersTemplate
            If templateParameter.Visible Then
                colCount = colCount + 1
            End If
        Next templateParameter
        _grid.ColCount = colCount

        ' initalize col for items in firstRow
        col = 1
        ' This loop and the one per curve must apply the same Visible test in the same order, or a
        ' cell's tag would not belong to the parameter named in row 0.
        For Each templateParameter In kinModel.ExpParametersTemplate
            If templateParameter.Visible Then

                _grid.Item(0, col).Text = templateParameter.Name
                _grid.Item(0, col).Tag = templateParameter

                _grid.Item(_ROW_FIT_COMBO, col).CellType = "ComboBox"
                _grid.Item(_ROW_FIT_COMBO, col).ChoiceList = parametersFitChoice
                _grid.Item(_ROW_FIT_COMBO, col).ExclusiveChoiceList = True

                _grid.Item(_ROW_FIT_COMBO, col).Text = _
                    ParameterFitTranslation.FitToString(templateParameter.Fit)

                col = col + 1
            End If
        Next 'templateParameter

        ' Flag for templatla parameters, since global is avaiable also for template parameters
        _grid.Item(_ROW_FIT_COMBO, _ROW_PARAMETER).Text = " "
        _grid.Item(_ROW_GLOBAL, _ROW_PARAMETER).Text = " "

        'initialize rowindex for the parameters in first column
        cycle = 0
        row = 3

        ' For every subset
        For Each subSetItem As SampleSubSetItem In kinModel.CurveSet

            '& for every included curve
            For Each curveItem As KinCurveItem In subSetItem.Where(Function(c As KinCurveItem) c.Included)

                ' populate curvename in row
                _grid.Item(row, _COL_CURVE).Text = curveItem.Name(model.CurveSet.NoSubsets > 1, _
                                                                  cycle + 1, _
                                                                  subSetItem.CurveName)

                col = 1
                For Each templateParameter In kinModel.ExpParametersTemplate

                    If templateParameter.Visible Then

                        ' Each cell is tagged with the parameter found by cycle, the curve's cycle
                        ' name and the parameter name; its text is filled later by
                        ' UpdateParameterColumn.
                        parameter = model.GetParameter(cycle, curveItem.CycleName, templateParameter.Name)

                        ' tag
                        _grid.Item(row, col).Tag = parameter
                        col = col + 1

                    End If
                Next 'templateParameter


                row = row + 1

            Next 'curve

            ' Move on to next cycle in set
            cycle = cycle + 1

        Next 'cycle

        ' Populate Fit and GlobalValue columns
        colCount = _grid.ColCount
        ' Runs after every tag is set because it reads them to fill texts and to compute global
        ' averages.
        For col = 1 To colCount
            UpdateParameterColumn(col)
        Next col

        _gridWrapper.ResizeColumnsToFitContents(0, 0, _grid.RowCount, 0, True, True)
        _gridWrapper.EndUpdate(True)

    End Sub
#End Region 'KineticsModel

#Region "AffinityModel"
    ''' <summary>
    ''' Lays out one row per subset, labelled Rmax_1, Rmax_2 and so on, and one column for every
    ''' template parameter with no visibility filter.
    ''' </summary>
    Private Sub AffinityModel(ByVal model As ModelBase)

        _isPreDefined = model.IsPreDefined
        _isUserDefined = model.IsUserDefined

        Init()

        Dim row As Integer
        Dim col As Integer
        Dim cycleVal As Integer

        Dim parameter As FittedParameterItem

        'initalize choicesList
        Dim parametersFitChoice As New Specialized.StringCollection
        parametersFitChoice.Add(ParameterFitTranslation.FitToString(ParameterFit.Global))
        parametersFitChoice.Add(ParameterFitTranslation.FitToString(ParameterFit.Local))
        parametersFitChoice.Add(ParameterFitTranslation.FitToString(ParameterFit.NotFit))

        _gridWrapper.BeginUpdate()

        'center items
        _grid.Model.TableStyle.HorizontalAlignment = GridHorizontalAlignment.Center
        _grid.RowStyles.Item(_ROW_FIT_COMBO).HorizontalAlignment = _
            GridHorizontalAlignment.Left

        ' Two header rows past row 0 plus one row per subset, so subset k lands on row k + 3
        ' counting from 0.
        _grid.RowCount = 2 + model.CurveSet.NoSubsets
        _grid.ColCount = model.ParametersTemplate.Count

        ' initalize col for items in firstRow
        col = 1
        For Each templateParameter As TemplateParameterItem In model.ParametersTemplate

            _grid.Item(0, col).Text = templateParameter.Name
            _grid.Item(0, col).Tag = templateParameter

            _grid.Item(_ROW_FIT_COMBO, col).CellType = "ComboBox"
            _grid.Item(_ROW_FIT_COMBO, col).ChoiceList = parametersFitChoice
            _grid.Item(_ROW_FIT_COMBO, col).ExclusiveChoiceList = True

            _grid.Item(_ROW_FIT_COMBO, col).Text = _
                ParameterFitTranslation.FitToString(templateParameter.Fit)

            col = col + 1
        Next 'templateParameter

        ' Flag for templatla parameters, since global is avaiable also for template parameters
        _grid.Item(_ROW_FIT_COMBO, _ROW_PARAMETER).Text = " "
        _grid.Item(_ROW_GLOBAL, _ROW_PARAMETER).Text = " "

        'initialize row indexes for the parameters in first column
        cycleVal = 0
        row = 3
        For Each subSetItem As SampleSubSetItem In model.CurveSet

            ' populate curvename in row
            _grid.Item(row, _COL_CURVE).Text = "Rmax_" & cycleVal + 1

            col = 1
            For Each templateParameter As TemplateParameterItem In model.ParametersTemplate

                ' Looked up by subset index and parameter name only, unlike the kinetics layout,
                ' which also passes the curve's cycle name.
                parameter = model.GetParameter(cycleVal, templateParameter.Name)

                ' tag
                _grid.Item(row, col).Tag = parameter

                ' Fit and GlobalValue
                col = col + 1

            Next 'templateParameter

            row = row + 1
            cycleVal = cycleVal + 1
        Next 'cycle

        ' Populate Fit and GlobalValue columns
        Dim colCount As Integer = _grid.ColCount
        For col = 1 To colCount
            UpdateParameterColumn(col)
        Next col

        _gridWrapper.ResizeColumnsToFitContents(0, 0, _grid.RowCount, 0, True, True)
        _gridWrapper.EndUpdate(True)

    End Sub
#End Region 'AffinityModel

#Region "UpdateParameterColumn"
    ''' <summary>
    ''' Switches a column between global and per-curve editing from its combo text and refills the
    ''' texts from the tagged parameters. Switching mode therefore discards values typed in the
    ''' cells it hides and restarts from the model values.
    ''' </summary>
    Private Sub UpdateParameterColumn(ByVal colIndex As Integer)

        Dim parameter As FittedParameterItem
        Dim sumValues As Double
        Dim numberOfValues As Double

        If ParameterFitTranslation.StringToFit(_grid.Item(_ROW_FIT_COMBO, colIndex).Text) = ParameterFit.Global Then

            ' Disable curve pr cycle grid
            sumValues = 0
            numberOfValues = 0
            ' Disable curve pr cycle grid
            For row As Integer = 3 To _grid.RowCount

                _grid.Item(row, colIndex).Text = ""
                _grid.Item(row, colIndex).BaseStyle = _DISABLED_CELL

                parameter = CType(_grid.Item(row, colIndex).Tag, FittedParameterItem)
                If Not Double.IsNaN(parameter.Value) Then
                    sumValues += parameter.Value
                    numberOfValues += 1
                End If

            Next 'row

            _grid.Item(_ROW_GLOBAL, colIndex).BaseStyle = _ENABLED_CELL
            ' When there are no curve rows or every curve value is NaN, the global cell stays
            ' blank, and Verify rejects it until a number is typed.
            If numberOfValues < 1 Then
                _grid.Item(_ROW_GLOBAL, colIndex).Text = ""
            Else
                ' calculate average
                Dim avg As Double = sumValues / numberOfValues
                _grid.Item(_ROW_GLOBAL, colIndex).Text = _
                    avg.ToString(_DOUBLE_FORMATTER)
                ' The full average is kept for DoModal, should the shown text stay unchanged.
                _grid.Item(_ROW_GLOBAL, colIndex).Tag = avg
            End If
        Else
            ' Per-curve mode: the shared cell is cleared and locked, so a value typed there
            ' earlier is dropped.
            _grid.Item(_ROW_GLOBAL, colIndex).Text = ""
            _grid.Item(_ROW_GLOBAL, colIndex).BaseStyle = _DISABLED_CELL

            ' Enable curve grid
            For row As Integer = 3 To _grid.RowCount

                ' enable and reset value to _cellValue for editing
                _grid.Item(row, colIndex).BaseStyle = _ENABLED_CELL
                parameter = CType(_grid.Item(row, colIndex).Tag, FittedParameterItem)
                ' NaN shows as a blank, so an untouched NaN cell fails Verify and must be filled
                ' in before OK.
                If Double.IsNaN(parameter.Value) Then
                    _grid.Item(row, colIndex).Text = ""
                Else
                    _grid.Item(row, colIndex).Text = parameter.Value.ToString(_DOUBLE_FORMATTER)
                End If

            Next 'row
        End If

    End Sub
#End Region 'UpdateParameterColumn

#Region "event handeler"

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _helpButton.Click
        Try
            ShowHelpTopic(Owner, EnumsAndHelp.HelpTopic.ParametersUserDefined)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal form only when Verify succeeds; otherwise the form
    ''' stays open with the invalid cell in edit mode.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Verify() Then

                ' Commit changes to measurement item
                DialogResult = DialogResult.OK

            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try
    End Sub

    ' enables the default arrow down button for combobox (cannot be controllerd in designer)
    Private Sub _grid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _grid.CurrentCellChanged
        Try
            ' CurrentCellRenderer always returns the base renderer not the active renderer. For cells of type comboBox the base renderer is always GridComboBoxCellRenderer
            ' the renderer.

            If _grid.CurrentCellRenderer.GetType.Name = "GridComboBoxCellRenderer" Then
                ' Confirming at once raises CurrentCellAcceptedChanges, so a new fit mode is
                ' applied to its column without waiting for the cell to lose focus.
                _grid.CurrentCell.ConfirmChanges()
            End If


        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Only edits in the fit combo row rebuild a column; values typed in other rows stay as text
    ''' until DoModal parses them on OK.
    ''' </summary>
    Private Sub _grid_CurrentCellAcceptedChanges(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _grid.CurrentCellAcceptedChanges
        Try
            Dim row As Integer = _grid.CurrentCell.RowIndex
            Dim col As Integer = _grid.CurrentCell.ColIndex

            If row = _ROW_FIT_COMBO Then
                ' Batches the style and text changes of the whole column and refreshes the grid
                ' once at the end.
                _gridWrapper.BeginUpdate()
                UpdateParameterColumn(col)
                _gridWrapper.EndUpdate(True)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region 'event handeler

#End Region 'Methods
End Class 'Class: ParametersDialog
