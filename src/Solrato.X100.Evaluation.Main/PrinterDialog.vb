' A modal print-options form that lets the user pick a printer and choose what goes into a
' printout: file properties, a keyword table, and evaluation items (none, all, the current one, or
' a hand-picked set). DoModal loads the passed configuration into the controls, shows the form,
' and on OK writes the choices back into that same configuration object and the ByRef printer
' name. Ticking section nodes in the tree changes each PrintSection's Inclusion right away. The
' first value of every touched section is therefore kept in _originalInclusions and restored when
' the dialog is not confirmed. The OK button closes the form only after Verify accepts the
' choices.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports Solrato.X100.Evaluation.EvaluationManagement

Friend Class PrinterDialog

    ''' <summary>
    ''' Configuration given to DoModal, kept so RadioButton_CheckedChanged can rebuild the tree from
    ''' its evaluation items.
    ''' </summary>
    Dim _configuration As PrinterDialogConfiguration
    ''' <summary>
    ''' Maps each PrintSection changed while the dialog is open to its Inclusion before the first
    ''' change; later changes do not overwrite the entry, so restoring yields the state from before
    ''' the dialog.
    ''' </summary>
    Private _originalInclusions As New Dictionary(Of PrintSection, PrintInclusionStatus)
    ''' <summary>
    ''' Image indexes into _imageList, used for item nodes when the tree shows images instead of
    ''' check boxes: 1 marks an item that will print, 0 one that will not.
    ''' </summary>
    Private Const _IMG_IDX_CHECKED As Integer = 1
    Private Const _IMG_IDX_UNCHECKED As Integer = 0

    '-------------------------------------------------------------------------------
    Friend Function [DoModal](ByVal owner As Form, _
                              ByRef printerName As String, _
                              ByRef configuration As PrinterDialogConfiguration) As System.Windows.Forms.DialogResult

        _selectPrinterControl.Initialize(X100EvalGlobal.APPLICATION_FULLNAME)

        ' Cleared before initializing, so the map holds only changes made during this showing.
        _originalInclusions.Clear()
        Call InitializePrintOutContent(configuration)

        Me.Icon = owner.Icon
        Me.StartPosition = FormStartPosition.CenterParent


        ' Any close other than OK (Cancel or the close box) puts back every changed section's
        ' Inclusion, because tree edits already wrote to the shared PrintSection objects.
        If Me.ShowDialog(owner) <> DialogResult.OK Then
            For Each pair As KeyValuePair(Of PrintSection, PrintInclusionStatus) In _originalInclusions
                pair.Key.Inclusion = pair.Value
            Next
            ' On this path printerName and configuration are left as passed in.
            Return Me.DialogResult
        End If

        printerName = _selectPrinterControl.SelectedPrinter
        ' A disabled box counts as not printed even if it is checked.
        configuration.containsFileProperties = _filePropertiesCheckBox.Enabled AndAlso _filePropertiesCheckBox.Checked
        configuration.containsKeywordTable = _keywordTableCheckBox.Enabled AndAlso _keywordTableCheckBox.Checked

        ' If no radio button is checked, selection keeps its incoming value; selectedEvalItemNames
        ' is replaced only in Selection mode.
        If _noneRadioButton.Checked Then
            configuration.evaluationItems.selection = EvaluationItemSelection.None
        ElseIf _allItemsRadioButton.Checked Then
            configuration.evaluationItems.selection = EvaluationItemSelection.All
        ElseIf _currentItemRadioButton.Checked Then
            configuration.evaluationItems.selection = EvaluationItemSelection.Current
        ElseIf _selectionRadioButton.Checked Then
            configuration.evaluationItems.selection = EvaluationItemSelection.Selection
            configuration.evaluationItems.selectedEvalItemNames = GetSelectedRange()
        End If
        Return Me.DialogResult

    End Function

    '-------------------------------------------------------------------------------
    Private Sub InitializePrintOutContent(ByVal configuration As PrinterDialogConfiguration)

        ' Stored before any radio button is checked below, because checking one raises
        ' CheckedChanged, which reads _configuration to fill the tree.
        _configuration = configuration

        ' Initialize ":: File Properties"
        _filePropertiesCheckBox.Enabled = configuration.containsFileProperties
        ' File properties are enabled and pre-checked exactly when the configuration reports them
        ' available.
        _filePropertiesCheckBox.Checked = configuration.containsFileProperties

        ' Initialize ":: Keyword Table"
        _keywordTableCheckBox.Visible = configuration.containsKeywordTable
        ' The keyword table is shown and enabled only when available, but always starts unchecked.
        _keywordTableCheckBox.Enabled = configuration.containsKeywordTable
        _keywordTableCheckBox.Checked = False

        ' Initialize ":: Evaluation Items"
        If configuration.evaluationItems.evalItems.Count = 0 Then
            ' With no evaluation items only "None" is possible, so the other choices and the tree
            ' are disabled.
            _noneRadioButton.Checked = True
            _allItemsRadioButton.Enabled = False
            _currentItemRadioButton.Enabled = False
            _selectionRadioButton.Enabled = False
            _evaluationItemsTreeView.Enabled = False
        Else

            ' The current-item choice is offered only when allowCurrentWindow is set.
            _currentItemRadioButton.Enabled = configuration.evaluationItems.allowCurrentWindow

            Select Case configuration.evaluationItems.selection
                Case EvaluationItemSelection.None
                    _noneRadioButton.Checked = True
                Case EvaluationItemSelection.All
                    _allItemsRadioButton.Checked = True
                Case EvaluationItemSelection.Current
                    ' A requested Current selection falls back to All when no current window is
                    ' allowed; for example selection = Current with allowCurrentWindow = False
                    ' checks the All button.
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

    '-------------------------------------------------------------------------------
    Private Function GetSelectedRange() As Specialized.StringCollection

        ' Collects the Text of every checked top-level node, which are item names; section nodes
        ' are not included. Returns an empty collection when nothing is checked.
        Dim selectedRange As New Specialized.StringCollection

        Dim rootNode As TreeNode
        For Each rootNode In _evaluationItemsTreeView.Nodes
            If rootNode.Checked Then
                selectedRange.Add(rootNode.Text)
            End If
        Next

        Return selectedRange

    End Function

    '-------------------------------------------------------------------------------
    Private Function Verify() As Boolean

        ' The printer choice is validated first; if it fails, no page count is attempted.
        If Not _selectPrinterControl.Verify() Then
            Return False
        End If

        ' pageCount is a rough count used only to reject an empty printout: file properties plus
        ' Selection with two checked items gives 3, while None with both boxes unchecked gives 0
        ' and the warning.
        Dim pageCount As Integer = 0

        ' Order of items in summary
        If _filePropertiesCheckBox.Checked Then
            pageCount += 1
        End If
        If _keywordTableCheckBox.Checked Then
            pageCount += 1
        End If

        If _noneRadioButton.Checked Then
            pageCount += 0
        End If
        If _currentItemRadioButton.Checked Then
            pageCount += 1
        End If

        If _allItemsRadioButton.Checked Then
            ' All counts as one page regardless of how many items exist.
            pageCount += 1
        End If
        If _selectionRadioButton.Checked Then
            Dim selectedRange As Specialized.StringCollection = GetSelectedRange()
            ' Selection counts one page per checked item, so Selection with nothing checked alone
            ' fails.
            pageCount += selectedRange.Count
        End If

        If pageCount = 0 Then
            MessageBox.Show("At least one page must be printed.", _
                X100EvalGlobal.APPLICATION_FULLNAME, _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Return True

    End Function


#Region " UI "

    '-------------------------------------------------------------------------------
    Private Sub _okButton_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                                Handles _okButton.Click
        Try

            ' A failed check leaves the form open; Verify or the printer control reports the
            ' reason.
            If Verify() = False Then
                Return
            End If

            ' Setting DialogResult closes the modal form and makes ShowDialog in DoModal return
            ' OK.
            DialogResult = System.Windows.Forms.DialogResult.OK

        Catch ex As Exception
            ' Errors are shown instead of propagated, and DialogResult stays unset, so the dialog
            ' remains open.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) _
                                           Handles _allItemsRadioButton.CheckedChanged, _
                                                    _currentItemRadioButton.CheckedChanged, _
                                                    _selectionRadioButton.CheckedChanged, _
                                                    _noneRadioButton.CheckedChanged

        Try

            ' CheckedChanged fires both for the button losing its check and the one gaining it;
            ' only the gaining one rebuilds the tree.
            If CType(sender, RadioButton).Checked = False Then
                Return
            End If

            ' Repainting is suspended during the rebuild; EndUpdate runs in Finally.
            _evaluationItemsTreeView.BeginUpdate()

            ' Selection pushed so show nodes
            If _selectionRadioButton.Checked Then
                _evaluationItemsTreeView.CheckBoxes = True    ' To show selectable items
                _evaluationItemsTreeView.Enabled = True
                _evaluationItemsTreeView.ImageList = Nothing ' To enable the display of check boxes
                _evaluationItemsTreeView.BackColor = SystemColors.Window

            Else
                ' Others so show images
                _evaluationItemsTreeView.CheckBoxes = False    ' Hide selectable items
                ' For None, All and Current the tree is a greyed, read-only preview.
                _evaluationItemsTreeView.Enabled = False
                _evaluationItemsTreeView.ImageList = _imageList
                _evaluationItemsTreeView.BackColor = SystemColors.Control
            End If

            ' The tree is rebuilt from scratch on each switch, so node check states come from the
            ' sections' current Inclusion values.
            _evaluationItemsTreeView.Nodes.Clear()

            ' Add data from existing evaluation items
            Dim item As EvaluationItemBase
            For Each item In _configuration.evaluationItems.evalItems
                Dim section As PrintSection
                ' Refreshes the item's sections before they are read below.
                item.UpdatePrintSections()

                Dim root As TreeNode = _evaluationItemsTreeView.Nodes.Add(item.Name)
                If _evaluationItemsTreeView.CheckBoxes = True Then
                    root.Checked = False 'Default
                Else
                    root.ImageIndex = _IMG_IDX_UNCHECKED 'Default
                End If

                For Each section In item.PrintSections

                    ' Only sections whose status is NotSelected or Selected appear; an item with
                    ' none of these shows as a bare item node.
                    If section.Inclusion = PrintInclusionStatus.NotSelected Or section.Inclusion = PrintInclusionStatus.Selected Then

                        Dim curNode As TreeNode = root.Nodes.Add(section.SectionDisplayName)
                        ' Expanded so sections are visible; BeforeCollapse keeps it that way.
                        root.Expand()

                        ' The Tag links the node to its PrintSection so AfterCheck can update it.
                        curNode.Tag = section
                        If section.Inclusion = PrintInclusionStatus.Selected Then
                            If _evaluationItemsTreeView.CheckBoxes = True Then
                                ' An item is checked when any of its sections is selected. Setting
                                ' Checked here raises AfterCheck, which records the section's
                                ' original status.
                                root.Checked = True
                                curNode.Checked = True
                            Else
                                root.ImageIndex = _IMG_IDX_CHECKED
                            End If
                        End If

                    End If

                Next
            Next

            ' In the preview modes each item's image is set by the chosen mode, replacing what the
            ' loop above set; for Current with currentWindowName "A", only the node whose text is
            ' exactly "A" gets index 1.
            If _noneRadioButton.Checked Then
                For Each node As TreeNode In _evaluationItemsTreeView.Nodes
                    node.ImageIndex = _IMG_IDX_UNCHECKED
                Next

            ElseIf _currentItemRadioButton.Checked Then
                For Each node As TreeNode In _evaluationItemsTreeView.Nodes
                    If node.Text = _configuration.evaluationItems.currentWindowName Then
                        node.ImageIndex = _IMG_IDX_CHECKED
                    Else
                        node.ImageIndex = _IMG_IDX_UNCHECKED
                    End If
                Next

            ElseIf _allItemsRadioButton.Checked Then
                For Each node As TreeNode In _evaluationItemsTreeView.Nodes
                    node.ImageIndex = _IMG_IDX_CHECKED
                Next

            ElseIf _selectionRadioButton.Checked Then
            End If

            ' No node is left highlighted; BeforeSelect also blocks user selection.
            _evaluationItemsTreeView.SelectedNode = Nothing

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        Finally
            _evaluationItemsTreeView.EndUpdate()
        End Try


    End Sub

    '-------------------------------------------------------------------------------
    Private Sub _evaluationItemsTreeView_AfterCheck(ByVal sender As Object, _
                                                    ByVal e As System.Windows.Forms.TreeViewEventArgs) _
                                                    Handles _evaluationItemsTreeView.AfterCheck

        Try
            ' Unchecking an item unchecks each of its sections, and each of those raises
            ' AfterCheck and becomes NotSelected; checking an item does not check its sections.
            If e.Node.Parent Is Nothing Then
                If e.Node.Checked = False Then
                    For Each child As TreeNode In e.Node.Nodes
                        child.Checked = False
                    Next
                End If

            Else
                ' A section node writes its check state straight into its PrintSection.
                Dim range As PrintSection = CType(e.Node.Tag, PrintSection)
                ' Only the value before the first change is recorded, so DoModal can restore it on
                ' cancel.
                If Not _originalInclusions.ContainsKey(range) Then
                    _originalInclusions.Add(range, range.Inclusion)
                End If
                If e.Node.Checked Then
                    range.Inclusion = PrintInclusionStatus.Selected
                    ' Checking a section also checks its item, so GetSelectedRange returns that
                    ' item's name; the item's own AfterCheck then does nothing because it is
                    ' checked.
                    e.Node.Parent.Checked = True
                Else
                    range.Inclusion = PrintInclusionStatus.NotSelected
                End If
            End If

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub _evaluationItemsTreeView_BeforeCollapse(ByVal sender As Object, _
                                                        ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
                                                        Handles _evaluationItemsTreeView.BeforeCollapse
        Try

            ' Collapsing is always cancelled so sections stay visible.
            e.Cancel = True

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub _evaluationItemsTreeView_BeforeSelect(ByVal sender As Object, _
                                                      ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
                                                      Handles _evaluationItemsTreeView.BeforeSelect
        Try

            ' Node selection is always cancelled; the tree is used only for checking.
            e.Cancel = True

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

#Region " Help "
    '-------------------------------------------------------------------------------
    Private Sub _helpButton_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles _helpButton.Click
        Try

            ' Opens the Print help topic through the main form.
            X100EvalGlobal.MainForm.ShowHelpNavigator(Me, "Main_" + Util.HelpTopic.Print.ToString, "", False, True)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub PrinterDialog_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try

            ' Each time the dialog is activated the main form's help navigator is pointed at the
            ' Print topic, passing the topic name twice and different flags than the help button.
            X100EvalGlobal.MainForm.ShowHelpNavigator(Me, "Main_" + Util.HelpTopic.Print.ToString, "Main_" + Util.HelpTopic.Print.ToString, False, False)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

#End Region

End Class
