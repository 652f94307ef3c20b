' Sets up and fills the model editing dialog, loads a model from an XmlSection into its controls,
' and checks the user's input before it is saved. DoModal is the entry point. It records the mode
' flags, calls InitForm to build the grids and layout, then calls RestoreSettings to load data,
' and only after an OK result turns the dialog back into XML through SaveAsXML. RestoreSettings
' branches by editing mode: equation models load a formula, and interaction models load
' interactions, reactants and artefacts into five fixed InteractionControl slots. Parameters and
' report parameters are kept in fields and shown in two grids. Verify runs the general checks
' first, then the mode-specific checks, then the report checks.
Imports System
Imports System.Text
Imports Solrato.Math
Imports Solrato.S200.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.XmlManagement
Imports Solrato.S200.SharedModules
Imports Solrato.Windows.Forms
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms

Partial Friend Class ModelEditingDialog
    Inherits CloseableBaseForm

#Region "Public methods and properties"
    ''' <summary>
    ''' Shows the dialog modally and returns OK or Cancel. A Nothing modelSection means a new model.
    ''' modelSection is passed ByRef and is replaced with the newly built section only when the
    ''' dialog closes with OK, so on Cancel the caller's section is left as it was. The state fields
    ''' must be set before InitForm and RestoreSettings, because both read them.
    ''' </summary>
    Friend Function DoModal(ByVal parent As System.Windows.Forms.Form, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal editingMode As EnumsAndHelp.ModelEditingMode, ByRef modelSection As XmlSection, ByVal asTemplate As Boolean, ByVal usedModelNames As System.Collections.Specialized.StringCollection) As System.Windows.Forms.DialogResult
        ' Viewmode Variables
        _mode = mode
        If modelSection Is Nothing Then
            _new = True
        Else
            _new = False
        End If


        _editingMode = editingMode
        _asTemplate = asTemplate
        _usedModelNames = usedModelNames

        ' InitForm must run first, because it creates the grid wrappers that RestoreSettings and
        ' UpdateParameters use.
        InitForm(parent)
        RestoreSettings(modelSection)

        If ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then
            modelSection = SaveAsXML()
            Return System.Windows.Forms.DialogResult.OK
        Else
            Return System.Windows.Forms.DialogResult.Cancel
        End If
    End Function
#End Region

