' Modal editor that creates or changes a fit model held as an XmlSection, either a free formula or
' reactants joined by up to five interactions compiled into ODE text. DoModal sets the mode flags,
' InitForm builds the controls and grids, and RestoreSettings copies the section into fields and
' controls. On OK, Verify copies the controls back into those fields, checks syntax and may add
' missing parameters; SaveAsXML then writes a new section from them. Report parameters travel as
' name|definition strings, and StoreReactant writes the visible reactant panel back into
' _selectedReactant.
Imports Solrato.ExceptionManagement
Imports Solrato.UserInterface
Imports System.Collections.Specialized
Imports Solrato.Windows.Forms
Imports Solrato.XmlManagement
Imports Solrato.Math
Imports Solrato.Math.ExpressionEvaluator
Imports Solrato.X100.Evaluation.Shared.Util
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid

''' <summary>
''' Summary for ModelEditingDialog.
''' </summary>
Friend Class ModelEditingDialog
    Inherits CloseableBaseForm

#Region " Constructor "

    ''' <summary>
    ''' Initializes a new instance of the ModelEditingDialog class.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region 'Constructor

#Region " Data Members "

    ''' <summary>
    ''' Parameter list shown in the parameter grid, where grid row r shows item r-1. RestoreSettings
    ''' replaces it, AutoCreateNewVar and the parameter buttons add to it, and SaveAsXML writes it
    ''' into the model section.
    ''' </summary>
    Private _parameters As TemplateParameterListItem
    ''' <summary>
    ''' Report parameters held as name|definition strings. Every reader splits at the first '|', so
    ''' a name cannot contain '|' while a definition can; for example "KD|kd/ka" gives name KD and
    ''' definition kd/ka.
    ''' </summary>
    Private _reportParameters As StringCollection
    ''' <summary>
    ''' Wrappers around the two grids, created in InitForm; UpdateParameters and the report restore
    ''' use them, so InitForm must run before RestoreSettings.
    ''' </summary>
    Private _parameterGridWrapper As GridWrapper
    Private _reportGridWrapper As GridWrapper
    ''' <summary>
    ''' Kinetics or Affinity. It picks the independent variable, t or Conc, that heads every
    ''' allowed-variable list, and it sets the label text, the column 3 header and the Variable node
    ''' that SaveAsXML writes.
    ''' </summary>
    Private _mode As EnumsAndHelp.KineticsAffinityMode
    ''' <summary>
    ''' True when DoModal received no section; the restore paths then build defaults instead of
    ''' reading XML.
    ''' </summary>
    Private _new As Boolean
    ''' <summary>
    ''' Names of other models. Verify looks up the upper-cased typed name, so a match needs the
    ''' entries to be upper case as well.
    ''' </summary>
    Private _usedModelNames As StringCollection
    ''' <summary>
    ''' Name on entry, compared with the typed name so that keeping an unchanged name skips the
    ''' duplicate lookup. It is empty for new models and templates.
    ''' </summary>
    Private _originalName As String
    ''' <summary>
    ''' Equation or Interaction; selects the visible group box, the restore and verify path, the
    ''' help topic and which nodes SaveAsXML writes.
    ''' </summary>
    Private _editingMode As EnumsAndHelp.ModelEditingMode
    Private _asTemplate As Boolean
    ''' <summary>
    ''' ODE text built in code form by VerifyInteractionModel; it changes only after a successful
    ''' syntax check and is saved as the Expression node in interaction mode.
    ''' </summary>
    Private _expression As String
    ''' <summary>
    ''' InteractionItem list. ValidateInteractions rebuilds it from the five interaction controls,
    ''' and list position i becomes section Interaction i on save.
    ''' </summary>
    Private _interactions As ArrayList
    ''' <summary>
    ''' Reactant list, re-sorted after defaults are built and after each add. Its order gives the
    ''' Reactant i numbering on save and the slot of each reactant in the concentration array of
    ''' GetInteractionModelExpression.
    ''' </summary>
    Private _reactants As ArrayList
    ''' <summary>
    ''' Optional artefacts; Nothing means the artefact is off. They come from the Artefacts section
    ''' on restore and from the checked text boxes in ValidateArtefacts, and each present one adds
    ''' its expression to the total response.
    ''' </summary>
    Private _bulk1 As ArtefactItem
    Private _bulk2 As ArtefactItem
    Private _drift As ArtefactItem
    ' The selected react
    Private _selectedReactant As ReactantItem
    ' Does the parameters need to be updated with new parameters - i.e. are there any references to
    ' variables that have not been defined in the parameter setting
    Private _autoDefineParameters As Boolean

    ' Parameter tab, grid columns
    Private Const _COL_NAME As Integer = 1
    ''' <summary>
    ''' Parameter grid columns. _COL_FIT shares index 2 with _COL_VALUE, and column 3 shows either
    ''' the start value expression or the MapTo target, as UpdateParameters decides per row.
    ''' </summary>
    Private Const _COL_VALUE As Integer = 2
    Private Const _COL_FIT As Integer = 2
    Private Const _COL_INIT_VAL_ATTACH_TO As Integer = 3
    Private Const _COL_NEGATIVE As Integer = 4
    Private Const _COL_DESCRIPTION As Integer = 5

    ''' <summary>
    ''' Tab indices used by the validators to bring the page holding an error into view before
    ''' focusing the offending control.
    ''' </summary>
    Private Const _TAB_INTERACTION As Integer = 0
    Private Const _TAB_PARAMETERS As Integer = 1

    ''' <summary>
    ''' Type attribute values written by SaveAsXML and matched when reading Reactant sections back,
    ''' so changing them stops stored models from restoring their reactants.
    ''' </summary>
    Private Const _ANALYTE As String = "Analyte"
    Private Const _LIGAND As String = "Ligand"
    Private Const _COMPLEX As String = "Complex"

#End Region ' Data Members

