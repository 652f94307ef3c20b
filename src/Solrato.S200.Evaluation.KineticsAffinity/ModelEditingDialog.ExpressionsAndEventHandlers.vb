' This partial dialog class builds the text of an interaction model, checks bulk response entries,
' marks which injection phase each parameter applies to, and handles the dialog's buttons, lists
' and check boxes. GetInteractionModelExpression walks _reactants and _interactions and emits one
' semicolon-separated string: the total response first, then optional $n rate definitions, then a
' Name=rate|initial entry for each reactant that needs a rate equation. _rateEqsButton_Click
' parses that same layout back into readable equations. Parameter edits change _parameters and
' then call UpdateParameters, reactant edits change _reactants and then refresh the combos and
' list, and every handler sends exceptions to the exception manager dialog.
Imports Solrato.Windows.Forms
Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Math

Partial Friend Class ModelEditingDialog
    Inherits CloseableBaseForm

#Region "Private Variables"

    'Interaction modeling

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Returns True and sets artefact when the trimmed text either validates against variables or
    ''' is accepted by AutoCreateNewVar as a new parameter name. In the second case the name is
    ''' appended to the ByRef variables list with a ";" separator, so later checks in the same pass
    ''' already know it. On any failure the interaction tab is selected and the box is focused so
    ''' the user lands on the bad entry.
    ''' </summary>
    Private Function ValidateBulk(ByVal responseTextBox As TextBox, _
    ByRef variables As String, ByRef artefact As ArtefactItem) As Boolean
        Dim errPos As Integer
        Dim errMsg As String = ""
        Dim bulkText As String
        Dim isValid As Boolean

        bulkText = responseTextBox.Text.Trim()
        ' Blank or whitespace-only input is rejected before parsing, and artefact is left as it
        ' was.
        If bulkText = "" Then
            _tabControl.SelectedIndex = _TAB_INTERACTION
            responseTextBox.Focus()
            Util.EvalMessageBox("Missing constant", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isValid = False
        Else
            Dim valid As Boolean = ModelEditHelp.ValidateExpr(bulkText, variables, errMsg, errPos)
            If valid = False Then
                ' An expression that fails validation may just be one undefined name, so the code
                ' tries to create it as a global-fit, non-positive parameter with start value "0".
                ' If the text is not a plain name or the user declines, the error path runs
                ' instead.
                If AutoCreateNewVar(bulkText, ParameterFit.FitGlobal, False, "0", "") = True Then
                    variables = variables + ";" + bulkText
                Else
                    _tabControl.SelectedIndex = _TAB_INTERACTION
                    responseTextBox.Focus()
                    ' A message and caret move are shown only when the validator supplied text;
                    ' otherwise the method returns False after the tab and focus change alone.
                    If errMsg <> "" Then
                        ' The selection length is cleared before moving the start, so the caret
                        ' sits at errPos with nothing highlighted; errPos 4 puts it after the
                        ' fourth character.
                        responseTextBox.SelectionLength = 0
                        responseTextBox.SelectionStart = errPos
                        Util.EvalMessageBox("Invalid expression: " + errMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    isValid = False
                    ' Exit Function returns the function's default value, which is False, matching
                    ' isValid.
                    Exit Function
                End If
            End If
            artefact = New ArtefactItem(bulkText)
            isValid = True
        End If
        Return isValid
    End Function

    ''' <summary>
    ''' Every parameter is first reset to Always and then narrowed by expression. Names used in
    ''' analyte concentrations and in the first bulk artefact become OnlyAss, and names in the
    ''' second bulk artefact become OnlyDiss. Later calls overwrite earlier ones, so a parameter
    ''' used in both an analyte concentration and _bulk2 ends up OnlyDiss.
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
    ''' Asks the expression evaluator for the unknown names in expression and gives the property to
    ''' the parameter whose name matches each one, ignoring case. Exit For stops at the first
    ''' matching parameter, and names without a matching parameter are skipped.
    ''' </summary>
    Private Sub SetInjectionPropertyOnParameters(ByVal injectionProperty As EnumsAndHelp.PrmInjection, ByVal expression As String)
        Dim ee As New Math.ExpressionEvaluator.ExpressionEvaluator
        Dim uv As Specialized.StringCollection, variables As Specialized.StringCollection
        Dim builtinVariables As Specialized.StringCollection = Nothing
        uv = New Specialized.StringCollection
        ee.FindUnknownFunctionsAndVariables(expression, builtinVariables, uv)
        For Each uvVar As String In uv
            For Each param As TemplateParameterItem In _parameters
                If String.Equals(param.Name, uvVar, StringComparison.InvariantCultureIgnoreCase) Then
                    param.SetInjectionProperty(injectionProperty)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the model string. With code True, each interaction's net rate appears in the reactant
    ''' equations as $1, $2, … and is defined once after the response. With code False the rate text
    ''' is written inline. For one responsive complex AL and one interaction with AL as R3, code
    ''' True gives "0 + AL;$1=&lt;ka term&gt; - &lt;kd term&gt;;AL=0 + ($1)|&lt;AL initial
    ''' value&gt;;".
    ''' </summary>
    Private Function GetInteractionModelExpression(ByVal code As Boolean) As String
        Dim reactant1 As ReactantItem
        Dim reactant2 As ReactantItem
        Dim reactant3 As ReactantItem
        Dim ifExprs() As String
        Dim conc As String
        Dim exprs() As String
        Dim ae As String
        Dim de As String
        Dim pr As String

        ' exprs has one slot per reactant in _reactants order, so _reactants.IndexOf later finds
        ' the slot for an interaction's reactant.
        ReDim ifExprs(_interactions.Count - 1)
        ReDim exprs(_reactants.Count - 1)

        For i As Integer = 0 To _reactants.Count - 1
            Dim reactant As ReactantItem = CType(_reactants.Item(i), ReactantItem)

            If TypeOf reactant Is AnalyteItem Then
                Dim analyte As AnalyteItem = CType(reactant, AnalyteItem)

                ' An analyte with mass transfer gets a transport term: mass transfer times
                ' (concentration expression minus the analyte's own name). An analyte without it
                ' keeps no base term.
                If analyte.MassTransfer <> "" Then
                    If code = True Then
                        exprs(i) = ModelEditHelp.AddParenthesis(analyte.MassTransfer) + "*(" + _
                                   ModelEditHelp.AddParenthesis(analyte.Conc) + "-" + analyte.Name + ")"
                    Else
                        exprs(i) = ModelEditHelp.AddParenthesis(analyte.MassTransfer) + "*(" + _
                                   ModelEditHelp.AddParenthesis(analyte.Conc) + "-" + analyte.Name + ")"
                    End If
                End If
            Else
                ' Non-analytes start at "0", so the terms added below read "0 - (…)" or "0 + (…)";
                ' _rateEqsButton_Click strips that leading "0" and "+".
                exprs(i) = "0"
            End If
        Next

        For i As Integer = 0 To _interactions.Count - 1
            Dim interaction As InteractionItem = CType(_interactions(i), InteractionItem)
            reactant1 = GetReactant(interaction.R1)
            reactant2 = GetReactant(interaction.R2)
            reactant3 = GetReactant(interaction.R3)

            ae = ""
            ' The association term is ka times the named reactants. When R1 and R2 are the same
            ' reactant its expression is multiplied in once, not twice, and a single filled side
            ' contributes one factor.
            If interaction.ka <> "" Then
                ae = ModelEditHelp.AddParenthesis(interaction.ka)
                If interaction.R1 <> "" And interaction.R2 <> "" Then
                    If interaction.R1 = interaction.R2 Then
                        ae = ae + "*" + reactant1.GetExpr(code)
                    Else
                        ae = ae + "*" + reactant1.GetExpr(code) + "*" + reactant2.GetExpr(code)
                    End If
                ElseIf interaction.R1 <> "" Then
                    ae = ae + "*" + reactant1.GetExpr(code)
                ElseIf interaction.R2 <> "" Then
                    ae = ae + "*" + reactant2.GetExpr(code)
                End If
            End If

            de = ""
            If interaction.kd <> "" Then
                ' The dissociation term always multiplies kd by reactant3, so a kd entry relies on
                ' R3 naming a reactant that GetReactant can return.
                de = ModelEditHelp.AddParenthesis(interaction.kd) + "*" + reactant3.GetExpr(code)
            End If

            ' The net rate is ae minus de, or whichever one is present. In code mode the $n
            ' placeholder (1-based, so interaction 0 is $1) is used while building reactant
            ' equations, and the real text replaces it at the end of this iteration.
            If code = True Then
                ifExprs(i) = "$" + (i + 1).ToString
            Else
                If ae <> "" And de <> "" Then
                    ifExprs(i) = ae + " - " + de
                ElseIf ae <> "" Then
                    ifExprs(i) = ae
                ElseIf de <> "" Then
                    ifExprs(i) = de
                End If
            End If

            ' R1 is consumed by the interaction, so the net rate is subtracted from its equation.
            ' Complexes and ligands always lose it; an analyte loses it only when it has mass
            ' transfer.
            If interaction.R1 <> "" Then
                pr = ""
                If TypeOf reactant1 Is ComplexItem Then
                    pr = " - (" + ifExprs(i) + ")"
                ElseIf TypeOf reactant1 Is LigandItem Then
                    pr = " - (" + ifExprs(i) + ")"
                    If interaction.R2 <> "" Then
                        If reactant1.MW <> "" Then
                            pr = pr + "/" + ModelEditHelp.AddParenthesis(reactant2.MW)
                        End If
                        If TypeOf reactant2 Is AnalyteItem Then
                            Dim analyte As AnalyteItem = CType(reactant2, AnalyteItem)
                        End If
                    End If
                ElseIf TypeOf reactant1 Is AnalyteItem Then
                    Dim analyte As AnalyteItem = CType(reactant1, AnalyteItem)
                    If analyte.MassTransfer <> "" Then
                        pr = " - (" + ifExprs(i) + ")"
                    End If
                End If
                ' The loss term is appended to the slot of reactant1 found by its position in
                ' _reactants.
                exprs(_reactants.IndexOf(reactant1)) = exprs(_reactants.IndexOf(reactant1)) + pr
            End If

            ' R2 gets the same treatment as R1 from the other side.
            If interaction.R2 <> "" Then
                pr = ""
                If TypeOf reactant2 Is ComplexItem Then
                    pr = " - (" + ifExprs(i) + ")"
                ElseIf TypeOf reactant2 Is LigandItem Then
                    pr = " - (" + ifExprs(i) + ")"
                    If interaction.R1 <> "" Then
                        If reactant2.MW <> "" Then
                            pr = pr + "/" + ModelEditHelp.AddParenthesis(reactant1.MW)
                        End If
                        If TypeOf reactant1 Is AnalyteItem Then
                            Dim analyte As AnalyteItem = CType(reactant1, AnalyteItem)
                        End If
                    End If
                ElseIf TypeOf reactant2 Is AnalyteItem Then
                    Dim analyte As AnalyteItem = CType(reactant2, AnalyteItem)
                    If analyte.MassTransfer <> "" Then
                        pr = " - (" + ifExprs(i) + ")"
                    End If
                End If
                exprs(_reactants.IndexOf(reactant2)) = exprs(_reactants.IndexOf(reactant2)) + pr
            End If

            ' R3 is the product and gains the net rate, unless it is an analyte, in which case
            ' nothing is added.
            If interaction.R3 <> "" Then
                If TypeOf reactant3 Is AnalyteItem = False Then
                    exprs(_reactants.IndexOf(reactant3)) = exprs(_reactants.IndexOf(reactant3)) + " + (" + ifExprs(i) + ")"
                End If
            End If

            ' Code mode now swaps the placeholder for the actual net-rate text, so the $n
            ' definitions written after the response hold the full expression.
            If code = True Then
                If ae <> "" And de <> "" Then
                    ifExprs(i) = ae + " - " + de
                ElseIf ae <> "" Then
                    ifExprs(i) = ae
                ElseIf de <> "" Then
                    ifExprs(i) = de
                End If
            End If
        Next

        ' The response starts at "0" and adds each complex flagged GeneratesResponse, then both
        ' bulk terms and drift when present. It always ends with ";", even when nothing is added.
        pr = "0"
        For i As Integer = 0 To _reactants.Count - 1
            If TypeOf _reactants.Item(i) Is ComplexItem Then
                Dim complex As ComplexItem = CType(_reactants.Item(i), ComplexItem)
                If complex.GeneratesResponse = True Then
                    pr = pr + " + " + complex.Name
                End If
            End If
        Next
        If Not _bulk1 Is Nothing Then
            pr = pr + " + " + _bulk1.GetExpr(code)
        End If
        If Not _bulk2 Is Nothing Then
            pr = pr + " + " + _bulk2.GetExpr(code)
        End If
        If Not _drift Is Nothing Then
            pr = pr + " + " + _drift.GetExpr(code)
        End If
        pr = pr + ";"
        ' Definitions are listed in interaction order as $1=…;$2=…; only in code mode.
        If code = True Then
            For i As Integer = 0 To _interactions.Count - 1
                pr = pr + "$" + (i + 1).ToString + "=" + ifExprs(i) + ";"
            Next
        End If
        For i As Integer = 0 To _reactants.Count - 1
            Dim reactant As ReactantItem = CType(_reactants.Item(i), ReactantItem)
            ' Only reactants with NeedsRateEq get an entry. The "|" separates the rate from the
            ' initial value, and _rateEqsButton_Click splits on it.
            If reactant.NeedsRateEq = True Then
                pr = pr + reactant.Name + "=" + exprs(i) + "|" + reactant.InitVal + ";"
            End If
        Next
        Return pr
    End Function

    ''' <summary>
    ''' Creates a parameter for name only if ModelEditHelp.IsVarName accepts it; anything else
    ''' returns False without a prompt. The user is asked once. After the first Yes,
    ''' _autoDefineParameters stays True and later names are added silently, while a No keeps it
    ''' False so the next undefined name asks again. Existing parameters with the same name are not
    ''' checked here.
    ''' </summary>
    Private Function AutoCreateNewVar(ByVal name As String, ByVal fit As Solrato.Math.ParameterFit, _
       ByVal positive As Boolean, ByVal startValue As String, ByVal description As String) As Boolean
        Dim param As TemplateParameterItem
        Dim isValidName As Boolean

        If ModelEditHelp.IsVarName(name) = False Then
            isValidName = False
        Else
            If _autoDefineParameters = False Then
                If Util.EvalMessageBox("Undefined variable(s) found. Do you want to " + _
                "automatically define variable(s)?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                DialogResult.No Then
                    isValidName = False
                    Return isValidName
                End If
            End If
            _autoDefineParameters = True
            param = New TemplateParameterItem(name, fit, positive, startValue, _
                                              EnumsAndHelp.PrmFormat.Unknown, "", EnumsAndHelp.PrmInjection.Always, True)
            param.Description = description
            _parameters.Add(param)
            isValidName = True
        End If
        Return isValidName
    End Function

    ''' <summary>
    ''' Picks the help topic from the affinity or kinetics mode and, for kinetics, from the equation
    ''' or interaction editing mode.
    ''' </summary>
    Private Sub ShowHelpTopic()
        Dim helpTopic As EnumsAndHelp.HelpTopic

        If _mode = EnumsAndHelp.KineticsAffinityMode.Affinity Then
            helpTopic = EnumsAndHelp.HelpTopic.EditEquationModelAffinity
        ElseIf _mode = EnumsAndHelp.KineticsAffinityMode.Kinetics Then
            If _editingMode = EnumsAndHelp.ModelEditingMode.Equation Then
                helpTopic = EnumsAndHelp.HelpTopic.EditEquationModelKinetics
            ElseIf _editingMode = EnumsAndHelp.ModelEditingMode.Interaction Then
                helpTopic = EnumsAndHelp.HelpTopic.EditInteractionModel
            End If
        End If
        KineticsAffinity.ShowHelpTopic(Me, helpTopic)
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' StoreReactant runs before _selectedReactant is reassigned at the end, so edits in the panel
    ''' currently shown are saved before another reactant is displayed.
    ''' </summary>
    Private Sub _reactantsListBox_SelectedIndexChanged( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles _reactantsListBox.SelectedIndexChanged
        Try
            StoreReactant()
            Dim reactant As ReactantItem = CType(_reactantsListBox.SelectedItem, ReactantItem)
            ' Layout is suspended while the three panels are toggled, so the group box is laid out
            ' once. Exactly one panel is shown and enabled for the selected reactant type.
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
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both buttons, and sender decides whether a new parameter is created or an
    ''' existing one is edited. A new parameter starts unnamed, NoFit and Always, and is discarded
    ''' if the settings dialog is cancelled.
    ''' </summary>
    Private Sub ParameterButton_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles _editParameterButton.Click, _
                                         _addParameterButton.Click
        Try
            Dim parameter As TemplateParameterItem = Nothing
            Dim index As Integer

            If sender Is _addParameterButton Then
                parameter = New TemplateParameterItem("", ParameterFit.NoFit, False, "", _
                                                      EnumsAndHelp.PrmFormat.Unknown, "", EnumsAndHelp.PrmInjection.Always, True)
            End If
            If sender Is _editParameterButton Then
                Dim row As Integer = _parameterGrid.CurrentCell.RowIndex
                ' Grid row r maps to _parameters item r-1, so rows outside 1.._parameters.Count
                ' leave the handler without opening the dialog.
                If row < 1 Or row > _parameters.Count() Then
                    Exit Sub
                End If
                parameter = _parameters.Item(row - 1)
                index = _parameters.IndexOf(parameter)
            End If

            Dim dlg As New ParameterSettingsDialog
            If dlg.DoModal(Me, parameter, _mode) = DialogResult.OK Then
                If sender Is _addParameterButton Then
                    _parameters.Add(parameter)
                End If
                If sender Is _editParameterButton Then
                    ' On OK the edited item is removed and reinserted at its old index, keeping
                    ' the list order and the grid row in place.
                    _parameters.RemoveAt(index)
                    _parameters.Insert(index, parameter)
                End If
                UpdateParameters()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selected grid rows are gathered into a separate list first, so removing by reference
    ''' afterwards does not shift indices that are still being read.
    ''' </summary>
    Private Sub _deleteParameterButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _deleteParameterButton.Click
        Try
            Dim parameters As New ArrayList
            Dim parameter As TemplateParameterItem
            For Each range As Syncfusion.Windows.Forms.Grid.GridRangeInfo In _parameterGrid.Selections.GetSelectedRows(False, False)
                For row As Integer = range.Top To range.Bottom
                    parameters.Add(_parameters.Item(row - 1))
                Next
            Next
            Dim msg As String
            ' A single selection names the parameter in the prompt. Any other count uses the
            ' generic text, and an empty selection removes nothing.
            If parameters.Count = 1 Then
                parameter = CType(parameters(0), TemplateParameterItem)
                msg = "Do you want to remove parameter '" + parameter.Name + "'?"
            Else
                msg = "Do you want to remove the selected parameters?"
            End If
            If Util.EvalMessageBox(msg, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                For Each parameter In parameters
                    _parameters.Remove(parameter)
                Next
                UpdateParameters()
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog result is set only after Verify passes; setting it closes the modal form.
    ''' </summary>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            If Verify() Then
                DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both name lists hold uppercased names of the current reactants and parameters and are passed
    ''' to NewReactantDialog. On OK the new reactant is added and the list is sorted, and both views
    ''' are refreshed before it is selected, so the list box already contains it.
    ''' </summary>
    Private Sub _newReactantButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newReactantButton.Click
        Dim reactant As ReactantItem = Nothing
        Try
            Dim reactantNames As New Specialized.StringCollection
            For Each r As ReactantItem In _reactants
                reactantNames.Add(r.Name.ToUpper)
            Next
            Dim parameterNames As New Specialized.StringCollection
            For Each p As TemplateParameterItem In _parameters
                parameterNames.Add(p.Name.ToUpper)
            Next

            Dim dlg As New NewReactantDialog
            If dlg.DoModal(Me, reactant, reactantNames, parameterNames) = DialogResult.OK Then
                _reactants.Add(reactant)
                _reactants.Sort()

                UpdateInteractionCombos()
                UpdateReactants()
                _reactantsListBox.SelectedItem = reactant
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _deleteReactantButton_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles _deleteReactantButton.Click
        Try
            Dim reactant As ReactantItem = CType(_reactantsListBox.SelectedItem, ReactantItem)
            If Util.EvalMessageBox("Do you want to remove reactant '" + reactant.Name + "'?", _
               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' After removal the interaction combos and list are rebuilt, and selection moves
                ' to the first reactant, or to none when the list is empty.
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
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when VerifyInteractionModel passes. It lists analyte concentrations first, marking
    ''' mass-transfer analytes "(solution)", then parses GetInteractionModelExpression(False). That
    ''' form has no $n definitions, so every entry after the first ";" is Name=rate|initial.
    ''' </summary>
    Private Sub _rateEqsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _rateEqsButton.Click
        Try
            If VerifyInteractionModel() = False Then
                Exit Sub
            End If

            Dim exprs, e3, re As String, reactant As ReactantItem, analyte As AnalyteItem
            Dim iv, name, rate, e1 As String, rateEqsDlg As RateEquationsDialog

            exprs = ""
            For Each reactant In _reactants
                If TypeOf reactant Is AnalyteItem Then
                    analyte = CType(reactant, AnalyteItem)
                    If analyte.MassTransfer <> "" Then
                        name = analyte.Name + "(solution)"
                    Else
                        name = analyte.Name
                    End If
                    exprs = exprs & name & " = " & analyte.Conc & vbCrLf
                End If
            Next
            exprs += vbCrLf

            e1 = GetInteractionModelExpression(False)
            ' The response is the text before the first ";". A leading "0" and then a leading "+"
            ' are stripped, so "0 + AL + B" becomes "AL + B", and a bare "0" becomes empty.
            e3 = e1.Substring(0, e1.IndexOf(";"))
            If e3.Substring(0, 1) = "0" Then
                e3 = e3.Substring(1).Trim
            End If
            If e3 <> "" Then
                If e3.Substring(0, 1) = "+" Then
                    e3 = e3.Substring(1).Trim
                End If
            End If

            e1 = e1.Substring(e1.IndexOf(";") + 1)
            Dim rates As String() = e1.Split(";"c)
            For Each r As String In rates
                If r <> "" Then
                    name = r.Substring(0, r.IndexOf("="))
                    ' The rate lies between "=" and "|". For "AL=0 + (x)|0" the name is "AL", the
                    ' rate "0 + (x)" is trimmed to "(x)", and the initial value is "0", giving
                    ' "AL[0] = 0" and "dAL/dt = (x)".
                    rate = r.Substring(r.IndexOf("=") + 1, r.IndexOf("|") - r.IndexOf("=") - 1)
                    If rate.Substring(0, 1) = "0" Then
                        rate = rate.Substring(1).Trim
                    End If
                    If rate.Substring(0, 1) = "+" Then
                        rate = rate.Substring(1).Trim
                    End If

                    iv = r.Substring(r.IndexOf("|") + 1)
                    exprs = exprs & name & "[0] = " & iv
                    exprs = exprs & vbCrLf & "d" & name & "/dt = " & rate
                    exprs = exprs + vbCrLf + vbCrLf
                End If
            Next
            re = exprs + "Total response:" + vbCrLf + e3
            rateEqsDlg = New RateEquationsDialog
            ' The window is titled with the trimmed model name, or "Rate Equations" when no name
            ' has been entered.
            If _modelNameTextBox.Text.Trim = "" Then
                rateEqsDlg.DoModal(Me, "Rate Equations", re)
            Else
                rateEqsDlg.DoModal(Me, _modelNameTextBox.Text.Trim, re)
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic()
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overlays the current cell with the grid's alpha-blend selection color after it is drawn. The
    ''' brush is created per cell and disposed by Using.
    ''' </summary>
    Private Sub _parameterGrid_CellDrawn(ByVal sender As Object, _
    ByVal e As Syncfusion.Windows.Forms.Grid.GridDrawCellEventArgs) _
    Handles _parameterGrid.CellDrawn
        Try
            Dim currentCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell
            currentCell = _parameterGrid.CurrentCell
            If e.ColIndex = currentCell.ColIndex AndAlso e.RowIndex = currentCell.RowIndex Then
                Using brush As New Drawing.SolidBrush(_parameterGrid.AlphaBlendSelectionColor)
                    e.Graphics.FillRectangle(brush, e.Bounds)
                End Using
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checking enables the text box only as far as the check box itself is enabled. Unchecking
    ''' clears the text so no stale mass-transfer value remains.
    ''' </summary>
    Private Sub _massTransferCheckBox_CheckedChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles _massTransferCheckBox.CheckedChanged
        Try
            If _massTransferCheckBox.Checked = True Then
                _massTransferTextBox.Enabled = _massTransferCheckBox.Enabled
            Else
                _massTransferTextBox.Text = ""
                _massTransferTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern for the analyte molecular weight: checking mirrors the check box's
    ''' enabled state, and unchecking clears and disables the text box.
    ''' </summary>
    Private Sub _analyteMolecularWeightCheckBox_CheckedChanged( _
    ByVal sender As Object, ByVal e As EventArgs) Handles _analyteMolecularWeightCheckBox.CheckedChanged
        Try
            If _analyteMolecularWeightCheckBox.Checked = True Then
                _analyteMolecularWeightTextBox.Enabled = _
                _analyteMolecularWeightCheckBox.Enabled
            Else
                _analyteMolecularWeightTextBox.Text = ""
                _analyteMolecularWeightTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern for the ligand molecular weight text box.
    ''' </summary>
    Private Sub _ligandMolecularWeightCheckBox_CheckedChanged( _
    ByVal sender As Object, ByVal e As EventArgs) Handles _ligandMolecularWeightCheckBox.CheckedChanged
        Try
            If _ligandMolecularWeightCheckBox.Checked = True Then
                _ligandMolecularWeightTextBox.Enabled = _
                _ligandMolecularWeightCheckBox.Enabled
            Else
                _ligandMolecularWeightTextBox.Text = ""
                _ligandMolecularWeightTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern for the complex molecular weight text box.
    ''' </summary>
    Private Sub _complexMolecularWeightCheckBox_CheckedChanged( _
    ByVal sender As Object, ByVal e As EventArgs) Handles _complexMolecularWeightCheckBox.CheckedChanged
        Try
            If _complexMolecularWeightCheckBox.Checked = True Then
                _complexMolecularWeightTextBox.Enabled = _
                _complexMolecularWeightCheckBox.Enabled
            Else
                _complexMolecularWeightTextBox.Text = ""
                _complexMolecularWeightTextBox.Enabled = False
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