#Region "Form initiation"
    Private Sub InitForm(ByVal parent As System.Windows.Forms.Form)
        ' Layout is suspended twice here. It is resumed once after the controls are rearranged and
        ' once at the end of the method, so the two calls stay balanced.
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
        Select Case _mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                _independentVariableLabel.Text = "Independent variable: t"
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                _independentVariableLabel.Text = "Independent variable: Conc"
        End Select
        ' Only the group box matching the editing mode is shown; the other mode's box stays on the
        ' form but hidden.
        _formulaGroupBox.Visible = (_editingMode = EnumsAndHelp.ModelEditingMode.Equation)
        _reactionGroupBox.Visible = (_editingMode = EnumsAndHelp.ModelEditingMode.Interaction)

        ' The five slot controls get display numbers 1 to 5, which match the indices 0 to 4 used
        ' by GetInteractionControl.
        _interactionControl0.Number = 1
        _interactionControl1.Number = 2
        _interactionControl2.Number = 3
        _interactionControl3.Number = 4
        _interactionControl4.Number = 5

        If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
            ' In equation mode the tab control is taken off the form, and the parameters and
            ' report panel is placed directly on the form in its place and brought to the front.
            Controls.Remove(_tabControl)
            Controls.Add(_parametersAndReportPanel)
            _parametersAndReportPanel.BringToFront()
        End If

        _rateEqsButton.Visible = (_editingMode = EnumsAndHelp.ModelEditingMode.Interaction)

        ResumeLayout()

        _parameterGridWrapper = New GridWrapper(_parameterGrid, Nothing)
        _reportGridWrapper = New GridWrapper(_reportGrid, Nothing)

        InitGrid(_parameterGridWrapper)
        With _parameterGrid
            .ReadOnly = False
            .ListBoxSelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
            .ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.AlwaysVisible

            ' Columns are addressed by the _COL_* constants. Row 0 holds the headers, and its
            ' height of 50 leaves room for the three-line headers set below.
            .ColCount = 5
            .RowHeights(0) = 50
            .Item(0, _COL_NAME).Text = "Name"
            .ColWidths(_COL_NAME) = 70
            .Item(0, _COL_FIT).Text = "Type"
            .ColWidths(_COL_FIT) = 65

            Select Case _mode
                Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                    ' In kinetics mode this column shows either a start value or the item a
                    ' parameter is attached to. This is the same choice UpdateParameters makes for
                    ' each row through MapTo.
                    .Item(0, _COL_INIT_VAL_ATTACH_TO).Text = "Initial value" & vbCrLf & "/" & vbCrLf & "Attach to"
                Case EnumsAndHelp.KineticsAffinityMode.Affinity
                    .Item(0, _COL_INIT_VAL_ATTACH_TO).Text = "Initial value"
            End Select

            .ColWidths(_COL_INIT_VAL_ATTACH_TO) = 120
            .Item(0, _COL_NEGATIVE).Text = "Allow" & vbCrLf & "negative" & vbCrLf & "value"
            .ColWidths(_COL_NEGATIVE) = 55
            ' The negative-value column is a check box cell; UpdateParameters writes "1" or "0"
            ' into it as the cell value.
            _parameterGridWrapper.SetColumnCellType(_COL_NEGATIVE, GridCellType.checkBoxCell)
            .ColStyles(_COL_NEGATIVE).HorizontalAlignment = GridHorizontalAlignment.Center
            .Item(0, _COL_DESCRIPTION).Text = "Description"
            .ColWidths(_COL_DESCRIPTION) = 200
            ' The grid is left read-only so it cannot be typed into directly. Code that fills it
            ' turns ReadOnly off only while the update runs.
            .ReadOnly = True
        End With

        InitGrid(_reportGridWrapper)
        _reportGridWrapper.BeginUpdate()
        With _reportGrid
            .ColCount = 2
            ' The report grid has 20 rows and two columns, name and definition, which
            ' VerifyReportParameters reads back row by row.
            .RowCount = 20
            .Item(0, 1).Text = "Name"
            .ColWidths(1) = 120
            .Item(0, 2).Text = "Value"
            .ColWidths(2) = 200
        End With
        _reportGridWrapper.EndUpdate(True)
        ResumeLayout()
    End Sub

    Private Sub InitGrid(ByVal gridWrapper As GridWrapper)
        ' Applies the shared look and behaviour to a grid: white background, single border, no
        ' default header column, no undo stack, selection by left mouse only, no horizontal
        ' scrollbar and no cell activation on click. The BeginUpdate and EndUpdate pair wraps all
        ' of these settings in one update.
        Dim gcb As GridControl = gridWrapper.Grid
        gridWrapper.BeginUpdate()
        gcb.ReadOnly = False
        gridWrapper.ClearCellsInGrid(False)
        gridWrapper.RemoveYellowishColorToneInHeaders()
        gridWrapper.SetBackgroundColor(System.Drawing.Color.White)
        gcb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        gridWrapper.HideDefaultHeaderColumn(True)
        gcb.CommandStack.Enabled = False
        gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True
        gridWrapper.ColumnsResizePreventZeroSizeColumns = True

        gcb.SelectCellsMouseButtonsMask = System.Windows.Forms.MouseButtons.Left
        gcb.HScroll = False
        gcb.VerticalThumbTrack = True
        gcb.ActivateCurrentCellBehavior = GridCellActivateAction.None
        gridWrapper.DisableDragNDrop()

        gcb.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.Table Or GridSelectionFlags.Cell Or GridSelectionFlags.Multiple Or GridSelectionFlags.Shift Or GridSelectionFlags.Keyboard Or GridSelectionFlags.AlphaBlend

        gridWrapper.EndUpdate(False)
    End Sub
#End Region