#Region " Form Controls and Initialization "

    ''' <summary>
    ''' Shows the dialog.
    ''' </summary>
    ''' <param name="parent">The parent Form.</param>
    ''' <param name="mode"></param>
    ''' <param name="editingMode"></param>
    ''' <param name="modelSection"></param>
    ''' <param name="asTemplate"></param>
    ''' <param name="usedModelNames"></param>
    Friend Overloads Function DoModal(ByVal parent As Form, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal editingMode As EnumsAndHelp.ModelEditingMode, ByRef modelSection As XmlSection, ByVal asTemplate As Boolean, ByVal usedModelNames As StringCollection) As System.Windows.Forms.DialogResult
        _mode = mode
        ' A missing section means a new model; the flag is set before InitForm, which reads it for
        ' the caption.
        If modelSection Is Nothing Then
            _new = True
            ' Create new model
        Else
            _new = False
        End If
        _editingMode = editingMode
        _asTemplate = asTemplate
        _usedModelNames = usedModelNames

        ' Order matters: InitForm creates the grid wrappers and columns that RestoreSettings
        ' fills, and ShowHelpTopic needs _mode and _editingMode already set.
        InitForm(parent)
        RestoreSettings(modelSection)
        ShowHelpTopic(False)

        ' modelSection is ByRef; only an OK result replaces it with a newly built section, and any
        ' other dialog result is reported as Cancel with the caller's section left as it was.
        If ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            modelSection = SaveAsXML()
            Return System.Windows.Forms.DialogResult.OK
        Else
            Return System.Windows.Forms.DialogResult.Cancel
        End If

    End Function ' DisplayModal

    ''' <summary>
    ''' Resets display data in the dialog. 
    ''' </summary>
    Private Sub InitForm(ByVal parent As Form)
        ' Layout is suspended twice here and resumed twice, once after the control changes and
        ' once at the end, so layout only resumes after the grids are set up.
        SuspendLayout()

        SuspendLayout()
        Icon = parent.Icon

        Width = 536
        Height = 700

        If _new Then
            Text = "New Model"
        Else
            Text = "Edit Model"
        End If

        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

        ' The label names the independent variable that GetParametersString places first in every
        ' allowed-variable list.
        Select Case _mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                _independentVariableLabel.Text = "Independent variable: t"
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                _independentVariableLabel.Text = "Independent variable: Conc"
        End Select

        ' Each group box shows only in its own editing mode, so the formula box and the reaction
        ' box are never both visible.
        _formulaGroupBox.Visible = _editingMode = EnumsAndHelp.ModelEditingMode.Equation
        _reactionGroupBox.Visible = _editingMode = EnumsAndHelp.ModelEditingMode.Interaction

        ' Numbers shown on the five interaction controls; GetInteractionControl maps indices 0 to
        ' 4 onto the same controls, so control k shows number k+1.
        _interactionControl0.Number = 1
        _interactionControl1.Number = 2
        _interactionControl2.Number = 3
        _interactionControl3.Number = 4
        _interactionControl4.Number = 5

        ' Equation mode has no reactant page, so the tab control is taken off the form and the
        ' panel holding both grids is placed on it directly. The tab control object still exists,
        ' so validators that set its SelectedIndex keep working.
        If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
            ' Merge tabs and expand grids
            Controls.Remove(_tabControl)
            Controls.Add(_parametersAndReportPanel)
            _parametersAndReportPanel.BringToFront()
        End If

        ' The rate equation view needs an interaction model, so the button shows only in
        ' interaction mode.
        _rateEqsButton.Visible = _editingMode = EnumsAndHelp.ModelEditingMode.Interaction


        ResumeLayout()

        _parameterGridWrapper = New GridWrapper(_parameterGrid, Nothing)
        _reportGridWrapper = New GridWrapper(_reportGrid, Nothing)

        InitGrid(_parameterGridWrapper)

        ' The grid is made writable while headers and column types are set, then read-only again,
        ' so parameters change only through the add, edit and delete buttons.
        With _parameterGrid
            .ReadOnly = False
            .ListBoxSelectionMode = SelectionMode.MultiExtended
            .ShowCurrentCellBorderBehavior = GridShowCurrentCellBorder.WhenGridActive
            .ColCount = 5

            .RowHeights(0) = 50 ' to display 2 lines in col header

            .Item(0, _COL_NAME).Text = "Name"
            .ColWidths(_COL_NAME) = 70

            .Item(0, _COL_FIT).Text = "Type"
            .ColWidths(_COL_FIT) = 65

            ' In kinetics mode column 3 also shows attach-to targets, such as the injection times
            ' that tOn and tOff map to, so its header gets three lines.
            Select Case _mode
                Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                    .Item(0, 3).Text = "Initial value" & vbCrLf & "/" & vbCrLf & "Attach to"
                Case EnumsAndHelp.KineticsAffinityMode.Affinity
                    .Item(0, 3).Text = "Initial value"
            End Select

            .ColWidths(_COL_INIT_VAL_ATTACH_TO) = 120

            .Item(0, _COL_NEGATIVE).Text = "Allow" & vbCrLf & "negative" & vbCrLf & "value"
            .ColWidths(_COL_NEGATIVE) = 55
            ' Checkbox column; UpdateParameters writes "1" or "0" into it from AllowNegativeValue.
            _parameterGridWrapper.SetColumnCellType(_COL_NEGATIVE, GridCellType.checkBoxCell)
            .ColStyles(_COL_NEGATIVE).HorizontalAlignment = GridHorizontalAlignment.Center

            .Item(0, _COL_DESCRIPTION).Text = "Description"
            .ColWidths(_COL_DESCRIPTION) = 200
            .ReadOnly = True
        End With

        ' The report grid keeps the writable state set by InitGrid and has a fixed 20 rows;
        ' VerifyReportParameters scans every one of them, so these rows are where report
        ' parameters are entered.
        InitGrid(_reportGridWrapper)
        _reportGridWrapper.BeginUpdate()
        With _reportGrid
            .ColCount = 2
            .RowCount = 20
            .Item(0, 1).Text = "Name"
            .ColWidths(1) = 120
            .Item(0, 2).Text = "Value"
            .ColWidths(2) = 200
        End With
        _reportGridWrapper.EndUpdate(True)

        ResumeLayout()
    End Sub ' InitForm

    ''' <summary>
    ''' Shared setup for both grids, wrapped in BeginUpdate and EndUpdate. Cell contents are cleared
    ''' before colours, borders, scrolling, selection and drag behaviour are set.
    ''' </summary>
    Private Sub InitGrid(ByVal gridWrapper As GridWrapper)
        With gridWrapper.Grid
            gridWrapper.BeginUpdate()
            .ReadOnly = False
            gridWrapper.ClearCellsInGrid(False)            'Most important remove content because of cell/control keycaching
            gridWrapper.RemoveYellowishColorToneInHeaders() 'Changes the headers background colour
            gridWrapper.SetBackgroundColor(Color.White)
            .BorderStyle = BorderStyle.FixedSingle
            gridWrapper.HideDefaultHeaderColumn(True)
            ' Undo recording is off, so grid edits cannot be undone through the grid's own command
            ' stack.
            .CommandStack.Enabled = False
            gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True 'Always prevents.
            gridWrapper.ColumnsResizePreventZeroSizeColumns = True
            .SelectCellsMouseButtonsMask = MouseButtons.Left
            .HScroll = False
            .VerticalThumbTrack = True 'When scroll through grid, the table scrolls with thumbtrack
            .ActivateCurrentCellBehavior = GridCellActivateAction.None
            gridWrapper.DisableDragNDrop()
            ' Row, cell and multi-row selection are allowed; the delete handler reads the selected
            ' row ranges to find the parameters to remove.
            .AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.Table Or GridSelectionFlags.Cell Or _
                              GridSelectionFlags.Multiple Or GridSelectionFlags.Shift Or GridSelectionFlags.Keyboard Or _
                              GridSelectionFlags.AlphaBlend
            gridWrapper.EndUpdate(False)
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds every parameter row from _parameters: rows from 1 down are cleared, RowCount is set
    ''' to the list length and row r gets item r-1. The edit and delete handlers depend on this
    ''' mapping, so the grid must be rebuilt after each change to the list. With an empty list
    ''' RowCount becomes 0.
    ''' </summary>
    Private Sub UpdateParameters()
        With _parameterGrid
            _parameterGridWrapper.BeginUpdate()
            .ReadOnly = False
            If .RowCount > 0 Then
                .ClearCells(GridRangeInfo.Cells(1, 0, .RowCount, .ColCount), True)
            End If
            .RowCount = _parameters.Count()
            Dim row As Integer = 1
            For Each parameter As TemplateParameterItem In _parameters
                .Item(row, _COL_NAME).Text = parameter.Name
                .Item(row, _COL_FIT).Text = parameter.FitAsString
                ' Parameters with no mapping show their start value expression; mapped ones, such
                ' as the default tOn and tOff bound to injection start and stop times, show the
                ' mapping text instead.
                If parameter.MapTo = EnumsAndHelp.PrmMapTo.Nada Then
                    .Item(row, _COL_INIT_VAL_ATTACH_TO).Text = parameter.StartValueExpression
                Else
                    .Item(row, _COL_INIT_VAL_ATTACH_TO).Text = parameter.MapToAsString
                End If
                If parameter.AllowNegativeValue Then
                    .Item(row, _COL_NEGATIVE).CellValue = "1"
                Else
                    .Item(row, _COL_NEGATIVE).CellValue = "0"
                End If
                .Item(row, _COL_DESCRIPTION).Text = parameter.Description
                row += 1
            Next
            .ReadOnly = True
            _parameterGridWrapper.EndUpdate(True)
        End With
    End Sub

    ''' <summary>
    ''' Resets the parameter and report lists, sets name and description, lets the mode-specific
    ''' restore fill the model data, then pushes everything into the controls and grids. It expects
    ''' modelSection to be Nothing exactly when _new is set.
    ''' </summary>
    Private Sub RestoreSettings(ByVal modelSection As XmlSection)
        ' First restore general settings
        _parameters = New TemplateParameterListItem
        _reportParameters = New StringCollection()
        If _new Then
            _originalName = ""
            _descriptionTextBox.Text = ""
        Else
            If _asTemplate Then
                ' Do not check for duplicate model names if used to create a template
                _originalName = ""
            Else
                _originalName = modelSection.GetAttribute("Name").Value
            End If
            _descriptionTextBox.Text = modelSection.GetString("Description")
        End If
        ' New models and templates start with an empty name box.
        _modelNameTextBox.Text = _originalName

        Select Case _editingMode
            Case EnumsAndHelp.ModelEditingMode.Interaction
                RestoreSettingsInteractionModel(modelSection)
            Case EnumsAndHelp.ModelEditingMode.Equation
                RestoreSettingsEquationModel(modelSection)
        End Select

        ' Interaction mode fills the five interaction controls and the reactant list. Setting
        ' SelectedIndex to 0 raises SelectedIndexChanged, which shows the first reactant's panel
        ' and sets _selectedReactant; StoreReactant does nothing on that first call because no
        ' reactant was selected yet.
        If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
            UpdateInteractions()
            UpdateReactants()
            _reactantsListBox.SelectedIndex = 0     ' select first reactant

            ' Checking a box enables its text box through the CheckedChanged handler. An absent
            ' artefact leaves the box unchecked, and the handler empties and disables the box
            ' whenever it goes from checked to unchecked.
            If _bulk1 Is Nothing Then
                _refractiveIndex1CheckBox.Checked = False
            Else
                _refractiveIndex1CheckBox.Checked = True
                _response1TextBox.Text = _bulk1.Artefact
            End If
            If _bulk2 Is Nothing Then
                _refractiveIndex2CheckBox.Checked = False
            Else
                _refractiveIndex2CheckBox.Checked = True
                _response2TextBox.Text = _bulk2.Artefact
            End If
            If _drift Is Nothing Then
                _driftCheckBox.Checked = False
            Else
                _driftCheckBox.Checked = True
                _driftTextBox.Text = _drift.Artefact
            End If
        End If

        ' Then - restore parameters - Itereate list and display parameters in control
        UpdateParameters()

        ' Render report parameters
        Dim i As Integer = 1
        _reportGridWrapper.BeginUpdate()
        ' Each name|definition string is split at its first '|' into the Name and Value cells,
        ' starting at row 1; "KD|kd/ka" fills KD and kd/ka.
        For Each reportParameter As String In _reportParameters
            _reportGrid.Item(i, 1).Text = reportParameter.Substring(0, reportParameter.IndexOf("|"c))
            _reportGrid.Item(i, 2).Text = reportParameter.Substring(reportParameter.IndexOf("|"c) + 1)
            i += 1
        Next
        _reportGridWrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Replaces the empty list made in RestoreSettings with the parameters stored in the section.
    ''' </summary>
    Private Sub RestoreParameters(ByVal modelSection As XmlSection)
        _parameters = New TemplateParameterListItem(modelSection)
    End Sub

    ''' <summary>
    ''' Appends the stored report parameters as name|definition strings to the list RestoreSettings
    ''' just emptied.
    ''' </summary>
    Private Sub RestoreReportParameters(ByVal modelSection As XmlSection)
        Dim list As New ReportParameterListItem(modelSection)

        For Each report As ReportParameterItem In list
            _reportParameters.Add(report.Name & "|" & report.Definition)
        Next
    End Sub

    ''' <summary>
    ''' A new equation model starts with an empty formula and no parameters or report parameters;
    ''' otherwise the formula, parameters and report parameters come from the section.
    ''' </summary>
    Private Sub RestoreSettingsEquationModel(ByVal modelSection As XmlSection)

        If _new Then
            _formulaTextBox.Text = ""
        Else
            _formulaTextBox.Text = modelSection.GetString("Expression")
            RestoreParameters(modelSection)
            RestoreReportParameters(modelSection)
        End If
    End Sub

    ''' <summary>
    ''' Fills _interactions, _reactants and the three artefacts, either with a default model or from
    ''' the Interactions, Reactants and Artefacts sections. The lists are recreated first so a
    ''' second call starts clean.
    ''' </summary>
    Private Sub RestoreSettingsInteractionModel(ByVal modelSection As XmlSection)

        Dim reaction As InteractionItem
        Dim analyte As AnalyteItem
        Dim ligand As LigandItem
        Dim complex As ComplexItem
        Dim artefact As ArtefactItem
        Dim parameter As TemplateParameterItem

        _interactions = New ArrayList
        _reactants = New ArrayList
        _bulk1 = Nothing
        _bulk2 = Nothing
        _drift = Nothing

        ' The default is a single interaction A + B to AB with rate constants ka and kd, analyte A
        ' with concentration Conc and ligand B with capacity RMax. Only tOn and tOff are put into
        ' the parameter list here.
        If _new Then

            ' Define a default 1 to 1 interaction (i.e. binding model)
            reaction = New InteractionItem("A", "B", "AB", "ka", "kd")
            _interactions.Add(reaction)

            ' Define reactants
            analyte = New AnalyteItem("A")
            analyte.Conc = "Conc"
            _reactants.Add(analyte)
            ligand = New LigandItem("B")
            ligand.RMax = "RMax"
            _reactants.Add(ligand)
            complex = New ComplexItem("AB")
            _reactants.Add(complex)
            _reactants.Sort()

            ' Define parameters
            parameter = New TemplateParameterItem("tOn", Math.ParameterFit.Constant, False, EnumsAndHelp.PrmMapTo.InjectionStartTime, _
                                  EnumsAndHelp.PrmFormat.Unknown, "s", EnumsAndHelp.PrmInjection.Always)
            _parameters.Add(parameter)
            parameter = New TemplateParameterItem("tOff", Math.ParameterFit.Constant, False, EnumsAndHelp.PrmMapTo.InjectionStopTime, _
                                  EnumsAndHelp.PrmFormat.Unknown, "s", EnumsAndHelp.PrmInjection.Always)
            _parameters.Add(parameter)

        Else

            Dim nr As Integer
            Dim interactionSection As XmlSection
            Dim reactantSection As XmlSection
            Dim name As String
            Dim s As XmlSection

            ' Sections are read as Interaction0, Interaction1 and so on until the first missing
            ' number, so a gap stops the loop and later entries are not read. Reactants are read
            ' the same way below.
            Dim interactionsSection As XmlSection = modelSection.GetSection("Interactions")
            nr = 0
            Do
                interactionSection = interactionsSection.GetSection("Interaction" & nr.ToString())
                If interactionSection Is Nothing Then
                    Exit Do
                End If
                reaction = New InteractionItem("", "", "", "", "")
                reaction.R1 = interactionSection.GetString("R1")
                reaction.R2 = interactionSection.GetString("R2")
                reaction.R3 = interactionSection.GetString("R3")
                reaction.ka = interactionSection.GetString("ka")
                reaction.kd = interactionSection.GetString("kd")
                _interactions.Add(reaction)
                nr += 1
            Loop
            Dim reactantsSection As XmlSection = modelSection.GetSection("Reactants")
            nr = 0
            Do
                reactantSection = reactantsSection.GetSection("Reactant" & nr.ToString())
                If reactantSection Is Nothing Then
                    Exit Do
                End If
                name = reactantSection.GetString("Name")
                ' The Type attribute picks the item class and each class reads its own fields; a
                ' Type matching none of the three constants is skipped while nr still advances.
                Select Case reactantSection.GetAttribute("Type").Value
                    Case _ANALYTE
                        analyte = New AnalyteItem(name)
                        analyte.MW = reactantSection.GetString("MW")
                        analyte.Conc = reactantSection.GetString("Conc")
                        analyte.FromTime = reactantSection.GetString("From")
                        analyte.ToTime = reactantSection.GetString("To")
                        analyte.MassTransfer = reactantSection.GetString("MassTransfer")
                        _reactants.Add(analyte)
                    Case _LIGAND
                        ligand = New LigandItem(name)
                        ligand.MW = reactantSection.GetString("MW")
                        ligand.RMax = reactantSection.GetString("Rmax")
                        _reactants.Add(ligand)
                    Case _COMPLEX
                        complex = New ComplexItem(name)
                        complex.MW = reactantSection.GetString("MW")
                        complex.GeneratesResponse = reactantSection.GetBoolean("GeneratesResponse")
                        _reactants.Add(complex)
                End Select
                nr += 1
            Loop
            ' Each artefact child is optional; when present it becomes an ArtefactItem holding its
            ' Artefact text, otherwise the field stays Nothing from the reset above.
            Dim artefactsSection As XmlSection = modelSection.GetSection("Artefacts")
            s = artefactsSection.GetSection("Bulk1")
            If Not s Is Nothing Then
                artefact = New ArtefactItem("")
                artefact.Artefact = s.GetString("Artefact")
                _bulk1 = artefact
            End If
            s = artefactsSection.GetSection("Bulk2")
            If Not s Is Nothing Then
                artefact = New ArtefactItem("")
                artefact.Artefact = s.GetString("Artefact")
                _bulk2 = artefact
            End If
            s = artefactsSection.GetSection("Drift")
            If Not s Is Nothing Then
                artefact = New ArtefactItem("")
                artefact.Artefact = s.GetString("Artefact")
                _drift = artefact
            End If

            RestoreParameters(modelSection)
            RestoreReportParameters(modelSection)

        End If
    End Sub

    ''' <summary>
    ''' Writes the stored interactions into the controls in order and clears the rest. Each control
    ''' gets the current reactant names in its lists before R1 to R3 are set, so the stored names
    ''' can be shown.
    ''' </summary>
    Private Sub UpdateInteractions()
        Dim reactantNames As New StringCollection
        Dim reactant As ReactantItem
        For Each reactant In _reactants
            reactantNames.Add(reactant.Name)
        Next
        Dim i As Integer = 0
        Dim control As InteractionControl
        For Each reaction As InteractionItem In _interactions
            control = GetInteractionControl(i)
            control.UpdateComboContents(reactantNames)
            control.R1 = reaction.R1
            control.R2 = reaction.R2
            control.R3 = reaction.R3
            control.ka = reaction.ka
            control.kd = reaction.kd
            i += 1
        Next
        ' Remaining controls up to index 4 are emptied so no earlier content survives.
        While i <= 4
            control = GetInteractionControl(i)
            control.UpdateComboContents(reactantNames)
            control.R1 = ""
            control.R2 = ""
            control.R3 = ""
            control.ka = ""
            control.kd = ""
            i += 1
        End While
    End Sub
    ''' <summary>
    ''' Refreshes the reactant lists of all five controls after a reactant is added or removed. Each
    ''' control's values are read before UpdateComboContents and written back after it, so the
    ''' user's entries survive the refill.
    ''' </summary>
    Private Sub UpdateInteractionCombos()
        Dim reactantNames As New StringCollection()
        Dim r1, r2, r3, ka, kd As String
        Dim control As InteractionControl
        For Each reactant As ReactantItem In _reactants
            reactantNames.Add(reactant.Name)
        Next
        Dim i As Integer = 0
        Do
            control = GetInteractionControl(i)
            r1 = control.R1
            r2 = control.R2
            r3 = control.R3
            ka = control.ka
            kd = control.kd
            control.UpdateComboContents(reactantNames)
            control.R1 = r1
            control.R2 = r2
            control.R3 = r3
            control.ka = ka
            control.kd = kd
            i += 1
        Loop While i <= 4
    End Sub

    ''' <summary>
    ''' Reloads the list box from _reactants; the delete button is enabled only while at least one
    ''' reactant exists.
    ''' </summary>
    Private Sub UpdateReactants()
        _reactantsListBox.Items.Clear()
        _reactantsListBox.Items.AddRange(_reactants.ToArray)
        _deleteReactantButton.Enabled = _reactants.Count <> 0
    End Sub

    ''' <summary>
    ''' Maps 0 to 4 onto the five interaction controls; any other index gives Nothing.
    ''' </summary>
    Private Function GetInteractionControl(ByVal index As Integer) As InteractionControl
        Select Case index
            Case 0
                Return _interactionControl0
            Case 1
                Return _interactionControl1
            Case 2
                Return _interactionControl2
            Case 3
                Return _interactionControl3
            Case 4
                Return _interactionControl4
            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Checks the dialog in order: name, uniqueness, description length, the mode's model, then
    ''' report parameters. The first failure focuses the offending control and returns False; a True
    ''' result means the fields SaveAsXML reads now match the controls.
    ''' </summary>
    Private Function Verify() As Boolean
        Dim modelname As String = _modelNameTextBox.Text.Trim

        ' IsNameValid checks the trimmed name with a 30-character limit.
        If Not IsNameValid("Model name", modelname, 30) Then
            _modelNameTextBox.SelectAll()
            _modelNameTextBox.Focus()
            Return False
        End If

        ' The lookup uses the upper-cased name, so "Model1" is found as an entry "MODEL1".
        If modelname <> _originalName Then
            If _usedModelNames.IndexOf(modelname.ToUpper) >= 0 Then
                EvalMessageBox("Model name is already in use by another model.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                _modelNameTextBox.SelectAll()
                _modelNameTextBox.Focus()
                Return False
            End If
        End If

        ' The limit applies to the trimmed text, which is also what SaveAsXML stores; 150
        ' characters pass, 151 fail.
        If _descriptionTextBox.Text.Trim.Length > 150 Then
            EvalMessageBox("Description must not be more than 150 characters.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            _descriptionTextBox.SelectAll()
            _descriptionTextBox.Focus()
            Return False
        End If

        Select Case _editingMode
            Case EnumsAndHelp.ModelEditingMode.Interaction
                If Not VerifyInteractionModel() Then
                    Return False
                End If
            Case EnumsAndHelp.ModelEditingMode.Equation
                If Not VerifyEquationModel() Then
                    Return False
                End If
        End Select

        ' Report parameters are checked last, against the independent variable and the parameter
        ' names as they stand after the model check.
        If Not VerifyReportParameters() Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds _reportParameters from the report grid, row by row. EndEdit commits a cell still
    ''' being typed in so its text is read. A row with both cells empty is skipped; a name without
    ''' definition, or a definition without name, stops with that cell opened for editing.
    ''' </summary>
    Private Function VerifyReportParameters() As Boolean
        Dim Name As String
        Dim Definition As String
        Dim expr As String = ""
        Dim pos As Integer
        _reportParameters.Clear()
        ' Allowed names for definitions, for example "t;tOn;tOff;ka" in kinetics mode.
        Dim parameterList As String = GetParametersString()
        _reportGrid.EndEdit()
        For row As Integer = 1 To _reportGrid.RowCount
            Name = _reportGrid.Item(row, 1).Text.Trim()
            Definition = _reportGrid.Item(row, 2).Text.Trim()
            If Name <> "" Then
                If Definition = "" Then
                    _tabControl.SelectedIndex = _TAB_PARAMETERS
                    EvalMessageBox("Missing definition of report parameter '" & Name & "'", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    _reportGrid.Focus()
                    _reportGrid.CurrentCell.MoveTo(row, 2)
                    _reportGrid.CurrentCell.BeginEdit()

                    Return False
                End If
                ' The definition may use only the names in parameterList; on failure the cell text
                ' is selected so it can be retyped.
                If Not Math.SyntaxCheck.SyntaxCheckExpression(Definition, parameterList, pos, expr) Then
                    _tabControl.SelectedIndex = _TAB_PARAMETERS
                    EvalMessageBox("Invalid definition of report parameter '" & Name & "':" & vbCrLf & _
                         Definition, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    _reportGrid.Focus()
                    _reportGrid.CurrentCell.MoveTo(row, 2)
                    CType(_reportGrid.CurrentCell.Renderer.Control, GridTextBoxControl).SelectAll()
                    _reportGrid.CurrentCell.BeginEdit()

                    Return False
                End If
                _reportParameters.Add(Name & "|" & Definition)
            Else
                If Definition <> "" Then
                    _tabControl.SelectedIndex = _TAB_PARAMETERS
                    EvalMessageBox("No name for report parameter definition '" & Definition & "'", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    _reportGrid.Focus()
                    _reportGrid.CurrentCell.MoveTo(row, 1)
                    CType(_reportGrid.CurrentCell.Renderer.Control, GridTextBoxControl).SelectAll()
                    _reportGrid.CurrentCell.BeginEdit()
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Checks the formula against the independent variable and parameter names. A formula
    ''' containing '=' is treated as an ODE system, so "R=ka*t" goes to SyntaxCheckODE, while
    ''' "a*exp(-k*t)" is a plain expression and on failure the caret is placed at the reported
    ''' position pos.
    ''' </summary>
    Private Function VerifyEquationModel() As Boolean
        Dim expr As String = ""
        Dim pos As Integer
        Dim parameters As String = GetParametersString()

        ' An empty or blank formula is rejected before any syntax check.
        If _formulaTextBox.Text.Trim = "" Then
            EvalMessageBox("Missing expression formula", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            _formulaTextBox.Focus()
            Return False
        Else
            If _formulaTextBox.Text.IndexOf("=") >= 0 Then
                If Not Math.SyntaxCheck.SyntaxCheckODE(_formulaTextBox.Text, parameters, expr) Then
                    EvalMessageBox("Failed to compile model: " & expr, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                End If
            Else
                If Not Math.SyntaxCheck.SyntaxCheckExpression(_formulaTextBox.Text, parameters, pos, expr) Then
                    EvalMessageBox("Invalid model formula (" & expr & ")", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    _formulaTextBox.SelectionStart = pos
                    _formulaTextBox.SelectionLength = 0
                    _formulaTextBox.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds a new Model section: Name, Type and EditMode attributes, then Version, Description,
    ''' Expression, ExpressionType and Variable children, in interaction mode Components,
    ''' Interactions, Reactants and Artefacts, and finally parameters and report parameters. DoModal
    ''' calls it only after OK, which is set only when Verify passes.
    ''' </summary>
    Private Function SaveAsXML() As XmlSection
        Dim section As XmlSection
        Dim modelSection As New XmlSection("<Model></Model>")
        Dim reactants As XmlSection
        Dim interactions As XmlSection
        Dim parameters As XmlSection
        Dim artefacts As XmlSection
        Dim reportParameters As ReportParameterListItem
        Dim s, a As XmlSection
        Dim i As Integer
        Dim section_name As String

        modelSection.AddAttribute("Name", _modelNameTextBox.Text.Trim)
        modelSection.AddAttribute("Type", _mode.ToString)
        modelSection.AddAttribute("EditMode", _editingMode.ToString)
        ' Version is written as the constant 1.
        modelSection.AddChildNode("Version", "1", XmlSectionValueNodeType.Element)
        modelSection.AddChildNode("Description", _descriptionTextBox.Text.Trim, XmlSectionValueNodeType.CData)
        If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
            modelSection.AddChildNode("Expression", _formulaTextBox.Text.Trim, XmlSectionValueNodeType.CData)
        End If
        ' Interaction models store the ODE text from the last successful VerifyInteractionModel
        ' and are always tagged as explicit ODE definitions.
        If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
            modelSection.AddChildNode("Expression", _expression, XmlSectionValueNodeType.CData)
        End If
        If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
            modelSection.AddChildNode("ExpressionType", ModelType.OdeExplicitDef.ToString, XmlSectionValueNodeType.Element)
        End If
        If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
            ' Equation models are tagged by whether '=' appears after the formula's first
            ' character: "R=ka*t" becomes an ODE, "a*exp(-k*t)" an expression.
            If _formulaTextBox.Text.IndexOf("=") > 0 Then
                modelSection.AddChildNode("ExpressionType", ModelType.OdeExplicitDef.ToString, XmlSectionValueNodeType.Element)
            Else
                modelSection.AddChildNode("ExpressionType", ModelType.Expression.ToString, XmlSectionValueNodeType.Element)
            End If
        End If
        Select Case _mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                modelSection.AddChildNode("Variable", "t", XmlSectionValueNodeType.Element)
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                modelSection.AddChildNode("Variable", "Conc", XmlSectionValueNodeType.Element)
        End Select
        ' Components lists the complexes that generate a response, the same complexes
        ' GetInteractionModelExpression adds to the total response.
        If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
            section = New XmlSection("<Components></Components>")
            For Each reactant As ReactantItem In _reactants
                If Not TypeOf reactant Is ComplexItem Then Continue For
                Dim complexItem As ComplexItem = CType(reactant, ComplexItem)
                If complexItem.GeneratesResponse Then
                    section.AddChildNode("Component", complexItem.Name, XmlSectionValueNodeType.Element)
                End If
            Next
            modelSection.AddChildSection(section)
            interactions = New XmlSection("<Interactions></Interactions>")
            i = 0
            ' Interactions are numbered from 0 in list order, matching the read loop in
            ' RestoreSettingsInteractionModel; each item writes its own fields.
            For Each interaction As InteractionItem In _interactions
                section_name = "Interaction" + i.ToString
                s = New XmlSection("<" + section_name + "></" + section_name + ">")
                interaction.SaveAsXML(s)
                interactions.AddChildSection(s)
                i += 1
            Next
            modelSection.AddChildSection(interactions)
            reactants = New XmlSection("<Reactants></Reactants>")
            i = 0
            For Each reactant As ReactantItem In _reactants
                section_name = "Reactant" + i.ToString
                s = New XmlSection("<" + section_name + "></" + section_name + ">")
                ' Type attribute by class: analyte and ligand by name, any other reactant is
                ' labelled as a complex.
                If TypeOf reactant Is AnalyteItem Then
                    s.AddAttribute("Type", _ANALYTE)
                Else
                    If TypeOf reactant Is LigandItem Then
                        s.AddAttribute("Type", _LIGAND)
                    Else
                        s.AddAttribute("Type", _COMPLEX)
                    End If
                End If
                reactant.SaveAsXML(s)
                reactants.AddChildSection(s)
                i += 1
            Next
            modelSection.AddChildSection(reactants)
            artefacts = New XmlSection("<Artefacts></Artefacts>")
            If Not _bulk1 Is Nothing Then
                a = New XmlSection("<Bulk1></Bulk1>")
                _bulk1.SaveAsXML(a)
                artefacts.AddChildSection(a)
            End If
            If Not _bulk2 Is Nothing Then
                a = New XmlSection("<Bulk2></Bulk2>")
                _bulk2.SaveAsXML(a)
                artefacts.AddChildSection(a)
            End If
            If Not _drift Is Nothing Then
                a = New XmlSection("<Drift></Drift>")
                _drift.SaveAsXML(a)
                artefacts.AddChildSection(a)
            End If
            modelSection.AddChildSection(artefacts)
        End If

        ' Parameters and report parameters are written for both editing modes.
        _parameters.Save(modelSection)

        reportParameters = New ReportParameterListItem
        Dim name As String
        Dim definition As String
        ' Each stored string is split back at its first '|' into name and definition.
        For Each report As String In _reportParameters
            name = report.Substring(0, report.IndexOf("|"c))
            definition = report.Substring(report.IndexOf("|"c) + 1)
            reportParameters.Add(New ReportParameterItem(name, definition))
        Next
        reportParameters.Save(modelSection)

        Return modelSection
    End Function

    ''' <summary>
    ''' Copies an analyte into the analyte panel. Each optional field ticks its checkbox only when
    ''' non-empty, and the text is set after ticking; unticking clears and disables the box through
    ''' its CheckedChanged handler.
    ''' </summary>
    Private Sub DisplayAnalyte(ByVal analyte As AnalyteItem)
        _concentrationTextBox.Text = analyte.Conc
        If analyte.MassTransfer <> "" Then
            _massTransferCheckBox.Checked = True
            _massTransferTextBox.Text = analyte.MassTransfer
        Else
            _massTransferCheckBox.Checked = False
        End If
        If analyte.MW <> "" Then
            _analyteMolecularWeightCheckBox.Checked = True
            _analyteMolecularWeightTextBox.Text = analyte.MW
        Else
            _analyteMolecularWeightCheckBox.Checked = False
        End If
        If analyte.NoOfBlockedSites <> "" Then
            _noOfblockedSitesCheckBox.Checked = True
            _noOfBlockedSitesTextBox.Text = analyte.NoOfBlockedSites
        Else
            _noOfblockedSitesCheckBox.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Writes the trimmed panel text back into the analyte. Unticked optional boxes are empty, so
    ''' the matching fields become empty strings, which the validators and
    ''' GetInteractionModelExpression read as absent.
    ''' </summary>
    Private Sub StoreAnalyte(ByVal analyte As AnalyteItem)
        analyte.Conc = _concentrationTextBox.Text.Trim
        analyte.MassTransfer = _massTransferTextBox.Text.Trim
        analyte.MW = _analyteMolecularWeightTextBox.Text.Trim
        analyte.NoOfBlockedSites = _noOfBlockedSitesTextBox.Text.Trim
    End Sub

    ''' <summary>
    ''' Same pattern for a ligand: capacity always shown, molecular weight only when set.
    ''' </summary>
    Private Sub DisplayLigand(ByVal ligand As LigandItem)
        _bindingCapacityTextBox.Text = ligand.RMax
        If ligand.MW <> "" Then
            _ligandMolecularWeightCheckBox.Checked = True
            _ligandMolecularWeightTextBox.Text = ligand.MW
        Else
            _ligandMolecularWeightCheckBox.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' RMax and molecular weight are stored trimmed; an unticked weight box gives an empty MW.
    ''' </summary>
    Private Sub StoreLigand(ByVal ligand As LigandItem)
        ligand.RMax = _bindingCapacityTextBox.Text.Trim
        ligand.MW = _ligandMolecularWeightTextBox.Text.Trim
    End Sub

    ''' <summary>
    ''' Shows the response flag and the optional molecular weight of a complex.
    ''' </summary>
    Private Sub DisplayComplex(ByVal complex As ComplexItem)
        _generatesResponseCheckBox.Checked = complex.GeneratesResponse
        If complex.MW <> "" Then
            _complexMolecularWeightCheckBox.Checked = True
            _complexMolecularWeightTextBox.Text = complex.MW
        Else
            _complexMolecularWeightCheckBox.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Stores the response flag and trimmed weight; the flag decides whether this complex enters
    ''' Components and the total response.
    ''' </summary>
    Private Sub StoreComplex(ByVal complex As ComplexItem)
        complex.GeneratesResponse = _generatesResponseCheckBox.Checked
        complex.MW = _complexMolecularWeightTextBox.Text.Trim
    End Sub

    ''' <summary>
    ''' Writes the visible panel into _selectedReactant, picking the store routine by the item's
    ''' class. It must run before the selection changes or validation begins, or the panel edits are
    ''' lost; with no reactant selected it does nothing.
    ''' </summary>
    Private Sub StoreReactant()
        If _selectedReactant Is Nothing Then Return
        If TypeOf _selectedReactant Is AnalyteItem Then
            StoreAnalyte(CType(_selectedReactant, AnalyteItem))
        ElseIf TypeOf _selectedReactant Is LigandItem Then
            StoreLigand(CType(_selectedReactant, LigandItem))
        ElseIf TypeOf _selectedReactant Is ComplexItem Then
            StoreComplex(CType(_selectedReactant, ComplexItem))
        End If
    End Sub

    ''' <summary>
    ''' Finds the first reactant whose Name equals the given text. An empty or unknown name gives
    ''' Nothing, so an interaction control holding a name that no longer exists counts as an empty
    ''' slot in ValidateInteractions.
    ''' </summary>
    Private Function GetReactant(ByVal reactantName As String) As ReactantItem
        If reactantName = "" Then Return Nothing
        For Each reactant As ReactantItem In _reactants
            If reactant.Name = reactantName Then Return reactant
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the semicolon-separated list of allowed names: the independent variable followed by
    ''' each parameter name, for example "t;tOn;tOff" for the default kinetics model, or just "Conc"
    ''' when affinity mode has no parameters.
    ''' </summary>
    Private Function GetParametersString() As String
        Dim parameters As String = ""
        Select Case _mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                parameters = "t"
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                parameters = "Conc"
        End Select
        For Each parameter As TemplateParameterItem In _parameters
            parameters &= ";" & parameter.Name
        Next
        Return parameters
    End Function

    ''' <summary>
    ''' Verifies an interaction model and on success builds its code form into _expression. The
    ''' allowed names are the independent variable, the parameters and the reactant names, e.g.
    ''' "t;tOn;tOff;A;B;AB"; each validator appends any parameter it auto-creates so later checks
    ''' accept it.
    ''' </summary>
    Private Function VerifyInteractionModel() As Boolean
        Dim expr As String = ""
        Dim parameters As String = ""

        ' Saves the visible reactant panel first so validation sees the latest values; clearing
        ' the flag makes AutoCreateNewVar ask again in this pass.
        StoreReactant()
        _autoDefineParameters = False

        ' Update parameters
        parameters = GetParametersString()
        For Each reactant As ReactantItem In _reactants
            parameters &= ";" & reactant.Name
        Next

        ' When a validator fails after auto-creating parameters, the grid is refreshed so the new
        ' rows are visible before returning.
        If Not ValidateInteractions(parameters) Then
            If _autoDefineParameters Then
                UpdateParameters()
            End If
            Return False
        End If

        If Not ValidateReactants(parameters) Then
            If _autoDefineParameters Then
                UpdateParameters()
            End If
            Return False
        End If

        If Not ValidateArtefacts(parameters) Then
            If _autoDefineParameters Then
                UpdateParameters()
            End If
            Return False
        End If

        ' Auto-created parameters always stop verification so their start values and types can be
        ' reviewed on the parameters tab; a second OK then sees those names in the parameter list
        ' and passes this point.
        If _autoDefineParameters Then
            EvalMessageBox("One or more variables were automatically defined and these definitions must be verified manually", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            UpdateParameters()
            _tabControl.SelectedIndex = _TAB_PARAMETERS
            Return False
        End If

        ' Injection properties are recomputed from the validated reactants and artefacts before
        ' the expression is built.
        SetInjectionPropertyOnParameters()

        ' Verify expression, build expression text and code, variable and executable code, report user
        Dim expression As String = GetInteractionModelExpression(True)
        parameters = GetParametersString()
        If Not Math.SyntaxCheck.SyntaxCheckODE(expression, parameters, expr) Then
            EvalMessageBox("Failed to compile model: " & expr, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If

        _expression = expression

        Return True
    End Function

    ' Updates the list of interactions, excluding empty interactions
    Private Function ValidateInteractions(ByRef variables As String) As Boolean
        Dim errorMessage As String = ""
        Dim pos As Integer
        Dim reactant1, reactant2, reactant3 As ReactantItem
        Dim ka, kd As String
        Dim interaction As InteractionItem

        _interactions.Clear()
        For i As Integer = 0 To 4
            Dim control As InteractionControl = GetInteractionControl(i)
            With control
                reactant1 = GetReactant(.R1)
                reactant2 = GetReactant(.R2)
                reactant3 = GetReactant(.R3)
                If reactant1 Is Nothing And reactant2 Is Nothing And reactant3 Is Nothing Then
                    ' Ignore empty reactants
                Else
                    ' Both left-hand slots empty but the right-hand slot filled is incomplete.
                    If (reactant1 Is Nothing) And (reactant2 Is Nothing) Then
                        .R1Focus()
                        EvalMessageBox("Incomplete interaction, at least one left-hand reactant is required", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Return False
                    End If
                    If reactant3 Is Nothing Then
                        .R3Focus()
                        EvalMessageBox("Incomplete interaction, right-hand reactant is required", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Return False
                    End If
                    ' With one left-hand reactant the pair must keep its type, except that an
                    ' analyte must go to a complex: A to AB passes, ligand B to AB fails.
                    If reactant1 Is Nothing Then       ' let reactant1 be non Nothing
                        If (TypeOf reactant2 Is AnalyteItem) And Not TypeOf reactant3 Is ComplexItem Then
                            .R2Focus()
                            EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return False
                        End If
                        If (TypeOf reactant2 Is LigandItem) And Not TypeOf reactant3 Is LigandItem Then
                            .R2Focus()
                            EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return False
                        End If
                        If (TypeOf reactant2 Is ComplexItem) And Not TypeOf reactant3 Is ComplexItem Then
                            .R2Focus()
                            EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return False
                        End If
                    ElseIf reactant2 Is Nothing Then        ' let reactant2 be non Nothing
                        If (TypeOf reactant1 Is AnalyteItem) And Not TypeOf reactant3 Is ComplexItem Then
                            .R1Focus()
                            EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return False
                        End If
                        If (TypeOf reactant1 Is LigandItem) And Not TypeOf reactant3 Is LigandItem Then
                            .R1Focus()
                            EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return False
                        End If
                        If (TypeOf reactant1 Is ComplexItem) And Not TypeOf reactant3 Is ComplexItem Then
                            .R1Focus()
                            EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return False
                        End If
                    Else
                        ' A ligand on the right is allowed only for dimerisation, where both left
                        ' slots name the same ligand, e.g. B + B to B2 when B2 is a ligand.
                        If TypeOf reactant3 Is LigandItem Then
                            If (TypeOf reactant1 Is LigandItem) And (TypeOf reactant2 Is LigandItem) And (reactant1.Name = reactant2.Name) Then
                            Else
                                .R3Focus()
                                EvalMessageBox("Invalid interaction, right-hand side mustn't be a ligand unless dimerisation", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                Return False
                            End If
                        ElseIf Not TypeOf reactant3 Is ComplexItem Then
                            .R3Focus()
                            EvalMessageBox("Invalid interaction, right-hand side mustn't be a " & reactant3.ReactType.ToLower() & " when defining a full interaction", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Return False
                        Else
                            ' Two analytes on the left are rejected.
                            If TypeOf reactant1 Is AnalyteItem Then
                                If TypeOf reactant2 Is AnalyteItem Then
                                    .R2Focus()
                                    EvalMessageBox("Invalid interaction, two analytes are not allowed as left-hand side", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                    Return False
                                End If
                            ElseIf TypeOf reactant2 Is AnalyteItem Then
                                If TypeOf reactant1 Is AnalyteItem Then
                                    .R2Focus()
                                    EvalMessageBox("Invalid interaction, two analytes are not allowed as left-hand side", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                    Return False
                                End If
                            Else
                                ' Without any analyte, the left side must pair a complex with a
                                ' ligand or repeat the same reactant, so AB + B to ABB passes
                                ' while two different ligands fail.
                                If ((TypeOf reactant1 Is ComplexItem) And (TypeOf reactant2 Is LigandItem)) _
                                    OrElse ((TypeOf reactant2 Is ComplexItem) And (TypeOf reactant1 Is LigandItem)) _
                                    OrElse (reactant1.Name = reactant2.Name) Then
                                Else
                                    .R1Focus()
                                    EvalMessageBox("Invalid interaction, different types of reactants required", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                    Return False
                                End If
                            End If
                        End If
                    End If
                End If

                If reactant1 Is Nothing And reactant2 Is Nothing And reactant3 Is Nothing Then
                    ' Ignore empty interaction (no reactants)

                Else

                    ' ka must be non-empty. If it is not a valid expression over the current
                    ' names, AutoCreateNewVar may turn a bare name into a fitted global positive
                    ' parameter starting at 1e5 and append it to variables; otherwise the caret
                    ' goes to the error position, and with no error text only the focus moves.
                    ka = .ka
                    If ka = "" Then
                        .kaFocus(-1)
                        EvalMessageBox("Missing rate constant", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Return False
                    End If
                    If Not ModelEditHelp.ValidateExpr(ka, variables, errorMessage, pos) Then
                        ' Check if variable type, error return value from validateExpression
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(ka, Math.ParameterFit.Global, True, "1e5", "Association rate constant") Then
                            variables &= ";" & ka
                        Else
                            If errorMessage <> "" Then
                                .kaFocus(pos)
                                EvalMessageBox("Invalid rate constant: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Else
                                .kaFocus(-1)
                            End If
                            Return False
                        End If
                    End If

                    ' kd follows the same rule, with an auto-created start value of 1e-2.
                    kd = .kd
                    If kd = "" Then
                        .kdFocus(-1)
                        EvalMessageBox("Missing rate constant", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Return False
                    End If
                    If Not ModelEditHelp.ValidateExpr(kd, variables, errorMessage, pos) Then
                        If AutoCreateNewVar(kd, Math.ParameterFit.Global, True, "1e-2", "Dissociation rate constant") Then
                            variables &= ";" & kd
                        Else
                            If errorMessage <> "" Then
                                .kdFocus(pos)
                                EvalMessageBox("Invalid rate constant: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            Else
                                .kdFocus(-1)
                            End If
                            Return False
                        End If
                    End If

                    ' Stores the control's raw text, including an empty slot name for a
                    ' two-reactant interaction.
                    interaction = New InteractionItem(.R1, .R2, .R3, .ka, .kd)
                    _interactions.Add(interaction)
                End If
            End With
        Next

        ' Five empty slots, or slots with no resolvable names, fail here.
        If _interactions.Count = 0 Then
            EvalMessageBox("At least one interaction must be specified", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks every reactant's expressions against the allowed names, auto-creating bare names if
    ''' the user agrees: analyte concentration (required, constant), mass transfer (global,
    ''' positive), molecular weights and blocked sites (constant), ligand capacity RMax (required,
    ''' global, positive, start YMax-YMin). On failure the reactant is selected in the list box
    ''' before the offending box gets focus.
    ''' </summary>
    Private Function ValidateReactants(ByRef variables As String) As Boolean
        Dim errorMessage As String = ""
        Dim pos As Integer
        Dim analyte As AnalyteItem
        Dim ligand As LigandItem
        Dim complex As ComplexItem

        For Each reactant As ReactantItem In _reactants
            If TypeOf reactant Is AnalyteItem Then
                analyte = CType(reactant, AnalyteItem)
                ' Conc is required for every analyte, even one that no interaction uses.
                If analyte.Conc = "" Then
                    _tabControl.SelectedIndex = _TAB_INTERACTION
                    ' When this changes the selection, SelectedIndexChanged stores the current
                    ' panel and displays this reactant, so the focused box shows the failing
                    ' value.
                    _reactantsListBox.SelectedItem = reactant
                    _concentrationTextBox.Focus()
                    EvalMessageBox("Missing constant", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                Else
                    If Not ModelEditHelp.ValidateExpr(analyte.Conc, variables, errorMessage, pos) Then
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(analyte.Conc, Math.ParameterFit.Constant, False, "", "Analyte concentration") Then
                            variables &= ";" & analyte.Conc
                        Else
                            _tabControl.SelectedIndex = _TAB_INTERACTION
                            _reactantsListBox.SelectedItem = reactant
                            _concentrationTextBox.Focus()
                            If errorMessage <> "" Then
                                ' Length is cleared before SelectionStart moves, leaving a caret
                                ' at the reported error offset.
                                _concentrationTextBox.SelectionLength = 0
                                _concentrationTextBox.SelectionStart = pos
                                EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            End If
                            Return False
                        End If
                    End If
                End If

                ' Optional fields are checked only when non-empty.
                If analyte.MassTransfer <> "" Then
                    If Not ModelEditHelp.ValidateExpr(analyte.MassTransfer, variables, errorMessage, pos) Then
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(analyte.MassTransfer, Math.ParameterFit.Global, True, "", "") Then
                            variables &= ";" & analyte.MassTransfer
                        Else
                            _tabControl.SelectedIndex = _TAB_INTERACTION
                            _reactantsListBox.SelectedItem = reactant
                            _massTransferTextBox.Focus()
                            If errorMessage <> "" Then
                                _massTransferTextBox.SelectionLength = 0
                                _massTransferTextBox.SelectionStart = pos
                                EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            End If
                            Return False
                        End If
                    End If
                End If
                If analyte.MW <> "" Then
                    If Not ModelEditHelp.ValidateExpr(analyte.MW, variables, errorMessage, pos) Then
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(analyte.MW, Math.ParameterFit.Constant, False, "", "") Then
                            variables &= ";" & analyte.MW
                        Else
                            _tabControl.SelectedIndex = _TAB_INTERACTION
                            _reactantsListBox.SelectedItem = reactant
                            _analyteMolecularWeightTextBox.Focus()
                            If errorMessage <> "" Then
                                _analyteMolecularWeightTextBox.SelectionLength = 0
                                _analyteMolecularWeightTextBox.SelectionStart = pos
                                EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            End If
                            Return False
                        End If
                    End If
                End If

                If analyte.NoOfBlockedSites <> "" Then
                    If Not ModelEditHelp.ValidateExpr(analyte.NoOfBlockedSites, variables, errorMessage, pos) Then
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(analyte.NoOfBlockedSites, Math.ParameterFit.Constant, False, "", "") Then
                            variables &= ";" & analyte.NoOfBlockedSites
                        Else
                            _tabControl.SelectedIndex = _TAB_INTERACTION
                            _reactantsListBox.SelectedItem = reactant
                            _noOfBlockedSitesTextBox.Focus()
                            If errorMessage <> "" Then
                                _noOfBlockedSitesTextBox.SelectionLength = 0
                                _noOfBlockedSitesTextBox.SelectionStart = pos
                                EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            End If
                            Return False
                        End If
                    End If
                End If

            ElseIf TypeOf reactant Is LigandItem Then
                ligand = CType(reactant, LigandItem)
                ' Every ligand needs a binding capacity.
                If ligand.RMax = "" Then
                    _tabControl.SelectedIndex = _TAB_INTERACTION
                    _reactantsListBox.SelectedItem = reactant
                    _bindingCapacityTextBox.Focus()
                    EvalMessageBox("Missing constant", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                Else
                    If Not ModelEditHelp.ValidateExpr(ligand.RMax, variables, errorMessage, pos) Then
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(ligand.RMax, Math.ParameterFit.Global, True, "YMax-YMin", "Binding capacity") Then
                            variables &= ";" & ligand.RMax
                        Else
                            _tabControl.SelectedIndex = _TAB_INTERACTION
                            _reactantsListBox.SelectedItem = reactant
                            _bindingCapacityTextBox.Focus()
                            If errorMessage <> "" Then
                                _bindingCapacityTextBox.SelectionLength = 0
                                _bindingCapacityTextBox.SelectionStart = pos
                                EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            End If
                            Return False
                        End If
                    End If
                End If
                If ligand.MW <> "" Then
                    If Not ModelEditHelp.ValidateExpr(ligand.MW, variables, errorMessage, pos) Then
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(ligand.MW, Math.ParameterFit.Constant, False, "", "") Then
                            variables &= ";" & ligand.MW
                        Else
                            _tabControl.SelectedIndex = _TAB_INTERACTION
                            _reactantsListBox.SelectedItem = reactant
                            _ligandMolecularWeightTextBox.Focus()
                            If errorMessage <> "" Then
                                _ligandMolecularWeightTextBox.SelectionLength = 0
                                _ligandMolecularWeightTextBox.SelectionStart = pos
                                EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            End If
                            Return False
                        End If
                    End If
                End If
            ElseIf TypeOf reactant Is ComplexItem Then
                ' Complexes have only the optional molecular weight to check.
                complex = CType(reactant, ComplexItem)
                If complex.MW <> "" Then
                    If Not ModelEditHelp.ValidateExpr(complex.MW, variables, errorMessage, pos) Then
                        ' pos <> 0 indicates syntax error
                        If AutoCreateNewVar(complex.MW, Math.ParameterFit.Constant, False, "", "") Then
                            variables &= ";" & complex.MW
                        Else
                            _tabControl.SelectedIndex = _TAB_INTERACTION
                            _reactantsListBox.SelectedItem = reactant
                            _complexMolecularWeightTextBox.Focus()
                            If errorMessage <> "" Then
                                _complexMolecularWeightTextBox.SelectionLength = 0
                                _complexMolecularWeightTextBox.SelectionStart = pos
                                EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                            End If
                            Return False
                        End If
                    End If
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the three artefact fields from the checkboxes; all are cleared first so an
    ''' unchecked box removes its artefact. Bulk responses use ValidateBulk and drift is checked
    ''' inline with the same rules; bare undefined names become local parameters starting at 0.
    ''' </summary>
    Private Function ValidateArtefacts(ByRef variables As String) As Boolean
        Dim errorMessage As String = ""
        Dim pos As Integer
        Dim artefact As ArtefactItem = Nothing
        _bulk1 = Nothing
        _bulk2 = Nothing
        _drift = Nothing
        If _refractiveIndex1CheckBox.Checked() Then
            ' ValidateBulk assigns a new ArtefactItem to artefact on success, so reusing the
            ' variable for the second bulk term leaves _bulk1 unchanged.
            If Not ValidateBulk(_response1TextBox, variables, artefact) Then
                Return False
            Else
                _bulk1 = artefact
            End If
        End If
        If _refractiveIndex2CheckBox.Checked() Then
            If Not ValidateBulk(_response2TextBox, variables, artefact) Then
                Return False
            Else
                _bulk2 = artefact
            End If
        End If
        If _driftCheckBox.Checked() Then
            Dim expr As String = _driftTextBox.Text.Trim
            If expr = "" Then
                _tabControl.SelectedIndex = _TAB_INTERACTION
                _driftTextBox.Focus()
                EvalMessageBox("Missing constant", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return False
            Else
                If Not ModelEditHelp.ValidateExpr(expr, variables, errorMessage, pos) Then
                    ' pos <> 0 indicates syntax error
                    If AutoCreateNewVar(expr, Math.ParameterFit.Local, False, "0", "") Then
                        variables &= ";" & expr
                    Else
                        _tabControl.SelectedIndex = _TAB_INTERACTION
                        _driftTextBox.Focus()
                        If errorMessage <> "" Then
                            _driftTextBox.SelectionLength = 0
                            _driftTextBox.SelectionStart = pos
                            EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        End If
                        Return False
                    End If
                End If
                _drift = New ArtefactItem(expr)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Validates one bulk response text box: required when its checkbox is ticked, and either a
    ''' valid expression or a bare name auto-created as a local parameter starting at 0. On success
    ''' artefact receives a new item with the trimmed text.
    ''' </summary>
    Private Function ValidateBulk(ByVal responseTextBox As TextBox, ByRef variables As String, ByRef artefact As ArtefactItem) As Boolean
        Dim errorMessage As String = ""
        Dim pos As Integer
        Dim expr As String
        expr = responseTextBox.Text.Trim
        If expr = "" Then
            _tabControl.SelectedIndex = _TAB_INTERACTION
            responseTextBox.Focus()
            EvalMessageBox("Missing constant", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        Else
            If Not ModelEditHelp.ValidateExpr(expr, variables, errorMessage, pos) Then
                ' pos <> 0 indicates syntax error
                If AutoCreateNewVar(expr, Math.ParameterFit.Local, False, "0", "") Then
                    variables &= ";" & expr
                Else
                    _tabControl.SelectedIndex = _TAB_INTERACTION
                    responseTextBox.Focus()
                    If errorMessage <> "" Then
                        responseTextBox.SelectionLength = 0
                        responseTextBox.SelectionStart = pos
                        EvalMessageBox("Invalid expression: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    End If
                    Return False
                End If
            End If
            artefact = New ArtefactItem(expr)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Resets every parameter to Always, then narrows those used by analyte concentrations and the
    ''' first bulk term to OnlyAss and those in the second bulk term to OnlyDiss. Later calls win,
    ''' so a name used by both a concentration and the second bulk term ends as OnlyDiss; drift
    ''' leaves its parameters at Always.
    ''' </summary>
    Private Sub SetInjectionPropertyOnParameters()
        For Each parameter As TemplateParameterItem In _parameters
            parameter.SetInjectionProperty(EnumsAndHelp.PrmInjection.Always)
        Next
        For Each reactant As ReactantItem In _reactants
            If TypeOf reactant Is AnalyteItem Then
                Dim analyte As AnalyteItem = CType(reactant, AnalyteItem)
                SetInjectionPropertyOnParameters(EnumsAndHelp.PrmInjection.OnlyAss, analyte.Conc)
            End If
        Next
        If Not _bulk1 Is Nothing Then
            SetInjectionPropertyOnParameters(EnumsAndHelp.PrmInjection.OnlyAss, _bulk1.Artefact)
        End If
        If Not _bulk2 Is Nothing Then
            SetInjectionPropertyOnParameters(EnumsAndHelp.PrmInjection.OnlyDiss, _bulk2.Artefact)
        End If
    End Sub

    ''' <summary>
    ''' Finds the variable names in one expression with the expression evaluator and gives the
    ''' matching parameter, compared without case, the requested injection property; for a
    ''' concentration "c0*2" the parameter c0 is changed. Names with no matching parameter are
    ''' ignored.
    ''' </summary>
    Private Sub SetInjectionPropertyOnParameters(ByVal injectionProperty As EnumsAndHelp.PrmInjection, ByVal expression As String)
        Dim evaluator As New Solrato.Math.ExpressionEvaluator.ExpressionEvaluator
        Dim unknownVariables As New StringCollection
        Dim s As String
        s = expression
        evaluator.FindUnknownFunctionsAndVariables(s, Nothing, unknownVariables)
        For Each s In unknownVariables
            For Each parameter As TemplateParameterItem In _parameters
                If String.Equals(parameter.Name, s, StringComparison.InvariantCultureIgnoreCase) Then
                    parameter.SetInjectionProperty(injectionProperty)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the model text: the total response, then when code is True one "$k=rate;" entry per
    ''' interaction, then "Name=derivative|initial value;" for each reactant needing a rate
    ''' equation. With code True the derivatives refer to interaction k as $k; with code False each
    ''' rate is inlined, which the rate equation view uses.
    ''' </summary>
    Private Function GetInteractionModelExpression(ByVal code As Boolean) As String
        Dim reactant1, reactant2, reactant3 As ReactantItem
        Dim result(_interactions.Count - 1), concentration(_reactants.Count - 1) As String
        Dim ka, kd As String
        Dim tmp As String
        Dim reactant As ReactantItem
        ' Starting terms per reactant slot: an analyte with mass transfer gets the transport term
        ' MT*(Conc-Name), every non-analyte starts at "0", and an analyte without mass transfer
        ' gets no starting text.
        For i As Integer = 0 To _reactants.Count - 1
            reactant = CType(_reactants(i), ReactantItem)
            If TypeOf (reactant) Is AnalyteItem Then
                Dim analyte As AnalyteItem = CType(reactant, AnalyteItem)
                If analyte.MassTransfer <> "" Then
                    If code Then
                        concentration(i) = ModelEditHelp.AddParenthesis(analyte.MassTransfer) & "*(" & ModelEditHelp.AddParenthesis(analyte.Conc) & "-" & analyte.Name & ")"
                    Else
                        concentration(i) = ModelEditHelp.AddParenthesis(analyte.MassTransfer) & "*(" & ModelEditHelp.AddParenthesis(analyte.Conc) & "-" & analyte.Name & ")"
                    End If
                End If
            Else
                concentration(i) = "0"
            End If
        Next
        For i As Integer = 0 To _interactions.Count - 1
            Dim interaction As InteractionItem = CType(_interactions(i), InteractionItem)
            reactant1 = GetReactant(interaction.R1)
            reactant2 = GetReactant(interaction.R2)
            reactant3 = GetReactant(interaction.R3)
            ka = ""
            ' ka is multiplied by each left-hand reactant's expression, once only when both slots
            ' name the same reactant; kd is multiplied by the right-hand reactant.
            If interaction.ka <> "" Then
                ka = ModelEditHelp.AddParenthesis(interaction.ka)
                If (interaction.R1 <> "") And (interaction.R2 <> "") Then
                    If interaction.R1 = interaction.R2 Then
                        ka &= "*" & reactant1.GetExpr(code)
                    Else
                        ka &= "*" & reactant1.GetExpr(code) & "*" & reactant2.GetExpr(code)
                    End If
                Else
                    If interaction.R1 <> "" Then
                        ka &= "*" & reactant1.GetExpr(code)
                    Else
                        If interaction.R2 <> "" Then
                            ka &= "*" & reactant2.GetExpr(code)
                        End If
                    End If
                End If
            End If
            kd = ""
            If interaction.kd <> "" Then
                kd = ModelEditHelp.AddParenthesis(interaction.kd) & "*" & reactant3.GetExpr(code)
            End If
            ' In code form result(i) holds the placeholder $i+1 while the derivatives are built
            ' and is replaced by the real rate further down.
            If code Then
                result(i) = "$" & CStr(i + 1)
            Else
                If ka <> "" And kd <> "" Then
                    result(i) = ka & " - " & kd
                ElseIf ka <> "" Then
                    result(i) = ka
                ElseIf kd <> "" Then
                    result(i) = kd
                End If
            End If
            ' Each left-hand complex or ligand loses (rate), as does an analyte with mass
            ' transfer; ligand terms may also be divided by a molecular weight and scaled by an
            ' analyte's blocked sites. For A + B to AB in code form, B collects "0 - ($1)".
            If interaction.R1 <> "" Then
                tmp = ""
                If TypeOf reactant1 Is ComplexItem Then
                    tmp = " - (" & result(i) & ")"
                ElseIf TypeOf reactant1 Is LigandItem Then
                    tmp = " - (" & result(i) & ")"
                    If interaction.R2 <> "" Then
                        If reactant1.MW <> "" Then
                            tmp &= "/" & ModelEditHelp.AddParenthesis(reactant2.MW)
                        End If
                        If TypeOf reactant2 Is AnalyteItem Then
                            Dim analyte As AnalyteItem = CType(reactant2, AnalyteItem)
                            If analyte.NoOfBlockedSites <> "" Then
                                tmp &= "*" & ModelEditHelp.AddParenthesis(analyte.NoOfBlockedSites)
                            End If
                        End If
                    End If
                ElseIf TypeOf reactant1 Is AnalyteItem Then
                    Dim analyte As AnalyteItem = CType(reactant1, AnalyteItem)
                    If analyte.MassTransfer <> "" Then
                        tmp = " - (" & result(i) & ")"
                    End If
                End If
                ' IndexOf gives the reactant's slot in concentration, which follows _reactants
                ' order.
                concentration(_reactants.IndexOf(reactant1)) &= tmp
            End If
            If interaction.R2 <> "" Then
                tmp = ""
                If TypeOf reactant2 Is ComplexItem Then
                    tmp = " - (" & result(i) & ")"
                ElseIf TypeOf reactant2 Is LigandItem Then
                    tmp = " - (" & result(i) & ")"
                    If interaction.R1 <> "" Then
                        If reactant2.MW <> "" Then
                            tmp &= "/" & ModelEditHelp.AddParenthesis(reactant1.MW)
                        End If
                        If TypeOf reactant1 Is AnalyteItem Then
                            Dim analyte As AnalyteItem = CType(reactant1, AnalyteItem)
                            If analyte.NoOfBlockedSites <> "" Then
                                tmp &= "*" & ModelEditHelp.AddParenthesis(analyte.NoOfBlockedSites)
                            End If
                        End If
                    End If
                ElseIf TypeOf reactant2 Is AnalyteItem Then
                    Dim analyte As AnalyteItem = CType(reactant2, AnalyteItem)
                    If analyte.MassTransfer <> "" Then
                        tmp = " - (" & result(i) & ")"
                    End If
                End If
                concentration(_reactants.IndexOf(reactant2)) &= tmp
            End If
            ' A non-analyte right-hand reactant gains (rate): for the same example AB collects "0
            ' + ($1)".
            If interaction.R3 <> "" Then
                If Not TypeOf reactant3 Is AnalyteItem Then
                    concentration(_reactants.IndexOf(reactant3)) &= " + (" & result(i) & ")"
                End If
            End If
            If code Then
                If ka <> "" And kd <> "" Then
                    result(i) = ka & " - " & kd
                ElseIf ka <> "" Then
                    result(i) = ka
                ElseIf kd <> "" Then
                    result(i) = kd
                End If
            End If
        Next
        ' Total response: "0" plus each responding complex and any artefact expressions, e.g. "0 +
        ' AB;" for the default model when AB generates a response.
        tmp = "0"
        For i As Integer = 0 To _reactants.Count - 1
            If TypeOf _reactants(i) Is ComplexItem Then
                Dim complex As ComplexItem = CType(_reactants(i), ComplexItem)
                If complex.GeneratesResponse Then
                    tmp &= " + " & complex.Name
                End If
            End If
        Next
        If Not _bulk1 Is Nothing Then
            tmp &= " + " & _bulk1.GetExpr(code)
        End If
        If Not _bulk2 Is Nothing Then
            tmp &= " + " & _bulk2.GetExpr(code)
        End If
        If Not _drift Is Nothing Then
            tmp &= " + " & _drift.GetExpr(code)
        End If
        tmp &= ";"

        ' Rate definitions follow the response, e.g. "$1=" followed by the ka term minus the kd
        ' term.
        If code Then
            For i As Integer = 0 To _interactions.Count - 1
                tmp &= "$" & CStr(i + 1) & "=" & result(i) & ";"
            Next
        End If

        ' NeedsRateEq decides which reactants get an equation; the initial value after '|' comes
        ' from InitVal.
        For i As Integer = 0 To _reactants.Count - 1
            reactant = CType(_reactants(i), ReactantItem)
            If Not reactant.NeedsRateEq Then Continue For
            tmp &= reactant.Name & "=" & concentration(i) & "|" & reactant.InitVal & ";"
        Next

        Return tmp
    End Function

    ''' <summary>
    ''' Turns an undefined bare name into a new parameter; text that is not a plain variable name
    ''' returns False. The yes/no question is asked until the user agrees once in a verification
    ''' pass, and answering No leaves the flag off so the next undefined name asks again. A True
    ''' result sets _autoDefineParameters, which later makes VerifyInteractionModel stop for review.
    ''' </summary>
    Private Function AutoCreateNewVar(ByVal name As String, ByVal fit As Math.ParameterFit, ByVal positive As Boolean, _
                                      ByVal startValue As String, ByVal description As String) As Boolean
        Dim parameter As TemplateParameterItem
        If Not ModelEditHelp.IsVarName(name) Then Return False
        If Not _autoDefineParameters Then
            If EvalMessageBox("Undefined variable(s) found. Do you want to automatically define variable(s)?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                Return False
            End If
        End If
        _autoDefineParameters = True
        parameter = New TemplateParameterItem(name, fit, positive, startValue, _
                                              EnumsAndHelp.PrmFormat.Unknown, "", EnumsAndHelp.PrmInjection.Always, True)
        parameter.Description = description
        _parameters.Add(parameter)
        Return True
    End Function

    ''' <summary>
    ''' Affinity mode always uses the affinity equation topic; kinetics picks the equation or
    ''' interaction topic by editing mode. The help button passes True, every other caller False.
    ''' </summary>
    Private Sub ShowHelpTopic(ByVal openIfClosed As Boolean)
        Dim topic As EnumsAndHelp.HelpTopic
        If _mode = EnumsAndHelp.KineticsAffinityMode.Affinity Then
            topic = EnumsAndHelp.HelpTopic.EditEquationModelAffinity
        ElseIf _mode = EnumsAndHelp.KineticsAffinityMode.Kinetics Then
            If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
                topic = EnumsAndHelp.HelpTopic.EditEquationModelKinetics
            ElseIf _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
                topic = EnumsAndHelp.HelpTopic.EditInteractionModel
            End If
        End If
        KineticsAffinity.ShowHelpTopic(Me, topic, openIfClosed)
    End Sub

#End Region ' Form Controls and Initialization

#Region " Member Functions "

    ''' <summary>
    ''' Switching reactants first stores the visible panel into the previously selected item, then
    ''' shows only the panel matching the new item's class and fills it. _selectedReactant changes
    ''' last so StoreReactant wrote to the old item; with no selection no panel branch runs and it
    ''' becomes Nothing.
    ''' </summary>
    Private Sub _reactantsListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _reactantsListBox.SelectedIndexChanged
        Dim reactant As ReactantItem

        Try
            'Store current settings
            StoreReactant()
            'Get new reactant
            reactant = CType(_reactantsListBox.SelectedItem, ReactantItem)
            ' Dipslay new reactant
            _reactantsGroupBox.SuspendLayout()
            If TypeOf reactant Is AnalyteItem Then
                _analytePanel.Visible = True
                _analytePanel.Enabled = True
                _ligandPanel.Visible = False
                _ligandPanel.Enabled = False
                _complexPanel.Visible = False
                _complexPanel.Enabled = False
                DisplayAnalyte(CType(reactant, AnalyteItem))
            ElseIf TypeOf reactant Is LigandItem Then
                _analytePanel.Visible = False
                _analytePanel.Enabled = False
                _ligandPanel.Visible = True
                _ligandPanel.Enabled = True
                _complexPanel.Visible = False
                _complexPanel.Enabled = False
                DisplayLigand(CType(reactant, LigandItem))
            ElseIf TypeOf reactant Is ComplexItem Then
                _analytePanel.Visible = False
                _analytePanel.Enabled = False
                _ligandPanel.Visible = False
                _ligandPanel.Enabled = False
                _complexPanel.Visible = True
                _complexPanel.Enabled = True
                DisplayComplex(CType(reactant, ComplexItem))
            End If
            _reactantsGroupBox.ResumeLayout()
            _selectedReactant = reactant
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles both Add and Edit. Add builds a blank constant parameter; Edit takes the item behind
    ''' the current row, row r being item r-1. The dialog receives that parameter, and on OK Add
    ''' appends it while Edit puts it back at its old index before the grid is rebuilt.
    ''' </summary>
    Private Sub ParameterButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _editParameterButton.Click, _addParameterButton.Click
        Dim parameter As TemplateParameterItem = Nothing
        Dim index As Integer
        Dim dlgParaSettings As ParameterSettingsDialog
        Try
            If sender Is _addParameterButton Then
                parameter = New TemplateParameterItem("", Math.ParameterFit.Constant, False, _
                                      "", EnumsAndHelp.PrmFormat.Unknown, "", EnumsAndHelp.PrmInjection.Always, True)
            End If
            If sender Is _editParameterButton Then
                Dim row As Integer = _parameterGrid.CurrentCell.RowIndex
                ' Row 0 is the header and rows past the list have no parameter, so the click is
                ' ignored.
                If (row < 1) Or (row > _parameters.Count) Then Exit Sub
                parameter = _parameters.Item(row - 1)
                index = _parameters.IndexOf(parameter)
            End If
            dlgParaSettings = New ParameterSettingsDialog
            If dlgParaSettings.DoModal(Me, parameter, _mode) = System.Windows.Forms.DialogResult.OK Then
                If sender Is _addParameterButton Then
                    _parameters.Add(parameter)
                End If
                If sender Is _editParameterButton Then
                    _parameters.RemoveAt(index)
                    _parameters.Insert(index, parameter)
                End If
                UpdateParameters()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelpTopic(False)
        End Try

    End Sub

    ''' <summary>
    ''' Collects the parameters behind all selected rows first, then removes them by object after
    ''' one confirmation, so removals do not shift the row-to-item mapping during collection. Rows 2
    ''' to 3 selected give items 1 and 2; with nothing selected the plural question appears and Yes
    ''' removes nothing.
    ''' </summary>
    Private Sub _deleteParameterButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _deleteParameterButton.Click
        Dim msg As String
        Dim list As ArrayList
        Dim parameter As TemplateParameterItem
        Try
            list = New ArrayList
            For Each region As GridRangeInfo In _parameterGrid.Selections.GetSelectedRows(False, False)
                For row As Integer = region.Top To region.Bottom
                    list.Add(_parameters.Item(row - 1))
                Next
            Next
            If list.Count = 1 Then
                parameter = CType(list(0), TemplateParameterItem)
                msg = "Do you want to remove parameter '" & parameter.Name & "'?"
            Else
                msg = "Do you want to remove the selected parameters?"
            End If
            If EvalMessageBox(msg, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                ' The user selected Yes
                For Each parameter In list
                    _parameters.Remove(parameter)
                Next
                UpdateParameters()
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelpTopic(False)
        End Try
    End Sub

    ''' <summary>
    ''' DialogResult is set only when Verify passes, which closes the modal dialog; otherwise the
    ''' dialog stays open with focus on the failing control.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Verify() Then
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelpTopic(False)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel closes without building a section, so DoModal leaves the caller's section unchanged.
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes upper-cased reactant and parameter names to the new-reactant dialog, which fills
    ''' reactant on OK. The new item is then added, the list re-sorted, the interaction lists
    ''' refreshed while keeping entries, and the item selected so its panel appears.
    ''' </summary>
    Private Sub _newReactantButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newReactantButton.Click
        Dim reactant As ReactantItem = Nothing
        Dim currentNames As StringCollection
        Dim existingReactant As ReactantItem
        Dim currentParameters As StringCollection
        Try
            currentNames = New StringCollection()
            For Each existingReactant In _reactants
                currentNames.Add(existingReactant.Name.ToUpper)
            Next
            currentParameters = New StringCollection()
            For Each parameter As TemplateParameterItem In _parameters
                currentParameters.Add(parameter.Name.ToUpper)
            Next
            Dim dlgNewReactant As NewReactantDialog = New NewReactantDialog
            If dlgNewReactant.DoModal(Me, reactant, currentNames, currentParameters) = System.Windows.Forms.DialogResult.OK Then
                _reactants.Add(reactant)
                _reactants.Sort()
                UpdateInteractionCombos()
                UpdateReactants()
                _reactantsListBox.SelectedItem = reactant
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelpTopic(False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected reactant after confirmation and refreshes the interaction lists and the
    ''' list box; interactions still naming it resolve to Nothing in validation. The first remaining
    ''' reactant is then selected, or none when the list is empty.
    ''' </summary>
    Private Sub _deleteReactantButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteReactantButton.Click
        Dim reactant As ReactantItem
        Try
            reactant = CType(_reactantsListBox.SelectedItem, ReactantItem)
            If EvalMessageBox("Do you want to remove reactant '" & reactant.Name & "'?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                _reactants.Remove(reactant)
                UpdateInteractionCombos()
                UpdateReactants()
                If _reactants.Count = 0 Then
                    _reactantsListBox.SelectedIndex = -1
                Else
                    _reactantsListBox.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelpTopic(False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the model as readable rate equations. VerifyInteractionModel runs first, so any
    ''' failure or auto-definition stops here. The text lists each analyte's concentration, then for
    ''' every rate equation its initial value and derivative, then the total response, using the
    ''' inlined form from GetInteractionModelExpression(False).
    ''' </summary>
    Private Sub _rateEqsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _rateEqsButton.Click
        Dim result2, expr, name, eq As String
        Dim analyte As AnalyteItem
        Dim formula As String
        Dim rateEqsDialog As RateEquationsDialog

        Try
            If Not VerifyInteractionModel() Then
                Return
            End If
            result2 = ""
            For Each reactant As ReactantItem In _reactants
                If TypeOf reactant Is AnalyteItem Then
                    analyte = CType(reactant, AnalyteItem)
                    If analyte.MassTransfer <> "" Then
                        ' Analytes with mass transfer are labelled as the solution concentration,
                        ' e.g. "A(solution) = Conc".
                        name = analyte.Name & "(solution)"
                    Else
                        name = analyte.Name
                    End If
                    result2 &= name & " = " & analyte.Conc & vbCrLf
                End If
            Next
            result2 &= vbCrLf
            expr = GetInteractionModelExpression(False)
            ' The response is the text before the first ';'; a leading "0" and then a leading "+"
            ' are stripped, so "0 + AB" shows as "AB".
            formula = expr.Substring(0, expr.IndexOf(";"))
            If formula.Substring(0, 1) = "0" Then
                formula = formula.Substring(1).Trim
            End If
            If (formula <> "") Then
                If formula.Substring(0, 1) = "+" Then
                    formula = formula.Substring(1).Trim
                End If
            End If
            expr = expr.Substring(expr.IndexOf(";") + 1)
            ' Each remaining entry is "Name=derivative|initial"; the name ends at the first '='
            ' and the derivative runs to '|'. The same stripping turns "0 - (x)" into "- (x)" and
            ' "0 + (x)" into "(x)".
            For Each _eq As String In expr.Split(";"c)
                If _eq <> "" Then
                    name = _eq.Substring(0, _eq.IndexOf("="))
                    eq = _eq.Substring(_eq.IndexOf("=") + 1, _eq.IndexOf("|") - _eq.IndexOf("=") - 1)
                    If eq.Substring(0, 1) = "0" Then
                        eq = eq.Substring(1).Trim
                    End If
                    If eq <> "" AndAlso eq.Substring(0, 1) = "+" Then
                        eq = eq.Substring(1).Trim
                    End If
                    expr = _eq.Substring(_eq.IndexOf("|") + 1)
                    result2 &= name & "[0] = " & expr
                    result2 &= vbCrLf & "d" & name & "/dt = " & eq
                    result2 &= vbCrLf & vbCrLf
                End If
            Next
            expr = result2 & "Total response:" & vbCrLf & formula
            rateEqsDialog = New RateEquationsDialog
            ' The dialog title is the model name, or "Rate Equations" when the name box is blank.
            If _modelNameTextBox.Text.Trim = "" Then
                rateEqsDialog.DoModal(Me, "Rate Equations", expr)
            Else
                rateEqsDialog.DoModal(Me, _modelNameTextBox.Text.Trim, expr)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            ShowHelpTopic(False)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(True)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the current cell with the grid's alpha-blend selection colour on every draw, so the
    ''' current cell of the read-only grid stays highlighted; the brush is disposed after each use.
    ''' </summary>
    Private Sub _parameterGrid_CellDrawn(ByVal sender As Object, ByVal e As GridDrawCellEventArgs) Handles _parameterGrid.CellDrawn
        Dim gridCurrentCell As GridCurrentCell = _parameterGrid.CurrentCell
        Try
            If e.ColIndex = gridCurrentCell.ColIndex AndAlso e.RowIndex = gridCurrentCell.RowIndex Then
                Dim brush As New SolidBrush(_parameterGrid.AlphaBlendSelectionColor)
                Try
                    e.Graphics.FillRectangle(brush, e.Bounds)
                Finally
                    brush.Dispose()
                End Try
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unticking mass transfer clears and disables its box, so StoreAnalyte stores an empty
    ''' MassTransfer and no transport term is built.
    ''' </summary>
    Private Sub _massTransferCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _massTransferCheckBox.CheckedChanged
        Try
            If _massTransferCheckBox.Checked Then
                _massTransferTextBox.Enabled = True
            Else
                _massTransferTextBox.Text = ""
                _massTransferTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for analyte weight: an unticked box leaves MW empty, which skips its
    ''' validation.
    ''' </summary>
    Private Sub _analyteMolecularWeightCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _analyteMolecularWeightCheckBox.CheckedChanged
        Try
            If _analyteMolecularWeightCheckBox.Checked Then
                _analyteMolecularWeightTextBox.Enabled = True
            Else
                _analyteMolecularWeightTextBox.Text = ""
                _analyteMolecularWeightTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blocked sites: an empty value skips its validation and the scaling of ligand terms.
    ''' </summary>
    Private Sub _blockedSitesCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _noOfblockedSitesCheckBox.CheckedChanged
        Try
            If _noOfblockedSitesCheckBox.Checked Then
                _noOfBlockedSitesTextBox.Enabled = True
            Else
                _noOfBlockedSitesTextBox.Text = ""
                _noOfBlockedSitesTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The ligand weight box follows the same enable and clear rule.
    ''' </summary>
    Private Sub _ligandMolecularWeightCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ligandMolecularWeightCheckBox.CheckedChanged
        Try
            If _ligandMolecularWeightCheckBox.Checked Then
                _ligandMolecularWeightTextBox.Enabled = True
            Else
                _ligandMolecularWeightTextBox.Text = ""
                _ligandMolecularWeightTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The complex weight box follows the same enable and clear rule.
    ''' </summary>
    Private Sub _complexMolecularWeightCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _complexMolecularWeightCheckBox.CheckedChanged
        Try
            If _complexMolecularWeightCheckBox.Checked Then
                _complexMolecularWeightTextBox.Enabled = True
            Else
                _complexMolecularWeightTextBox.Text = ""
                _complexMolecularWeightTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' ValidateArtefacts reads this checkbox to decide whether the first bulk term exists;
    ''' unticking also empties its text.
    ''' </summary>
    Private Sub _refractiveIndex1CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _refractiveIndex1CheckBox.CheckedChanged
        Try
            If _refractiveIndex1CheckBox.Checked Then
                _response1TextBox.Enabled = True
            Else
                _response1TextBox.Text = ""
                _response1TextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Second bulk term, same rule; its parameters end up marked OnlyDiss.
    ''' </summary>
    Private Sub _refractiveIndex2CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _refractiveIndex2CheckBox.CheckedChanged
        Try
            If _refractiveIndex2CheckBox.Checked Then
                _response2TextBox.Enabled = True
            Else
                _response2TextBox.Text = ""
                _response2TextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Drift term, same rule; a ticked box with empty text fails validation.
    ''' </summary>
    Private Sub _driftCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _driftCheckBox.CheckedChanged
        Try
            If _driftCheckBox.Checked Then
                _driftTextBox.Enabled = True
            Else
                _driftTextBox.Text = ""
                _driftTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub


#End Region 'Member Functions

End Class
