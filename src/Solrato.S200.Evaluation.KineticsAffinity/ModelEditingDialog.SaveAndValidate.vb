' Turns the dialog's model into an XML section, moves reactant properties between the reactant
' items and the form controls, and validates interaction models before they are compiled.
' VerifyInteractionModel first calls StoreReactant so that pending edits reach the selected item.
' It then builds a semicolon-separated list of known names and passes it ByRef through
' ValidateInteractions, ValidateReactants and ValidateArtefacts, in that order; each appends any
' name it auto-creates so later checks accept it. These checks rebuild the shared _interactions
' list and the _bulk1, _bulk2 and _drift fields, which SaveAsXML later writes out. Only a fully
' successful verification sets _expression, the ODE text that SaveAsXML saves in interaction mode.
Option Explicit On 

Imports Solrato.Math
Imports Solrato.Math.ExpressionEvaluator
Imports Solrato.S200.Evaluation.Shared
Imports Syncfusion.Windows.Forms.Grid


Partial Friend Class ModelEditingDialog
  Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region "Save/restore functions"

  ''' <summary>
  ''' Builds a new XmlDocument on each call and fills one model section. The attributes hold the
  ''' name, type and editing mode, followed by a version, the description, the expression and its
  ''' type, and the independent variable. Interaction mode adds components, interactions, reactants
  ''' and artefacts, and every mode ends with parameters and report points. In interaction mode the
  ''' saved expression is _expression, not the text box, so it is current only after
  ''' VerifyInteractionModel has returned True.
  ''' </summary>
  Private Function SaveAsXML() As Solrato.XmlManagement.XmlSection
    Dim xmoddoc As New System.Xml.XmlDocument
    Dim xmodel As Solrato.XmlManagement.XmlSection
    xmodel = Util.CreateSection(SECTION_MODEL, xmoddoc)
    xmodel.AddAttribute(ATTRIBUTE_NAME, _modelNameTextBox.Text.Trim)
    xmodel.AddAttribute(ATTRIBUTE_TYPE, _mode.ToString)
    xmodel.AddAttribute(ATTRIBUTE_EDIT_MODE, _editingMode.ToString)
    xmodel.AddChildNode(SECTION_VERSION, "1", XmlManagement.XmlSectionValueNodeType.Text)
    xmodel.AddChildNode(NODE_DESCRIPTION, _descriptionTextBox.Text.Trim, XmlManagement.XmlSectionValueNodeType.Text)
    If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
      xmodel.AddChildNode(NODE_EXPRESSION, _formulaTextBox.Text.Trim, XmlManagement.XmlSectionValueNodeType.Text)
    End If
    If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
      xmodel.AddChildNode(NODE_EXPRESSION, _expression, XmlManagement.XmlSectionValueNodeType.Text)
    End If
    ' Interaction mode always gets matStandalone, whatever the reactions are.
    If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
      ' verified model
      xmodel.AddChildNode(NODE_EXPRESSION_TYPE, MathModelType.matStandalone.ToString, XmlManagement.XmlSectionValueNodeType.Text) ' kinetic model is always standalone
    End If
    If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
      ' A formula with an '=' (rate equations, as VerifyEquationModel checks it) is saved as
      ' standalone, otherwise as a calibration curve.
      If _formulaTextBox.Text.IndexOf("=") > -1 Then
        ' differential equation
        xmodel.AddChildNode(NODE_EXPRESSION_TYPE, Solrato.Math.MathModelType.matStandalone.ToString, XmlManagement.XmlSectionValueNodeType.Text)
      Else
        ' non differential equation
        xmodel.AddChildNode(NODE_EXPRESSION_TYPE, Solrato.Math.MathModelType.matCalibrationCurve.ToString, XmlManagement.XmlSectionValueNodeType.Text)
      End If
    End If
    ' Uses the same independent-variable names as GetParametersString: "t" for kinetics and "Conc"
    ' for affinity. Any other mode value writes no variable node.
    Select Case _mode
      Case Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Kinetics
        xmodel.AddChildNode(NODE_VARIABLE, "t", XmlManagement.XmlSectionValueNodeType.Text)
      Case Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Affinity
        xmodel.AddChildNode(NODE_VARIABLE, "Conc", XmlManagement.XmlSectionValueNodeType.Text)
    End Select
    If _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
      ' fill components section
      Dim xcomp As Solrato.XmlManagement.XmlSection
      xcomp = Util.CreateSection(NODE_COMPONENTS, xmoddoc)
      ' Only complexes with GeneratesResponse set are listed, by name; analytes and ligands never
      ' appear. The section is still added when it is empty.
      For Each reactant As ReactantItem In _reactants
        If TypeOf reactant Is ComplexItem Then
          ' only complex will generate response
          Dim complex As ComplexItem = CType(reactant, ComplexItem)
          If complex.GeneratesResponse Then
            xcomp.AddChildNode(NODE_COMPONENT, complex.Name, XmlManagement.XmlSectionValueNodeType.Text)
          End If
        End If
      Next
      xmodel.AddChildSection(xcomp)
      ' interactions
      Dim xinteractions As Solrato.XmlManagement.XmlSection
      Dim xinteraction As Solrato.XmlManagement.XmlSection
      xinteractions = Util.CreateSection(SECTION_INTERACTIONS, xmoddoc)
      Dim i As Integer = 0
      For Each interaction As InteractionItem In _interactions
        ' Each child section name is SECTION_INTERACTION with a zero-based index appended, e.g.
        ' the third interaction gets suffix "2". The order follows _interactions, which
        ' ValidateInteractions fills in control order 0 to 4.
        xinteraction = Util.CreateSection(SECTION_INTERACTION & i.ToString, xmoddoc)
        interaction.SaveAsXML(xinteraction)
        xinteractions.AddChildSection(xinteraction)
        i += 1
      Next
      xmodel.AddChildSection(xinteractions)
      ' reactants
      Dim xreactants As Solrato.XmlManagement.XmlSection
      Dim xreactant As Solrato.XmlManagement.XmlSection
      xreactants = Util.CreateSection(SECTION_REACTANTS, xmoddoc)
      i = 0
      For Each reactant As ReactantItem In _reactants
        xreactant = Util.CreateSection(SECTION_REACTANT & i.ToString, xmoddoc)
        ' The type attribute is chosen from the runtime type, and anything that is neither a
        ' ligand nor an analyte is written as a complex.
        If TypeOf reactant Is LigandItem Then
          xreactant.AddAttribute(ATTRIBUTE_TYPE, _LIGAND)
        ElseIf TypeOf reactant Is AnalyteItem Then
          xreactant.AddAttribute(ATTRIBUTE_TYPE, _ANALYTE)
        Else
          xreactant.AddAttribute(ATTRIBUTE_TYPE, _COMPLEX)
        End If
        reactant.SaveAsXML(xreactant)
        xreactants.AddChildSection(xreactant)
        i += 1
      Next
      xmodel.AddChildSection(xreactants)
      ' artefacts
      Dim xartefacts As Solrato.XmlManagement.XmlSection
      Dim xartefact As Solrato.XmlManagement.XmlSection
      xartefacts = Util.CreateSection(SECTION_ARTEFACTS, xmoddoc)
      ' Only non-Nothing artefacts are written. ValidateArtefacts clears all three and sets only
      ' those whose check boxes are ticked, so this section can be empty.
      If Not _bulk1 Is Nothing Then
        xartefact = Util.CreateSection(SECTION_ARTEFACTS_BULK1, xmoddoc)
        _bulk1.SaveAsXML(xartefact)
        xartefacts.AddChildSection(xartefact)
      End If
      If Not _bulk2 Is Nothing Then
        xartefact = Util.CreateSection(SECTION_ARTEFACTS_BULK2, xmoddoc)
        _bulk2.SaveAsXML(xartefact)
        xartefacts.AddChildSection(xartefact)
      End If
      If Not _drift Is Nothing Then
        xartefact = Util.CreateSection(SECTION_ARTEFACTS_DRIFT, xmoddoc)
        _drift.SaveAsXML(xartefact)
        xartefacts.AddChildSection(xartefact)
      End If
      xmodel.AddChildSection(xartefacts)
    End If
    ' parameters
    _parameters.Save(xmodel)
    ' save report points
    Dim reportParamListItem As New ReportParameterListItem
    ' Each entry is split at its first '|': "A|B" gives left "A" and right "B", and "a|b|c" gives
    ' left "a" and right "b|c". Every entry must contain a '|', because IndexOf returns -1
    ' otherwise and the left Substring would get length -1.
    For Each reportPoint As String In _reportParameters
      Dim rightPart As String = reportPoint.Substring(reportPoint.IndexOf("|"c) + 1)
      Dim leftPart As String = reportPoint.Substring(0, reportPoint.IndexOf("|"c))
      reportParamListItem.Add(New ReportParameterItem(leftPart, rightPart))
    Next
    reportParamListItem.Save(xmodel)

    Return xmodel
  End Function

  ''' <summary>
  ''' An empty optional string unticks its check box but leaves the text box's previous text in
  ''' place. StoreAnalyte ignores that text while the box is unticked, so stale text is never
  ''' written back.
  ''' </summary>
  Private Sub DisplayAnalyte(ByVal analyte As AnalyteItem)
    _concentrationTextBox.Text = analyte.Conc
    _injectionStartTextBox.Text = analyte.FromTime
    _injectionEndTextBox.Text = analyte.ToTime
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
  End Sub

  ''' <summary>
  ''' Copies the trimmed text of the fields back into the analyte, leaving an unchecked optional
  ''' field empty. The injection times are shown
  ''' by DisplayAnalyte but are not written back here.
  ''' </summary>
  Private Sub StoreAnalyte(ByVal analyte As AnalyteItem)
    analyte.Conc = _concentrationTextBox.Text.Trim
    If _massTransferCheckBox.Checked Then
      analyte.MassTransfer = _massTransferTextBox.Text.Trim
    Else
      analyte.MassTransfer = ""
    End If
    If _analyteMolecularWeightCheckBox.Checked Then
      analyte.MW = _analyteMolecularWeightTextBox.Text.Trim
    Else
      analyte.MW = ""
    End If
  End Sub

  ''' <summary>
  ''' Same pattern as DisplayAnalyte: an empty MW unticks the box and leaves the old text box
  ''' content.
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
  ''' An unticked molecular-weight box stores an empty MW, which DisplayLigand and ValidateReactants
  ''' both read as "not used".
  ''' </summary>
  Private Sub StoreLigand(ByVal ligand As LigandItem)
    ligand.RMax = _bindingCapacityTextBox.Text.Trim
    If _ligandMolecularWeightCheckBox.Checked Then
      ligand.MW = _ligandMolecularWeightTextBox.Text.Trim
    Else
      ligand.MW = ""
    End If
  End Sub

  ''' <summary>
  ''' GeneratesResponse decides whether SaveAsXML lists this complex as a component.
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
  ''' Mirrors DisplayComplex; an unticked box clears MW so ValidateReactants skips it.
  ''' </summary>
  Private Sub StoreComplex(ByVal complex As ComplexItem)
    complex.GeneratesResponse = _generatesResponseCheckBox.Checked
    If _complexMolecularWeightCheckBox.Checked Then
      complex.MW = _complexMolecularWeightTextBox.Text.Trim
    Else
      complex.MW = ""
    End If
  End Sub

  ''' <summary>
  ''' Dispatches on the runtime type of the selected reactant and does nothing when none is
  ''' selected. VerifyInteractionModel calls it first so that values still sitting in the fields are
  ''' in the item before validation reads them.
  ''' </summary>
  Private Sub StoreReactant()
    If _selectedReactant Is Nothing Then
      Return
    End If
    If TypeOf _selectedReactant Is AnalyteItem Then
      Me.StoreAnalyte(CType(_selectedReactant, AnalyteItem))
    ElseIf TypeOf _selectedReactant Is LigandItem Then
      Me.StoreLigand(CType(_selectedReactant, LigandItem))
    ElseIf TypeOf _selectedReactant Is ComplexItem Then
      Me.StoreComplex(CType(_selectedReactant, ComplexItem))
    End If
  End Sub

  ''' <summary>
  ''' Linear search that returns the first reactant whose name matches. An empty name returns
  ''' Nothing at once, so a blank interaction slot and a name not in _reactants both count as
  ''' absent.
  ''' </summary>
  Private Function GetReactant(ByVal reactantName As String) As ReactantItem
    If reactantName = "" Then Return Nothing
    For Each reactant As ReactantItem In _reactants
      If reactant.Name = reactantName Then
        Return reactant
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Returns the independent variable followed by each parameter name, joined by ';'. For example,
  ''' kinetics with parameters ka1 and kd1 gives "t;ka1;kd1". For any other mode the string starts
  ''' with ';'.
  ''' </summary>
  Private Function GetParametersString() As String
    Dim variables As String = ""
    Select Case _mode
      Case Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Kinetics
        variables = "t"
      Case Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Affinity
        variables = "Conc"
    End Select
    For Each tpi As TemplateParameterItem In _parameters
      variables &= ";" & tpi.Name
    Next
    Return variables
  End Function

  ''' <summary>
  ''' Runs the three checks in order and stops at the first failure. The name list also holds
  ''' reactant names, e.g. "t;ka1;kd1;A;L;AL", so expressions may refer to reactants. Even when
  ''' every check passes, any auto-defined name makes it return False and switches to the parameters
  ''' tab so the user can review it. Only then is the ODE built and syntax-checked against the
  ''' parameter list alone.
  ''' </summary>
  Private Function VerifyInteractionModel() As Boolean
    Dim message As String = ""
    StoreReactant()
    ' Reset so that only auto-definitions made during this run are noticed afterwards.
    _autoDefineParameters = False
    Dim variables As String = GetParametersString()
    For Each reactant As ReactantItem In _reactants
      variables &= ";" & reactant.Name
    Next
    If Not ValidateInteractions(variables) Then
      ' UpdateParameters runs even on failure whenever the flag is set, so names auto-created
      ' before the failing check are still handled.
      If _autoDefineParameters Then
        UpdateParameters()
      End If
      Return False
    ElseIf Not ValidateReactants(variables) Then
      If _autoDefineParameters Then
        UpdateParameters()
      End If
      Return False
    ElseIf Not ValidateArtefacts(variables) Then
      If _autoDefineParameters Then
        UpdateParameters()
      End If
      Return False
    ElseIf _autoDefineParameters Then
      Util.EvalMessageBox("One or more variables were automatically defined and these definitions must be verified manually", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
      UpdateParameters()
      _tabControl.SelectedIndex = _TAB_PARAMETERS
      Return False
    End If
    SetInjectionPropertyOnParameters()
    ' The list is rebuilt here without the reactant names that were appended for validation.
    Dim ode As String = GetInteractionModelExpression(True)
    Dim vars As String = GetParametersString()
    If Not SyntaxCheck.SyntaxCheckODE(ode, vars, message) Then
      Util.EvalMessageBox("Failed to compile model: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
      Return False
    Else
      ' _expression changes only on success, so a failed verification keeps the previous
      ' expression for SaveAsXML.
      _expression = ode
      Return True
    End If
  End Function

  ''' <summary>
  ''' Clears and rebuilds _interactions from interaction controls 0 to 4, skipping rows where no
  ''' reactant name resolves. A row needs a right-hand reactant and at least one left-hand one. With
  ''' one left reactant, an analyte must give a complex, a ligand a ligand, and a complex a complex.
  ''' With two, a ligand on the right is allowed only for two identical ligands, and otherwise the
  ''' right side must be a complex. Each accepted row must then have valid ka and kd expressions.
  ''' </summary>
  Private Function ValidateInteractions(ByRef variables As String) As Boolean
    Dim message As String = "", position As Integer
    Dim r1, r2, r3 As ReactantItem
    ' clear current interactions
    _interactions.Clear()
    For i As Integer = 0 To 4
      Dim ic As InteractionControl = GetInteractionControl(i)
      With ic
        r1 = Me.GetReactant(ic.R1)
        r2 = Me.GetReactant(ic.R2)
        r3 = Me.GetReactant(ic.R3)
        ' verify interaction
        If Not r1 Is Nothing Or Not r2 Is Nothing Or Not r3 Is Nothing Then
          ' incomplete interaction - at least on left-hand reactant is required
          If r1 Is Nothing And r2 Is Nothing Then
            ic.R1Focus()
            Util.EvalMessageBox("Incomplete interaction, at least one left-hand reactant is required", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
          End If
          ' right-hand reactant
          If r3 Is Nothing Then
            ic.R3Focus()
            Util.EvalMessageBox("Incomplete interaction, right-hand reactant is required", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
          End If
          ' incomplete interaction - reactant is Nothing
          If r1 Is Nothing Then
            ' Example: analyte A with only a ligand on the right fails here, while A giving
            ' complex AL passes.
            If TypeOf r2 Is AnalyteItem And Not TypeOf r3 Is ComplexItem Then
              ic.R2Focus()
              Util.EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Return False
            ElseIf TypeOf r2 Is LigandItem And Not TypeOf r3 Is LigandItem Then
              ic.R2Focus()
              Util.EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Return False
            ElseIf TypeOf r2 Is ComplexItem And Not TypeOf r3 Is ComplexItem Then
              ic.R2Focus()
              Util.EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Return False
            End If
          ElseIf r2 Is Nothing Then
            If TypeOf r1 Is AnalyteItem And Not TypeOf r3 Is ComplexItem Then
              ic.R1Focus()
              Util.EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Return False
            ElseIf TypeOf r1 Is LigandItem And Not TypeOf r3 Is LigandItem Then
              ic.R1Focus()
              Util.EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Return False
            ElseIf TypeOf r1 Is ComplexItem And Not TypeOf r3 Is ComplexItem Then
              ic.R1Focus()
              Util.EvalMessageBox("Invalid interaction, reactants must be of the same type when interaction only contains two reactants", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Return False
            End If
          ElseIf TypeOf r3 Is LigandItem Then
            ' interaction must be X + X = Y
            If TypeOf r1 Is LigandItem And TypeOf r2 Is LigandItem And r1.Name = r2.Name Then
            Else
              ic.R3Focus()
              Util.EvalMessageBox("Invalid interaction, right-hand side mustn't be a ligand unless dimerisation", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Return False
            End If
          ElseIf Not TypeOf r3 Is ComplexItem Then
            ic.R3Focus()
            Util.EvalMessageBox("Invalid interaction, right-hand side mustn't be a " & r3.ReactType.ToLower & " when defining a full interaction", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
          Else
            ' right-hand side is complex, left hand sides must differ
            If TypeOf r1 Is AnalyteItem Then
              If TypeOf r2 Is AnalyteItem Then
                ic.R2Focus()
                Util.EvalMessageBox("Invalid interaction, two analytes are not allowed as left-hand side", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
              End If
            ElseIf TypeOf r2 Is AnalyteItem Then
              If TypeOf r1 Is AnalyteItem Then
                ic.R2Focus()
                Util.EvalMessageBox("Invalid interaction, two analytes are not allowed as left-hand side", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
              End If
            Else
              ' Neither left reactant is an analyte here. Complex plus ligand passes, and so do
              ' two entries of the same name, e.g. L + L. Two different ligands such as L1 + L2,
              ' or two different complexes, are rejected.
              If Not ((TypeOf r1 Is ComplexItem And TypeOf r2 Is LigandItem) Or (TypeOf r2 Is ComplexItem And TypeOf r1 Is LigandItem)) And r1.Name <> r2.Name Then
                ic.R1Focus()
                Util.EvalMessageBox("Invalid interaction, different types of reactants required", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
              End If
            End If
          End If
        End If
        If Not r1 Is Nothing Or Not r2 Is Nothing Or Not r3 Is Nothing Then
          ' process rate constants
          ' ka
          Dim ka As String = .ka
          ' ka is the raw control text. An empty value is an error with no caret position (-1).
          If ka = "" Then
            ic.kaFocus(-1)
            Util.EvalMessageBox("Missing rate constant", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
          ElseIf Not ValidateExpr(ka, variables, message, position) Then
            ' If the expression does not validate, AutoCreateNewVar is tried with
            ' ParameterFit.Global and the text "1e5". On success the name joins the list, so later
            ' rows that use the same ka pass without another auto-create.
            If Me.AutoCreateNewVar(ka, ParameterFit.Global, True, "1e5", "Association rate constant") Then
              variables &= ";" & ka
            Else
              ' An empty message means no error text is shown; the field just gets focus.
              If message <> "" Then
                ic.kaFocus(position)
                Util.EvalMessageBox("Invalid rate constant: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Else
                ic.kaFocus(-1)
              End If
              Return False
            End If
          End If
          ' kd
          Dim kd As String = .kd
          If kd = "" Then
            ic.kdFocus(-1)
            Util.EvalMessageBox("Missing rate constant", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
          ElseIf Not ValidateExpr(kd, variables, message, position) Then
            ' Same handling as ka, but with the text "1e-2".
            If Me.AutoCreateNewVar(kd, ParameterFit.Global, True, "1e-2", "Dissociation rate constant") Then
              variables &= ";" & kd
            Else
              If message <> "" Then
                ic.kdFocus(position)
                Util.EvalMessageBox("Invalid rate constant: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              Else
                ic.kdFocus(-1)
              End If
              Return False
            End If
          End If
          ' Stores the raw names and rate-constant texts, not the item objects. R1 or R2 may be
          ' empty for a one-left-reactant interaction.
          Dim interaction As New InteractionItem(ic.R1, ic.R2, ic.R3, ic.ka, ic.kd)
          Me._interactions.Add(interaction)
        End If
      End With
    Next
    ' Fails when all five rows are empty or unresolved.
    If _interactions.Count = 0 Then
      Util.EvalMessageBox("At least one interaction must be specified", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Walks every reactant by runtime type. An analyte needs Conc and may have MassTransfer and MW;
  ''' a ligand needs RMax and may have MW; a complex may have MW. Any expression that fails
  ''' validation is offered to AutoCreateNewVar, and an accepted name is appended ByRef to the list.
  ''' On any other failure the interaction tab and the reactant are selected and the field gets
  ''' focus.
  ''' </summary>
  Private Function ValidateReactants(ByRef variables As String) As Boolean
    Dim message As String = "", position As Integer
    For Each reactant As ReactantItem In _reactants
      If TypeOf reactant Is AnalyteItem Then
        ' ensure concentration is defined
        Dim analyte As AnalyteItem = CType(reactant, AnalyteItem)
        If analyte.Conc = "" Then
          _tabControl.SelectedIndex = _TAB_INTERACTION
          _reactantsListBox.SelectedItem = reactant
          _concentrationTextBox.Focus()
          Util.EvalMessageBox("Missing constant", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
          Return False
        ElseIf Not ValidateExpr(analyte.Conc, variables, message, position) Then
          ' Concentration is auto-created with ParameterFit.Constant and no default text.
          If Me.AutoCreateNewVar(analyte.Conc, ParameterFit.Constant, False, "", "Analyte concentration") Then
            variables &= ";" & analyte.Conc
          Else
            _tabControl.SelectedIndex = _TAB_INTERACTION
            _reactantsListBox.SelectedItem = reactant
            _concentrationTextBox.Focus()
            If message <> "" Then
              ' Setting SelectionLength to 0 before SelectionStart leaves a bare caret at the
              ' error position instead of a selection.
              _concentrationTextBox.SelectionLength = 0
              _concentrationTextBox.SelectionStart = position
              Util.EvalMessageBox("Invalid expression: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End If
            Return False
          End If
        End If
        ' mass transfer
        If analyte.MassTransfer <> "" Then
          If Not ValidateExpr(analyte.MassTransfer, variables, message, position) Then
            ' Mass transfer is auto-created with ParameterFit.Global and empty texts, unlike
            ' concentration.
            If Me.AutoCreateNewVar(analyte.MassTransfer, ParameterFit.Global, True, "", "") Then
              variables &= ";" & analyte.MassTransfer
            Else
              _tabControl.SelectedIndex = _TAB_INTERACTION
              _reactantsListBox.SelectedItem = reactant
              _massTransferTextBox.Focus()
              If message <> "" Then
                _massTransferTextBox.SelectionLength = 0
                _massTransferTextBox.SelectionStart = position
                Util.EvalMessageBox("Invalid expression: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              End If
              Return False
            End If
          End If
        End If
        ' molecular weight
        If analyte.MW <> "" Then
          If Not ValidateExpr(analyte.MW, variables, message, position) Then
            If Me.AutoCreateNewVar(analyte.MW, ParameterFit.Constant, False, "", "") Then
              variables &= ";" & analyte.MW
            Else
              _tabControl.SelectedIndex = _TAB_INTERACTION
              _reactantsListBox.SelectedItem = reactant
              _analyteMolecularWeightTextBox.Focus()
              If message <> "" Then
                _analyteMolecularWeightTextBox.SelectionLength = 0
                _analyteMolecularWeightTextBox.SelectionStart = position
                Util.EvalMessageBox("Invalid expression: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              End If
              Return False
            End If
          End If
        End If
      ElseIf TypeOf reactant Is LigandItem Then
        ' ensure rmax is defined
        Dim ligand As LigandItem = CType(reactant, LigandItem)
        ' RMax is required for every ligand. It is auto-created with ParameterFit.Global and the
        ' text "YMax-YMin".
        If ligand.RMax = "" Then
          _tabControl.SelectedIndex = _TAB_INTERACTION
          _reactantsListBox.SelectedItem = reactant
          _bindingCapacityTextBox.Focus()
          Util.EvalMessageBox("Missing constant", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
          Return False
        ElseIf Not ValidateExpr(ligand.RMax, variables, message, position) Then
          If Me.AutoCreateNewVar(ligand.RMax, ParameterFit.Global, True, "YMax-YMin", "Binding capacity") Then
            variables &= ";" & ligand.RMax
          Else
            _tabControl.SelectedIndex = _TAB_INTERACTION
            _reactantsListBox.SelectedItem = reactant
            _bindingCapacityTextBox.Focus()
            If message <> "" Then
              _bindingCapacityTextBox.SelectionLength = 0
              _bindingCapacityTextBox.SelectionStart = position
              Util.EvalMessageBox("Invalid expression: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End If
            Return False
          End If
        End If
        ' molecular weight
        If ligand.MW <> "" Then
          If Not ValidateExpr(ligand.MW, variables, message, position) Then
            If Me.AutoCreateNewVar(ligand.MW, ParameterFit.Constant, False, "", "") Then
              variables &= ";" & ligand.MW
            Else
              _tabControl.SelectedIndex = _TAB_INTERACTION
              _reactantsListBox.SelectedItem = reactant
              _ligandMolecularWeightTextBox.Focus()
              If message <> "" Then
                _ligandMolecularWeightTextBox.SelectionLength = 0
                _ligandMolecularWeightTextBox.SelectionStart = position
                Util.EvalMessageBox("Invalid expression: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
              End If
              Return False
            End If
          End If
        End If
      ElseIf TypeOf reactant Is ComplexItem Then
        ' verify molecular weight
        Dim complex As ComplexItem = CType(reactant, ComplexItem)
        ' A complex has no required field; only a non-empty MW is checked.
        If complex.MW <> "" Then
          If Not ValidateExpr(complex.MW, variables, message, position) Then
            If Me.AutoCreateNewVar(complex.MW, ParameterFit.Constant, False, "", "") Then
              variables &= ";" & complex.MW
            Else
              _tabControl.SelectedIndex = _TAB_INTERACTION
              _reactantsListBox.SelectedItem = reactant
              _complexMolecularWeightTextBox.Focus()
              If message <> "" Then
                _complexMolecularWeightTextBox.SelectionLength = 0
                _complexMolecularWeightTextBox.SelectionStart = position
                Util.EvalMessageBox("Invalid expression: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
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
  ''' Clears _bulk1, _bulk2 and _drift first, so an unticked artefact stays Nothing and a failed run
  ''' leaves the later ones cleared. Each ticked bulk response is checked by ValidateBulk, which
  ''' returns the item through the reused artefact variable. A ticked drift needs a non-empty
  ''' expression.
  ''' </summary>
  Private Function ValidateArtefacts(ByRef variables As String) As Boolean
    Dim message As String = "", position As Integer
    Dim artefact As ArtefactItem = Nothing
    _bulk1 = Nothing
    _bulk2 = Nothing
    _drift = Nothing
    If _refractiveIndex1CheckBox.Checked Then
      If Not ValidateBulk(_response1TextBox, variables, artefact) Then
        Return False
      End If
      ' Assigned only after ValidateBulk succeeds, so a failure leaves _bulk1 as Nothing.
      _bulk1 = artefact
    End If
    If _refractiveIndex2CheckBox.Checked Then
      If Not ValidateBulk(_response2TextBox, variables, artefact) Then
        Return False
      End If
      _bulk2 = artefact
    End If
    If _driftCheckBox.Checked Then
      Dim value As String = _driftTextBox.Text.Trim
      If value = "" Then
        _tabControl.SelectedIndex = _TAB_INTERACTION
        _driftTextBox.Focus()
        Util.EvalMessageBox("Missing constant", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Return False
      ElseIf Not ValidateExpr(value, variables, message, position) Then
        ' Drift is auto-created with ParameterFit.Local and the text "0".
        If Me.AutoCreateNewVar(value, ParameterFit.Local, False, "0", "") Then
          variables &= ";" & value
        Else
          _tabControl.SelectedIndex = _TAB_INTERACTION
          _driftTextBox.Focus()
          If message <> "" Then
            _driftTextBox.SelectionLength = 0
            _driftTextBox.SelectionStart = position
            Util.EvalMessageBox("Invalid expression: " & message, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
          End If
          Return False
        End If
      End If
      ' The drift artefact keeps the trimmed text, which may be a name auto-created just above.
      _drift = New ArtefactItem(value)
    End If
    Return True
  End Function

#End Region

End Class