#Region "Data handling"
    ''' <summary>
    ''' Rebuilds the parameter grid from _parameters. Old cells from row 1 down are cleared first.
    ''' RowCount is then set to the list's count, and each item fills one row starting at 1, because
    ''' row 0 holds the headers. With an empty list the grid ends with no data rows.
    ''' </summary>
    Private Sub UpdateParameters()
        Dim row As Integer
        Dim item As TemplateParameterItem

        _parameterGridWrapper.BeginUpdate()
        _parameterGrid.ReadOnly = False
        If _parameterGrid.RowCount > 0 Then
            _parameterGrid.ClearCells(GridRangeInfo.Cells(1, 0, _parameterGrid.RowCount, _parameterGrid.ColCount), True)
        End If
        _parameterGrid.RowCount = _parameters.Count
        row = 1
        For Each item In _parameters
            _parameterGrid(row, _COL_NAME).Text = item.Name
            _parameterGrid(row, _COL_FIT).Text = item.FitAsString
            ' A parameter mapped to Nada shows its start value expression; otherwise the column
            ' shows what it is mapped to, so each row shows only one of the two.
            If item.MapTo = EnumsAndHelp.PrmMapTo.Nada Then
                _parameterGrid(row, _COL_INIT_VAL_ATTACH_TO).Text = item.StartValueExpression
            Else
                _parameterGrid(row, _COL_INIT_VAL_ATTACH_TO).Text = item.MapToAsString
            End If
            If item.AllowNegativeValue Then
                _parameterGrid(row, _COL_NEGATIVE).CellValue = "1"
            Else
                _parameterGrid(row, _COL_NEGATIVE).CellValue = "0"
            End If
            _parameterGrid(row, _COL_DESCRIPTION).Text = item.Description
            row += 1
        Next
        _parameterGrid.ReadOnly = True
        _parameterGridWrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Loads all field and control state from modelSection; for a new model modelSection is Nothing
    ''' and only defaults are set. Both parameter collections are recreated first, so nothing from
    ''' an earlier call survives.
    ''' </summary>
    Private Sub RestoreSettings(ByVal modelSection As XmlSection)
        _parameters = New TemplateParameterListItem
        _reportParameters = New Specialized.StringCollection

        If _new Then
            _originalName = ""
            _descriptionTextBox.Text = ""
        Else
            ' When the dialog is opened as a template, the loaded name is dropped, so the name box
            ' starts empty and Verify checks any name against the used list. For example, a
            ' template made from model "Fit1" cannot be saved as "Fit1" if that name is in the
            ' list, while normal editing of "Fit1" can keep the name.
            If _asTemplate Then
                _originalName = ""
            Else
                _originalName = modelSection.GetAttribute("Name").Value
            End If
            _descriptionTextBox.Text = modelSection.GetString("Description")
        End If
        _modelNameTextBox.Text = _originalName

        Select Case _editingMode
            Case EnumsAndHelp.ModelEditingMode.Interaction
                RestoreSettingsInteractionModel(modelSection)
            Case EnumsAndHelp.ModelEditingMode.Equation
                RestoreSettingsEquationModel(modelSection)
        End Select

        ' Runs after the interaction restore, so the controls are filled from the freshly loaded
        ' _interactions, _reactants and artefact fields. A Nothing artefact leaves its check box
        ' cleared and its text boxes untouched.
        If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
            UpdateInteractions()
            UpdateReactants()
            _reactantsListBox.SelectedIndex = 0

            If _bulk1 Is Nothing Then
                _refractiveIndex1CheckBox.Checked = False
            Else
                _refractiveIndex1CheckBox.Checked = True
                _response1TextBox.Text = _bulk1.Artefact
                _associationFromTextBox.Text = _bulk1.FromTime
                _associationToTextBox.Text = _bulk1.ToTime
            End If

            If _bulk2 Is Nothing Then
                _refractiveIndex2CheckBox.Checked = False
            Else
                _refractiveIndex2CheckBox.Checked = True
                _response2TextBox.Text = _bulk2.Artefact
                _dissociationFromTextBox.Text = _bulk2.FromTime
                _dissociationToTextBox.Text = _bulk2.ToTime
            End If

            If _drift Is Nothing Then
                _driftCheckBox.Checked = False
            Else
                _driftCheckBox.Checked = True
                _driftTextBox.Text = _drift.Artefact
            End If
        End If

        ' Report parameters are held as "name|definition" strings. Each one is split at its first
        ' "|" into the name and value columns, filling rows from 1.
        UpdateParameters()
        Dim counter As Integer = 1
        _reportGridWrapper.BeginUpdate()
        For Each s As String In _reportParameters
            _reportGrid.Item(counter, 1).Text = s.Substring(0, s.IndexOf("|"c))
            _reportGrid.Item(counter, 2).Text = s.Substring(s.IndexOf("|"c) + 1)
            counter += 1
        Next
        _reportGridWrapper.EndUpdate(True)
    End Sub

    ''' <summary>
    ''' Fetches the parameter information from the XmlSection and updates the list of parameters
    ''' </summary>
    Private Sub RestoreParameters(ByVal modelSection As XmlSection)
        _parameters = New TemplateParameterListItem(modelSection)
    End Sub

    Private Sub RestoreReportParameters(ByVal modelSection As XmlSection)
        ' Appends to _reportParameters rather than replacing it, and relies on RestoreSettings
        ' having just created an empty collection.
        Dim rpl As New ReportParameterListItem(modelSection)
        For Each rp As ReportParameterItem In rpl
            _reportParameters.Add(rp.Name & "|" & rp.Definition)
        Next
    End Sub

    Private Sub RestoreSettingsEquationModel(ByVal modelSection As XmlSection)
        If _new Then
            _formulaTextBox.Text = ""
        Else
            Dim s As String
            ' Sections written with either key are accepted: "Expression" is used when present,
            ' and "Formula" otherwise. A new model only clears the formula box and keeps the empty
            ' parameter lists from RestoreSettings.
            If modelSection.ContainsSetting("Expression") Then
                s = "Expression"
            Else
                s = "Formula"
            End If
            _formulaTextBox.Text = modelSection.GetString(s)
            RestoreParameters(modelSection)
            RestoreReportParameters(modelSection)
        End If
    End Sub

    Private Sub RestoreSettingsInteractionModel(ByVal modelSection As XmlSection)
        Dim i As Integer
        Dim bulkSection As XmlSection

        ' All interaction state is reset before loading, so any artefact missing from the section
        ' ends up as Nothing, which RestoreSettings shows as unchecked.
        _interactions = New ArrayList
        _reactants = New ArrayList
        _bulk1 = Nothing
        _bulk2 = Nothing
        _drift = Nothing
        Dim [type] As MathModelType

        If Not modelSection Is Nothing Then
            Dim s As String
            ' Uses the same fallback as for equations: "ExpressionType" first, "FormulaType"
            ' otherwise. A new model defaults to an interaction model.
            If modelSection.ContainsSetting("ExpressionType") Then
                s = "ExpressionType"
            Else
                s = "FormulaType"
            End If
            [type] = ModelBase.StringToModelType(modelSection.GetString(s))
        Else
            [type] = MathModelType.Interaction
        End If

        Select Case [type]
            Case MathModelType.Conformational
                ' hides the association and dissociation labels
                _associationLabel.Visible = False
                _dissociationLabel.Visible = False

            Case MathModelType.Interaction
                ' hides the injection times and the bulk time ranges
                _injectionLabel.Visible = False
                _injectionStartTextBox.Visible = False
                _injectionToLabel.Visible = False
                _injectionEndTextBox.Visible = False

                ' Once the injection row is hidden, the mass transfer and analyte weight controls
                ' move up by the vertical distance between the mass transfer box and the injection
                ' start box. This way they take the freed row instead of leaving a gap.
                Dim yDiff As Integer = _massTransferTextBox.Top - _injectionStartTextBox.Top
                _massTransferCheckBox.Top -= yDiff
                _massTransferTextBox.Top -= yDiff
                _analyteMolecularWeightCheckBox.Top -= yDiff
                _analyteMolecularWeightTextBox.Top -= yDiff
                _fromLabel.Visible = False
                _toLabel.Visible = False
                _associationFromTextBox.Visible = False
                _associationToLabel.Visible = False
                _associationToTextBox.Visible = False
                _dissociationFromTextBox.Visible = False
                _dissociationToLabel.Visible = False
                _dissociationToTextBox.Visible = False
                ' With the from and to boxes hidden, the association and dissociation labels are
                ' moved to 16 pixels left of where those boxes sit.
                _associationLabel.Left = _associationFromTextBox.Left - 16
                _dissociationLabel.Left = _dissociationFromTextBox.Left - 16
        End Select

        ' Conformational models open as a view only: the editing controls are disabled, OK is
        ' hidden and Cancel becomes Close. Because the new reactant button is disabled here,
        ' UpdateReactants later keeps the delete button disabled too.
        If [type] = MathModelType.Conformational Then
            Text = "View Model"
            _modelNameTextBox.Enabled = False
            _descriptionTextBox.Enabled = False
            _interactionControl0.Enabled = False
            _interactionControl1.Enabled = False
            _interactionControl2.Enabled = False
            _interactionControl3.Enabled = False
            _interactionControl4.Enabled = False
            _newReactantButton.Enabled = False
            _deleteReactantButton.Enabled = False
            _concentrationTextBox.Enabled = False
            _injectionStartTextBox.Enabled = False
            _injectionEndTextBox.Enabled = False
            _massTransferCheckBox.Enabled = False
            _massTransferTextBox.Enabled = False
            _analyteMolecularWeightCheckBox.Enabled = False
            _analyteMolecularWeightTextBox.Enabled = False
            _bindingCapacityTextBox.Enabled = False
            _ligandMolecularWeightCheckBox.Enabled = False
            _generatesResponseCheckBox.Enabled = False
            _complexMolecularWeightCheckBox.Enabled = False
            _complexMolecularWeightTextBox.Enabled = False
            _addParameterButton.Enabled = False
            _editParameterButton.Enabled = False
            _deleteParameterButton.Enabled = False
            _reportGrid.TableStyle.Enabled = False

            _refractiveIndex1CheckBox.Enabled = False
            _response1TextBox.Enabled = False
            _associationFromTextBox.Enabled = False
            _associationToTextBox.Enabled = False
            _refractiveIndex2CheckBox.Enabled = False
            _response2TextBox.Enabled = False
            _dissociationFromTextBox.Enabled = False
            _dissociationToTextBox.Enabled = False
            _driftCheckBox.Enabled = False
            _driftTextBox.Enabled = False
            _okButton.Visible = False
            _cancelButton.Text = "Close"
        End If

        If _new Then
            ' A new interaction model starts as one reaction A + B -> AB with rate constants ka
            ' and kd. It also gets an analyte, a ligand and a complex whose names match those
            ' reactants, so the interaction combos can list them.
            Dim interactionItem As InteractionItem = New InteractionItem("A", "B", "AB", "ka", "kd")
            _interactions.Add(interactionItem)

            Dim analyte As AnalyteItem = New AnalyteItem("A")
            analyte.Conc = "Conc"
            _reactants.Add(analyte)
            Dim ligand As LigandItem = New LigandItem("B")
            ligand.RMax = "RMax"
            _reactants.Add(ligand)
            Dim complex As ComplexItem = New ComplexItem("AB")
            _reactants.Add(complex)

            ' ArrayList.Sort orders the reactants by the items' own comparison, and this sets the
            ' order shown in the reactant list box.
            _reactants.Sort()
        Else
            Dim interactionsSection As XmlSection = modelSection.GetSection("Interactions")
            i = 0
            ' Child sections are read as Interaction0, Interaction1 and so on, stopping at the
            ' first missing index, so a gap in the numbering ends the list there.
            While True
                Dim interactionSection As XmlSection = interactionsSection.GetSection("Interaction" & i.ToString)

                If interactionSection Is Nothing Then
                    ' reached the end
                    Exit While
                Else
                    ' interaction section found
                    Dim interaction As New InteractionItem("", "", "", "", "")
                    interaction.R1 = interactionSection.GetString("R1")
                    interaction.R2 = interactionSection.GetString("R2")
                    interaction.R3 = interactionSection.GetString("R3")
                    interaction.ka = interactionSection.GetString("ka")
                    interaction.kd = interactionSection.GetString("kd")

                    _interactions.Add(interaction)
                    i += 1
                End If
            End While

            Dim reactantsSection As XmlSection = modelSection.GetSection("Reactants")
            i = 0
            While True
                Dim reactantSection As XmlSection = reactantsSection.GetSection("Reactant" & i.ToString)

                If reactantSection Is Nothing Then
                    ' reached the end
                    Exit While
                Else
                    Dim name As String = reactantSection.GetString("Name")
                    ' The Type attribute selects the reactant kind. A value matching none of the
                    ' three constants adds nothing, but the index still advances, so later
                    ' reactants are still read.
                    Select Case reactantSection.GetAttribute("Type").Value
                        Case _ANALYTE
                            Dim analyte As New AnalyteItem(name)
                            analyte.MW = reactantSection.GetString("MW")
                            analyte.Conc = reactantSection.GetString("Conc")
                            analyte.FromTime = reactantSection.GetString("From")
                            analyte.ToTime = reactantSection.GetString("To")
                            analyte.MassTransfer = reactantSection.GetString("MassTransfer")
                            _reactants.Add(analyte)
                        Case _LIGAND
                            Dim ligand As New LigandItem(name)
                            ligand.MW = reactantSection.GetString("MW")
                            ligand.RMax = reactantSection.GetString("Rmax")
                            _reactants.Add(ligand)
                        Case _COMPLEX
                            Dim complex As New ComplexItem(name)
                            complex.MW = reactantSection.GetString("MW")
                            complex.GeneratesResponse = reactantSection.GetBoolean("GeneratesResponse")
                            _reactants.Add(complex)
                    End Select

                    i += 1
                End If
            End While

            Dim artefactsSection As XmlSection = modelSection.GetSection("Artefacts")

            ' Bulk1, Bulk2 and Drift are each optional. Their From and To times are read only when
            ' a From setting exists; otherwise those fields keep whatever a new ArtefactItem
            ' holds.
            bulkSection = artefactsSection.GetSection("Bulk1")
            If Not bulkSection Is Nothing Then
                Dim bulk1 As New ArtefactItem("")
                bulk1.Artefact = bulkSection.GetString("Artefact")
                If bulkSection.ContainsSetting("From") Then
                    bulk1.FromTime = bulkSection.GetString("From")
                    bulk1.ToTime = bulkSection.GetString("To")
                End If
                _bulk1 = bulk1
            End If

            bulkSection = artefactsSection.GetSection("Bulk2")
            If Not bulkSection Is Nothing Then
                Dim bulk2 As New ArtefactItem("")
                bulk2.Artefact = bulkSection.GetString("Artefact")
                If bulkSection.ContainsSetting("From") Then
                    bulk2.FromTime = bulkSection.GetString("From")
                    bulk2.ToTime = bulkSection.GetString("To")
                End If
                _bulk2 = bulk2
            End If

            bulkSection = artefactsSection.GetSection("Drift")
            If Not bulkSection Is Nothing Then
                Dim drift As New ArtefactItem("")
                drift.Artefact = bulkSection.GetString("Artefact")
                If bulkSection.ContainsSetting("From") Then
                    drift.FromTime = bulkSection.GetString("From")
                    drift.ToTime = bulkSection.GetString("To")
                End If
                _drift = drift
            End If

            ' Parameters and report parameters are loaded only for existing models; a new model
            ' keeps the empty lists.
            RestoreParameters(modelSection)
            RestoreReportParameters(modelSection)
        End If
    End Sub

    ''' <summary>
    ''' Fills the five interaction controls with one item from _interactions each, in order, and
    ''' blanks the remaining slots. Each control's combo lists are refreshed with the current
    ''' reactant names before its values are set, so those names are available when the values are
    ''' assigned. For example, two interactions fill slots 0 and 1 and clear slots 2 to 4.
    ''' </summary>
    Private Sub UpdateInteractions()
        Dim validNames As New Specialized.StringCollection
        For Each reactantItem As ReactantItem In _reactants
            validNames.Add(reactantItem.Name)
        Next
        Dim index As Integer = 0
        For Each i As InteractionItem In _interactions
            Dim control As InteractionControl = GetInteractionControl(index)
            control.UpdateComboContents(validNames)
            control.R1 = i.R1
            control.R2 = i.R2
            control.R3 = i.R3
            control.ka = i.ka
            control.kd = i.kd
            index += 1
        Next

        While index < 5
            Dim control As InteractionControl = GetInteractionControl(index)
            control.UpdateComboContents(validNames)
            control.R1 = ""
            control.R2 = ""
            control.R3 = ""
            control.ka = ""
            control.kd = ""
            index += 1
        End While
    End Sub

    ''' <summary>
    ''' Refreshes the reactant name lists of all five controls while keeping what each control
    ''' shows: the five values are read before UpdateComboContents and written back after it.
    ''' </summary>
    Private Sub UpdateInteractionCombos()
        Dim validNames As New Specialized.StringCollection

        For Each reactantItem As ReactantItem In _reactants
            validNames.Add(reactantItem.Name)
        Next
        For index As Integer = 0 To 4
            Dim control As InteractionControl = GetInteractionControl(index)
            Dim saveR1 As String = control.R1
            Dim saveR2 As String = control.R2
            Dim saveR3 As String = control.R3
            Dim saveKa As String = control.ka
            Dim saveKd As String = control.kd
            control.UpdateComboContents(validNames)
            control.R1 = saveR1
            control.R2 = saveR2
            control.R3 = saveR3
            control.ka = saveKa
            control.kd = saveKd
        Next
    End Sub

    Private Sub UpdateReactants()
        _reactantsListBox.Items.Clear()
        _reactantsListBox.Items.AddRange(_reactants.ToArray)
        ' Delete is enabled only when there is at least one reactant and new reactants may be
        ' added, so it stays off in the conformational view.
        _deleteReactantButton.Enabled = ((_reactants.Count <> 0) AndAlso _newReactantButton.Enabled)
    End Sub

    ''' <summary>
    ''' Maps slot indices 0 to 4 to the five controls; any other index gives Nothing.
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
    ''' The checks run in a fixed order and stop at the first failure, which focuses the offending
    ''' control and returns False: name validity with a limit argument of 30, name uniqueness,
    ''' description length, the mode-specific checks, and then the report parameters.
    ''' </summary>
    Private Function Verify() As Boolean
        ' The name is trimmed before checking. The uniqueness lookup is skipped when the name
        ' equals the original one; otherwise the upper-cased name is searched for, so the used
        ' names must be held in upper case to match. For example, "fit2" is looked up as "FIT2".
        Dim modelName As String = _modelNameTextBox.Text.Trim

        If Not Util.IsNameValid("Model name", modelName, 30) Then
            _modelNameTextBox.SelectAll()
            _modelNameTextBox.Focus()
            Return False

        ElseIf Not modelName = _originalName AndAlso _usedModelNames.IndexOf(modelName.ToUpper) >= 0 Then
            Util.EvalMessageBox("Model name is already in use by another model.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            _modelNameTextBox.SelectAll()
            _modelNameTextBox.Focus()
            Return False

        ElseIf _descriptionTextBox.Text.Trim.Length > 150 Then
            ' The 150-character limit applies to the trimmed text, so leading and trailing spaces
            ' do not count.
            Util.EvalMessageBox("Description must not be more than 150 characters.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            _descriptionTextBox.SelectAll()
            _descriptionTextBox.Focus()
            Return False

        Else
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

            ' Report parameters are checked in both editing modes, and only after the
            ' mode-specific check has passed.
            If Not VerifyReportParameters() Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds _reportParameters from the grid as "name|definition" entries, the same format
    ''' RestoreSettings splits. Rows with both cells empty are skipped. A name without a definition,
    ''' a definition without a name, or a definition that fails the syntax check against the
    ''' declared parameters stops the loop. On failure the collection holds only the rows accepted
    ''' before the failing one.
    ''' </summary>
    Private Function VerifyReportParameters() As Boolean
        Dim name As String
        Dim defintion As String
        Dim errorMessage As String = ""
        Dim errorIndex As Integer

        _reportParameters.Clear()
        Dim parameters As String = GetParametersString()
        ' Ends any cell edit in progress, so the typed text is in the cell before it is read.
        _reportGrid.EndEdit()
        For row As Integer = 1 To _reportGrid.RowCount
            name = _reportGrid.Item(row, 1).Text.Trim
            defintion = _reportGrid.Item(row, 2).Text.Trim
            If Not name = "" Then
                If defintion = "" Then
                    ' Selects the parameters tab and then puts the offending cell into edit mode,
                    ' so the user lands on the entry that needs correcting.
                    _tabControl.SelectedIndex = _TAB_PARAMETERS
                    Util.EvalMessageBox("Missing definition of report parameter '" & name & "'", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _reportGrid.Focus()
                    _reportGrid.CurrentCell.MoveTo(row, 2)
                    _reportGrid.CurrentCell.BeginEdit()
                    Return False
                End If
                If Not SyntaxCheck.SyntaxCheckExpression(defintion, parameters, errorIndex, errorMessage) Then
                    _tabControl.SelectedIndex = _TAB_PARAMETERS
                    Util.EvalMessageBox("Invalid definition of report parameter '" & name & "':" & vbCrLf & defintion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _reportGrid.Focus()
                    _reportGrid.CurrentCell.MoveTo(row, 2)
                    CType(_reportGrid.CurrentCell.Renderer.Control, System.Windows.Forms.TextBoxBase).SelectAll()
                    _reportGrid.CurrentCell.BeginEdit()
                    Return False
                End If
                _reportParameters.Add(name & "|" & defintion)
            ElseIf Not (defintion = "") Then
                _tabControl.SelectedIndex = _TAB_PARAMETERS
                Util.EvalMessageBox("No name for report parameter definition '" & defintion & "'", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _reportGrid.Focus()
                _reportGrid.CurrentCell.MoveTo(row, 1)
                CType(_reportGrid.CurrentCell.Renderer.Control, System.Windows.Forms.TextBoxBase).SelectAll()
                _reportGrid.CurrentCell.BeginEdit()
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Requires at least one declared parameter and a non-empty formula. A formula containing "="
    ''' is checked as a set of differential equations, and anything else as a single expression. For
    ''' example, "dy = ka*y" goes to SyntaxCheckODE, while "A*exp(-k*t)" goes to
    ''' SyntaxCheckExpression, whose error index is used to place the caret at the reported
    ''' position.
    ''' </summary>
    Private Function VerifyEquationModel() As Boolean
        Dim errorMessage As String = ""
        If _parameters.Count() = 0 Then
            Util.EvalMessageBox("No parameters declared.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            _addParameterButton.Focus()
            Return False
        End If
        Dim parameters As String = GetParametersString()
        If _formulaTextBox.Text.Trim = "" Then
            Util.EvalMessageBox("Missing expression formula", MessageBoxButtons.OK, MessageBoxIcon.Error)
            _formulaTextBox.Focus()
            Return False
        ElseIf _formulaTextBox.Text.IndexOf("=") >= 0 Then
            If Not Solrato.Math.SyntaxCheck.SyntaxCheckODE(_formulaTextBox.Text, parameters, errorMessage) Then
                Util.EvalMessageBox("Failed to compile model: " & errorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Else
            Dim errorIndex As Integer
            If Not SyntaxCheck.SyntaxCheckExpression(_formulaTextBox.Text, parameters, errorIndex, errorMessage) Then
                Util.EvalMessageBox("Invalid model formula (" & errorMessage & ")", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _formulaTextBox.SelectionStart = errorIndex
                _formulaTextBox.SelectionLength = 0
                _formulaTextBox.Focus()
                Return False
            End If
        End If
        Return True
    End Function

#End Region

End Class
