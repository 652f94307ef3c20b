' A modal dialog where the user picks a report section definition, sees its plain variables or its
' column variables in a list, and returns the chosen section to the caller. DoModal creates the
' form and calls Initialize, which sets the radio choice and fills the section combo box from
' DataManager's report definitions. It then shows the form and, on OK, copies the combo box
' selection into the ByRef argument. Picking a section refills the list according to the checked
' radio button. The copy button closes with OK only once a section is selected.
Option Explicit On
Option Strict On

Imports System
Imports Solrato.Windows.Forms.ReportControl.ReportData

Namespace Designer

    Friend Class CopyVariablesDialogBox
        Inherits System.Windows.Forms.Form

        ' #NoBistream
        Private Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ' #NoBistream
        Public Shared Function DoModal(ByVal parent As Form, ByVal showColumnVariables As Boolean, ByRef selectedSectionDefinition As rdReportSectionDefinitionItem) As DialogResult
            Using dialog As New CopyVariablesDialogBox
            Call dialog.Initialize(showColumnVariables)
            With dialog
                .StartPosition = FormStartPosition.CenterParent
                .Icon = parent.Icon
            End With
            ' selectedSectionDefinition is assigned only on OK, so on Cancel the caller's variable
            ' keeps whatever it held before the call.
            If dialog.ShowDialog(parent) = DialogResult.OK Then
                selectedSectionDefinition = CType(dialog._sectionComboBox.SelectedItem, rdReportSectionDefinitionItem)
            End If
            Return dialog.DialogResult
            End Using
        End Function

        Private Sub Initialize(ByVal showColumnVariables As Boolean)

            ' The radio choice is set here, before any section exists, and is read later in the
            ' selection handler to decide which collection to list.
            If showColumnVariables Then
                Me._columnVariablesRadioButton.Checked = True
            Else
                Me._variablesRadioButton.Checked = True
            End If

            Dim reportDefinition As rdReportSectionDefinitionItem

            For Each reportDefinition In DataManager.Instance.ReportDefinitions
                Call Me._sectionComboBox.Items.Add(reportDefinition)
            Next
        End Sub

        Private Sub _sectionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _sectionComboBox.SelectedIndexChanged
            Try
                ' EndUpdate sits in Finally so the list box resumes painting even when reading the
                ' section's parameters throws.
                _variablesListBox.BeginUpdate()
                _variablesListBox.Items.Clear()
                Dim sectionDefinition As rdReportSectionDefinitionItem = CType(_sectionComboBox.SelectedItem, rdReportSectionDefinitionItem)

                If _variablesRadioButton.Checked Then
                    Dim variableItem As VariableItem
                    For Each variableItem In sectionDefinition.Parameters.Variables
                        _variablesListBox.Items.Add(variableItem)
                    Next
                Else
                    Dim columnVariableItem As VariableItem
                    For Each columnVariableItem In sectionDefinition.Parameters.ColumnVariables
                        _variablesListBox.Items.Add(columnVariableItem)
                    Next
                End If
            Catch ex As Exception
                Call Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
            Finally
                _variablesListBox.EndUpdate()
            End Try

        End Sub

        Private Sub _copyButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles _copyButton.Click
            Try
                ' This check guarantees that DoModal's cast of SelectedItem never receives Nothing
                ' on the OK path.
                If _sectionComboBox.SelectedItem Is Nothing Then
                    MessageBox.Show("Select a section to copy data from", "Solrato", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Call _sectionComboBox.Focus()
                    Exit Sub
                End If
                ' Setting DialogResult on a form shown with ShowDialog closes it and makes
                ' ShowDialog return OK.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Catch ex As Exception
                Call Global.Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
                Exit Sub
            End Try

        End Sub

    End Class

End Namespace
