' Edits the name and content type of one VariableItem in a modal dialog. DoModal stores the item
' and both collections, fills the controls through Initialize and shows the form. The OK button
' closes it only when Verify passes. DoModal then writes the trimmed name and the chosen content
' type back to the item. The combo index maps to four LlFieldType values in the same order in
' Initialize and DoModal.
Imports System.ComponentModel

Namespace Designer
    Friend Class VariableDialog

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Changes reach variable only on OK; Cancel or closing the window leaves it untouched. The
        ''' collections serve only for the duplicate-name checks in Verify.
        ''' </summary>
        Public Function DoModal(ByVal parent As Form, ByVal variable As VariableItem, ByVal variables As VariableCollection, ByVal columnVariables As VariableCollection) As DialogResult
            Me._variable = variable
            Me._variables = variables
            Me._columnVariables = columnVariables
            Me.Initialize()

            Me.StartPosition = FormStartPosition.CenterParent
            Me.Icon = parent.Icon
            Me.ShowDialog(parent)
            If Me.DialogResult = DialogResult.OK Then
                variable.SetName(Me._nameTextBox.Text.Trim())
                ' The index order matches the Items added in Initialize; for example, index 2 maps
                ' to RTF. With no selection (index -1) the content type is left unchanged.
                Select Case Me._contentTypeComboBox.SelectedIndex
                    Case Is = 0
                        variable.SetContentType(combit.ListLabel14.LlFieldType.Text)
                    Case Is = 1
                        variable.SetContentType(combit.ListLabel14.LlFieldType.Drawing_hMeta)
                    Case Is = 2
                        variable.SetContentType(combit.ListLabel14.LlFieldType.RTF)
                    Case Is = 3
                        variable.SetContentType(combit.ListLabel14.LlFieldType.HTML)
                End Select

            End If

            ' Clears the references so the dialog keeps no hold on the caller's data after
            ' returning.
            Me._variable = Nothing
            Me._variables = Nothing
            Me._columnVariables = Nothing
            Return Me.DialogResult
        End Function

        Private _variable As VariableItem
        Private _variables As VariableCollection
        Private _columnVariables As VariableCollection

        Private Sub Initialize()
            Me._nameTextBox.Text = Me._variable.Name
            Me._contentTypeComboBox.Items.Add("Text")
            Me._contentTypeComboBox.Items.Add("Meta File Handle (Chart)")
            Me._contentTypeComboBox.Items.Add("RTF")
            Me._contentTypeComboBox.Items.Add("HTML")
            ' A content type outside these four leaves the combo box with no selection.
            Select Case Me._variable.ContentType
                Case Is = combit.ListLabel14.LlFieldType.Text
                    Me._contentTypeComboBox.SelectedIndex = 0
                Case Is = combit.ListLabel14.LlFieldType.Drawing_hMeta
                    Me._contentTypeComboBox.SelectedIndex = 1
                Case Is = combit.ListLabel14.LlFieldType.RTF
                    Me._contentTypeComboBox.SelectedIndex = 2
                Case Is = combit.ListLabel14.LlFieldType.HTML
                    Me._contentTypeComboBox.SelectedIndex = 3
            End Select
        End Sub

        ''' <summary>
        ''' The name must be non-empty after trimming and unused by any other item in either
        ''' collection. The Is comparison lets a variable keep its own name: for "Total" renamed to
        ''' "Total", _variables("Total") is the same object, so the check passes.
        ''' </summary>
        Private Function Verify() As Boolean
            Dim name As String = Me._nameTextBox.Text.Trim()
            If name.Length = 0 Then
                Me._nameTextBox.SelectAll()
                MessageDialogBox.ShowDialog("Enter a name for the variable", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            If Me._variables.Contains(name) AndAlso Not (Me._variable Is Me._variables(name)) Then
                Me._nameTextBox.SelectAll()
                MessageDialogBox.ShowDialog("Enter a name for the variable", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            If Me._columnVariables.Contains(name) AndAlso Not (Me._variable Is Me._columnVariables(name)) Then
                Me._nameTextBox.SelectAll()
                MessageDialogBox.ShowDialog("Enter a name for the variable", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Return True
        End Function

        Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
            Me.DialogResult = DialogResult.Cancel
        End Sub

        Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
            ' When Verify fails, DialogResult stays unset and the dialog remains open for
            ' correction.
            If Not Me.Verify() Then Exit Sub
            Me.DialogResult = DialogResult.OK
        End Sub


    End Class
End Namespace
