' Shows a modal dialog for choosing a printer and what to print: file properties, audit trail,
' keyword table, and evaluation items with their print sections. DoModal fills the controls from a
' PrinterDialogConfiguration through InitializePrintOutContent, which also keeps that
' configuration in _configuration. Checking any radio button then rebuilds the item tree from that
' stored configuration. The OK button closes the dialog only after Verify passes, and only then
' does DoModal write the choices back. Section check boxes and the All mode change each
' PrintSection's Inclusion directly, so those changes stand even if the dialog is cancelled.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports System.Collections.Specialized

Friend Class PrinterDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>
    ''' Returns the form's DialogResult. printerName and configuration are written only on OK, so
    ''' after Cancel they keep their incoming values.
    ''' </summary>
    Friend Function DoModal(ByVal owner As System.Windows.Forms.Form, ByRef printerName As String, ByRef configuration As PrinterDialogConfiguration) As DialogResult

        _selectPrinterControl.Initialize("Solrato S200 Evaluation Software", False)

        ' Must run before ShowDialog: setting a radio button's Checked here raises
        ' RadioButton_CheckedChanged, which reads _configuration.
        InitializePrintOutContent(configuration)

        Icon = owner.Icon
        StartPosition = FormStartPosition.CenterParent

        If ShowDialog(owner) = DialogResult.OK Then

            printerName = _selectPrinterControl.SelectedPrinter
            ' Requiring Enabled as well as Checked means content that was unavailable on entry
            ' always comes back False.
            configuration.containsFileProperties = (_filePropertiesCheckBox.Enabled AndAlso _filePropertiesCheckBox.Checked)
            configuration.containsAuditTrail = (_auditTrailCheckBox.Enabled AndAlso _auditTrailCheckBox.Checked)
            configuration.containsKeywordTable = (_keywordTableCheckBox.Enabled AndAlso _keywordTableCheckBox.Checked)
            If _noneRadioButton.Checked Then
                configuration.evaluationItems.selection = EvaluationItemSelection.None
            ElseIf _allItemsRadioButton.Checked Then
                configuration.evaluationItems.selection = EvaluationItemSelection.All
            ElseIf _currentItemRadioButton.Checked Then
                configuration.evaluationItems.selection = EvaluationItemSelection.Current
            ElseIf _selectionRadioButton.Checked Then
                configuration.evaluationItems.selection = EvaluationItemSelection.Selection
                ' Only the Selection mode refreshes selectedEvalItemNames; the other modes leave
                ' whatever list was already there.
                configuration.evaluationItems.selectedEvalItemNames = GetSelectedRange()
            End If

        End If

        Return DialogResult

    End Function

    ''' <summary>
    ''' Kept so the radio button handler can rebuild the tree from the same evaluation items after
    ''' DoModal has passed them in.
    ''' </summary>
    Private _configuration As PrinterDialogConfiguration

    Private Sub InitializePrintOutContent(ByVal configuration As PrinterDialogConfiguration)
        _configuration = configuration
        ' File properties stays visible but disabled when unavailable, whereas the keyword table
        ' and audit trail check boxes are hidden instead.
        _filePropertiesCheckBox.Enabled = configuration.containsFileProperties
        _filePropertiesCheckBox.Checked = configuration.containsFileProperties
        _keywordTableCheckBox.Visible = configuration.containsKeywordTable
        _keywordTableCheckBox.Enabled = configuration.containsKeywordTable
        ' The keyword table always starts unchecked, even when it is available.
        _keywordTableCheckBox.Checked = False
        _auditTrailCheckBox.Visible = configuration.containsAuditTrail
        _auditTrailCheckBox.Enabled = configuration.containsAuditTrail
        ' The audit trail is pre-checked only when it is available and the GxP package is
        ' installed.
        _auditTrailCheckBox.Checked = configuration.containsAuditTrail AndAlso S200EvalSettings.GxpPackageInstalled

        ' With no evaluation items, the only choice is None, so every other item option and the
        ' tree are disabled.
        If configuration.evaluationItems.evalItems.Count = 0 Then
            _noneRadioButton.Checked = True
            _allItemsRadioButton.Enabled = False
            _currentItemRadioButton.Enabled = False
            _selectionRadioButton.Enabled = False
            _evaluationItemsTreeView.Enabled = False
        Else
            _currentItemRadioButton.Enabled = configuration.evaluationItems.allowCurrentWindow
            Select Case configuration.evaluationItems.selection
                Case EvaluationItemSelection.None
                    _noneRadioButton.Checked = True
                Case EvaluationItemSelection.All
                    _allItemsRadioButton.Checked = True
                Case EvaluationItemSelection.Current
                    ' A requested Current selection falls back to All when the current window may
                    ' not be used, because that radio button is disabled.
                    If configuration.evaluationItems.allowCurrentWindow Then
                        _currentItemRadioButton.Checked = True
                    Else
                        _allItemsRadioButton.Checked = True
                    End If
                Case EvaluationItemSelection.Selection
                    _selectionRadioButton.Checked = True
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Collects the text of checked top-level item nodes only, not their sections. For example,
    ''' items A and B with only B checked give {"B"}. An item node becomes checked when one of its
    ''' sections is checked or loads as Printed.
    ''' </summary>
    Private Function GetSelectedRange() As StringCollection
        Dim tmp As New StringCollection
        For Each itemNode As TreeNode In _evaluationItemsTreeView.Nodes
            If itemNode.Checked Then
                tmp.Add(itemNode.Text)
            End If
        Next
        Return tmp
    End Function

    ''' <summary>
    ''' Counts how many pages would be printed, after the printer control's own check passes. Each
    ''' checked content box counts one. Current and All count one each, None counts nothing, and
    ''' Selection counts its checked items. For example, None with all three boxes unchecked gives
    ''' 0, which shows the warning and returns False.
    ''' </summary>
    Private Function Verify() As Boolean

        If Not _selectPrinterControl.Verify Then Return False

        Dim countChecked As Integer = 0
        If _filePropertiesCheckBox.Checked Then
            countChecked += 1
        End If
        If _auditTrailCheckBox.Checked Then
            countChecked += 1
        End If
        If _keywordTableCheckBox.Checked Then
            countChecked += 1
        End If
        If _noneRadioButton.Checked Then
            countChecked += 0
        End If
        If _currentItemRadioButton.Checked Then
            countChecked += 1
        End If
        If _allItemsRadioButton.Checked Then
            countChecked += 1
        End If
        If _selectionRadioButton.Checked Then
            countChecked += GetSelectedRange().Count
        End If
        If countChecked = 0 Then
            System.Windows.Forms.MessageBox.Show("At least one page must be printed.", "Solrato S200 Evaluation Software", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True
    End Function

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' Setting DialogResult closes the modal form, so a failed Verify keeps the dialog open
            ' for correction.
            If Not Verify() Then Exit Sub
            DialogResult = DialogResult.OK
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            Util.ShowHelpTopic(Me, Util.HelpTopic.Print)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Indexes into _imageList that stand in for check marks while the tree is read-only and shows
    ''' icons instead of check boxes.
    ''' </summary>
    Private Const _IMG_IDX_UNCHECKED As Integer = 0
    Private Const _IMG_IDX_CHECKED As Integer = 1

    ''' <summary>
    ''' Both the button being unchecked and the one being checked raise this event, so the work
    ''' happens only for the newly checked one. Only Selection makes the tree editable with real
    ''' check boxes; the other modes show a disabled tree with icons.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _allItemsRadioButton.CheckedChanged, _currentItemRadioButton.CheckedChanged, _selectionRadioButton.CheckedChanged, _noneRadioButton.CheckedChanged
        Try
            If CType(sender, System.Windows.Forms.RadioButton).Checked() Then
                ' Paired with EndUpdate in the Finally block so the tree repaints even if an item
                ' throws while being rebuilt.
                _evaluationItemsTreeView.BeginUpdate()
                If _selectionRadioButton.Checked Then
                    _evaluationItemsTreeView.CheckBoxes = True
                    _evaluationItemsTreeView.Enabled = True
                    _evaluationItemsTreeView.ImageList = Nothing
                    _evaluationItemsTreeView.BackColor = SystemColors.Window
                Else
                    _evaluationItemsTreeView.CheckBoxes = False
                    _evaluationItemsTreeView.Enabled = False
                    _evaluationItemsTreeView.ImageList = _imageList
                    _evaluationItemsTreeView.BackColor = SystemColors.Control
                End If

                _evaluationItemsTreeView.Nodes.Clear()
                Dim eval As EvaluationItemBase
                Dim section As PrintSection
                Dim evalNode As TreeNode
                For Each eval In _configuration.evaluationItems.evalItems
                    ' Each item is prepared and its print sections are refreshed before they are
                    ' read, on every mode change.
                    eval.TriggerOpenItemSpecific()
                    eval.UpdatePrintSections()
                    evalNode = _evaluationItemsTreeView.Nodes.Add(eval.Name)
                    If _evaluationItemsTreeView.CheckBoxes Then
                        evalNode.Checked = False
                    Else
                        evalNode.ImageIndex = _IMG_IDX_UNCHECKED
                    End If
                    For Each section In eval.PrintSections
                        ' Sections with any other inclusion status get no node and cannot be
                        ' chosen here.
                        If section.Inclusion = PrintInclusionStatus.Visible Or section.Inclusion = PrintInclusionStatus.Printed Then
                            Dim sectionNode As TreeNode = evalNode.Nodes.Add(section.SectionDisplayName)
                            evalNode.Expand()
                            ' Tag is set before Checked because setting Checked raises AfterCheck,
                            ' which casts Tag to a PrintSection.
                            sectionNode.Tag = section
                            If section.Inclusion = PrintInclusionStatus.Printed Then
                                If _evaluationItemsTreeView.CheckBoxes Then
                                    sectionNode.Checked = True
                                    evalNode.Checked = True
                                Else
                                    evalNode.ImageIndex = _IMG_IDX_CHECKED
                                End If
                            ElseIf section.Inclusion = PrintInclusionStatus.Visible And _allItemsRadioButton.Checked Then
                                section.Inclusion = PrintInclusionStatus.Printed
                            End If
                        End If
                    Next
                Next
                If _noneRadioButton.Checked Then
                    For Each evalNode In _evaluationItemsTreeView.Nodes
                        evalNode.ImageIndex = _IMG_IDX_UNCHECKED
                    Next
                ElseIf _currentItemRadioButton.Checked Then
                    For Each evalNode In _evaluationItemsTreeView.Nodes
                        ' Marks only the node whose text matches the current window name. If no
                        ' name matches, nothing shows as checked.
                        If evalNode.Text = _configuration.evaluationItems.currentWindowName Then
                            evalNode.ImageIndex = _IMG_IDX_CHECKED
                        Else
                            evalNode.ImageIndex = _IMG_IDX_UNCHECKED
                        End If
                    Next
                ElseIf _allItemsRadioButton.Checked Then
                    For Each evalNode In _evaluationItemsTreeView.Nodes
                        Dim sectionNode As TreeNode
                        For Each sectionNode In evalNode.Nodes
                            sectionNode.ImageIndex = _IMG_IDX_CHECKED
                        Next
                        evalNode.ImageIndex = _IMG_IDX_CHECKED
                    Next
                ElseIf _selectionRadioButton.Checked Then
                    ' nothing to do
                End If
                ' Clears any highlight. BeforeSelect also cancels every later selection.
                _evaluationItemsTreeView.SelectedNode = Nothing
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            _evaluationItemsTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Unchecking an item node unchecks each of its sections, and each of those raises this event
    ''' again, setting that section to Visible. Checking a section marks it Printed and checks its
    ''' item node. Checking an item node alone does not check its sections.
    ''' </summary>
    Private Sub _evaluationItemsTreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _evaluationItemsTreeView.AfterCheck

        Dim childNode As TreeNode
        Dim node As PrintSection
        Try
            If e.Node.Parent Is Nothing Then
                If Not e.Node.Checked Then
                    For Each childNode In e.Node.Nodes
                        childNode.Checked = False
                    Next
                End If
            Else
                ' Tag holds the PrintSection stored when the tree was built.
                node = CType(e.Node.Tag, PrintSection)
                If e.Node.Checked Then
                    node.Inclusion = PrintInclusionStatus.Printed
                    e.Node.Parent.Checked = True
                Else
                    node.Inclusion = PrintInclusionStatus.Visible
                End If
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _evaluationItemsTreeView_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _evaluationItemsTreeView.BeforeCollapse
        Try
            ' Collapsing is always cancelled so that section nodes stay in view.
            e.Cancel = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _evaluationItemsTreeView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _evaluationItemsTreeView.BeforeSelect
        Try
            ' Selection is always cancelled. Check boxes can still be toggled because checking
            ' does not require selecting a node.
            e.Cancel = True
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

End Class
