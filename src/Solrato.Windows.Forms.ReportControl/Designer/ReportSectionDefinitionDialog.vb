' Modal designer dialog that edits one report section definition: its name, its storage file name
' and its two variable lists, plain variables and column variables. DoModal stores the passed
' definition, fills the controls through Initialize, shows the form, and on OK writes the trimmed
' name and the file name back. The OK button sets DialogResult only after Verify passes, so an
' invalid entry keeps the dialog open. The add, remove and copy handlers change the definition's
' variable collections directly and then rebuild the matching list box, so those edits take effect
' before and apart from the OK or Cancel choice. Every event handler catches exceptions and
' reports them through ExceptionManager.
Option Explicit On 

Imports System.Windows.Forms
Imports Solrato.Windows.Forms.ReportControl.ReportData
Imports Solrato.ExceptionManagement

Namespace Designer

    ''' <summary>
    ''' Dialog for defining a report section
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend Class ReportSectionDefinitionDialog
        Inherits CloseableBaseForm

        '-------------------------------------------------------------------
        ' members
        '-------------------------------------------------------------------
        Private _reportSectionDefinition As rdReportSectionDefinitionItem
        ''' <summary>
        ''' Captured when the dialog opens so Verify can let the section keep its own name even
        ''' though that name is already a key in ReportDefinitions.
        ''' </summary>
        Private _originalSectionName As String

        '-------------------------------------------------------------------
        ' constructor / destructor
        '-------------------------------------------------------------------
        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()

            '---
            ''Do not change code below. This code is needed by the Windows Form designer!!
            '---
            InitializeComponent()

            '/// Add any initialization after the InitializeComponent() call

        End Sub

        '-------------------------------------------------------------------
        ' methods
        '-------------------------------------------------------------------

        ''' <summary>
        ''' Brings up the dialog for defining a report section
        ''' </summary>
        ''' <param name="parent"></param>
        ''' <param name="reportSectionDefinition"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DoModal(ByVal parent As Form, ByVal reportSectionDefinition As rdReportSectionDefinitionItem) As DialogResult
            ' The definition must be stored before Initialize, which reads it. parent supplies the
            ' icon and the owner, so a Nothing parent raises inside the Try; the error is shown
            ' and the method returns whatever DialogResult held at that point.
            Try
                Me._reportSectionDefinition = reportSectionDefinition
                Me._originalSectionName = Me._reportSectionDefinition.Name

                Initialize()

                Me.StartPosition = FormStartPosition.CenterParent
                Me.Icon = parent.Icon
                Me.ShowDialog(parent)

                ' Only OK commits the name and file name. The name is stored trimmed, as Verify
                ' checked it, and the file name is stored as typed. Any other result leaves both
                ' values untouched on the definition.
                If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    '
                    Me._reportSectionDefinition.SetName(Me._reportSectionNameTextBox.Text.Trim)
                    Me._reportSectionDefinition.SetReportStorageFileName(Me._fileNameTextBox.Text)
                End If

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
                Return Me.DialogResult
            End Try

            Return Me.DialogResult
        End Function

        ''' <summary>
        ''' Initializes dialog's data
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Initialize()

            ' Called once from DoModal before the form is shown: the text boxes are loaded first,
            ' then both list boxes are filled from the definition's parameters.
            Me._reportSectionNameTextBox.Text = Me._reportSectionDefinition.Name
            Me._fileNameTextBox.Text = Me._reportSectionDefinition.ReportStorageFileName

            UpdateVariables()
            UpdateColumnVariables()
        End Sub

        ''' <summary>
        ''' Updates the variables list
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub UpdateVariables()
            Try
                ' Clearing first lets this method run again after every add, remove or copy
                ' without duplicating entries.
                Me._variablesListBox.Items.Clear()

                Dim variableItem As VariableItem
                For Each variableItem In Me._reportSectionDefinition.Parameters.Variables
                    Me._variablesListBox.Items.Add(variableItem)
                Next

                ' Setting Sorted after the items are added also sorts the items already in the
                ' list, so entries appear in display-text order rather than collection order.
                Me._variablesListBox.Sorted = True

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try


        End Sub

        ''' <summary>
        ''' Updates the column variables list
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub UpdateColumnVariables()
            Try
                ' Same rebuild as UpdateVariables, but for the column variable collection and its
                ' list box.
                Me._columnVariablesListBox.Items.Clear()

                Dim variableItem As VariableItem
                For Each variableItem In Me._reportSectionDefinition.Parameters.ColumnVariables
                    Me._columnVariablesListBox.Items.Add(variableItem)
                Next

                Me._columnVariablesListBox.Sorted = True

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try

        End Sub

        ''' <summary>
        ''' Handles click on the Add button
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _addVariableButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addVariableButton.Click
            Try
                ' A fresh item starts with an empty name and the Text field type. It is passed to
                ' VariableDialog along with both current lists and is added to Variables only when
                ' that dialog returns OK, so any other result discards it.
                Dim variableItem As New VariableItem("", combit.ListLabel14.LlFieldType.Text)
                Using variableDialog As New VariableDialog

                    If variableDialog.DoModal(Me, variableItem, Me._reportSectionDefinition.Parameters.Variables, Me._reportSectionDefinition.Parameters.ColumnVariables) = DialogResult.OK Then
                        Me._reportSectionDefinition.Parameters.Variables.Add(variableItem)
                        UpdateVariables()
                    End If
                End Using

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try

        End Sub

        ''' <summary>
        ''' Handles click on the Remove button
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _deleteVariableButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteVariableButton.Click
            Try
                ' With no selection SelectedItem is Nothing and the click does nothing. After a
                ' Yes answer the entry is removed by name and the list is rebuilt.
                Dim variableItem As VariableItem = CType(Me._variablesListBox.SelectedItem, VariableItem)
                If variableItem Is Nothing Then
                    Return
                End If
                If MessageDialogBox.ShowDialog("Are you sure you want to delete the variable " & variableItem.Name & "?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Me._reportSectionDefinition.Parameters.Variables.Remove(variableItem.Name)
                    UpdateVariables()
                End If

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try
        End Sub

        ''' <summary>
        ''' Verifies dialog's data
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Verify() As Boolean
            Try
                ' The trimmed text is checked, so a name made only of spaces is rejected.
                If Me._reportSectionNameTextBox.Text.Trim.Length = 0 Then
                    Me._reportSectionNameTextBox.Focus()
                    MessageDialogBox.ShowDialog("Enter a name of the report section", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' A name counts as taken when ReportDefinitions already has it as a key, unless it
                ' equals the original name ignoring case. Example: when editing section 'Sales',
                ' leaving 'Sales' passes even though the key exists, and so does changing it to
                ' 'sales'.
                If DataManager.Instance.ReportDefinitions.ContainsKey(Me._reportSectionNameTextBox.Text.Trim) And Not String.Equals(Me._originalSectionName, Me._reportSectionNameTextBox.Text.Trim, StringComparison.CurrentCultureIgnoreCase) Then
                    Me._reportSectionNameTextBox.Focus()
                    MessageDialogBox.ShowDialog("The report section name is already in use. Enter a new name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' The error message below lists these same characters by building a string from
                ' this array.
                Dim illegalInvalidFileNameChars() As Char = New Char() {"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c}
                If Me._fileNameTextBox.Text.IndexOfAny(illegalInvalidFileNameChars) >= 0 Then
                    Me._fileNameTextBox.Focus()
                    MessageDialogBox.ShowDialog("A file name must not contain the characters " & New String(illegalInvalidFileNameChars), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' An empty name or one not ending in .brp in any letter case fails. For example,
                ' 'Data.Brp' passes, while 'Data.txt' and an empty box fail. Unlike the section
                ' name, the file name is tested without trimming.
                If Me._fileNameTextBox.Text.Length = 0 Or Not Me._fileNameTextBox.Text.ToUpper.EndsWith(".BRP") Then
                    Me._fileNameTextBox.Focus()
                    MessageDialogBox.ShowDialog("Enter a filename that ends with '.brp'", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

            Catch exc As Exception
                ' An exception during any check counts as invalid input, so the dialog stays open.
                ExceptionManager.Instance.ShowDialog(Me, exc)
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Handles click on the Remove button
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _deleteColumnVariablesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteColumnVariablesButton.Click
            Try
                ' Same flow as removing a plain variable, but against ColumnVariables and its list
                ' box.
                Dim variableItem As VariableItem = CType(Me._columnVariablesListBox.SelectedItem, VariableItem)
                If variableItem Is Nothing Then
                    Return
                End If
                If MessageDialogBox.ShowDialog("Are you sure you want to delete the variable " & variableItem.Name & "?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Me._reportSectionDefinition.Parameters.ColumnVariables.Remove(variableItem.Name)
                    UpdateColumnVariables()
                End If

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try
        End Sub

        ''' <summary>
        ''' Handles click on the Add button
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _addColumnVariablesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addColumnVariablesButton.Click
            Try
                ' Same flow as adding a plain variable: VariableDialog still receives both lists,
                ' but the accepted item goes into ColumnVariables.
                Dim variableItem As New VariableItem("", combit.ListLabel14.LlFieldType.Text)
                Using variableDialog As New VariableDialog

                    If variableDialog.DoModal(Me, variableItem, Me._reportSectionDefinition.Parameters.Variables, Me._reportSectionDefinition.Parameters.ColumnVariables) = DialogResult.OK Then
                        Me._reportSectionDefinition.Parameters.ColumnVariables.Add(variableItem)
                        UpdateColumnVariables()
                    End If
                End Using

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try
        End Sub

        ''' <summary>
        ''' Handles click on the Ok buton
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
            Try
                ' Setting DialogResult on a modal form closes it and lets ShowDialog in DoModal
                ' return. Returning early without setting it keeps the form open so the user can
                ' correct the entry.
                If Not Verify() Then
                    Return
                End If

                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try
        End Sub

        ''' <summary>
        ''' Copy variables from another report section
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _copyVariablesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _copyVariablesButton.Click
            Try
                ' The source section comes back through this variable, which starts as Nothing and
                ' is filled by the dialog. The Boolean argument differs between the two copy
                ' handlers: False here, True for column variables.
                Dim reportSectionDefinition As rdReportSectionDefinitionItem = Nothing
                If CopyVariablesDialogBox.DoModal(Me, False, reportSectionDefinition) <> DialogResult.OK Then
                    Return
                End If

                Dim variableItem As VariableItem
                ' Only names missing from this section are added, as new entries built from the
                ' source's name and content type rather than the source objects. Example: this
                ' section has A and the source has A and B, so only B is added and A keeps its own
                ' type.
                For Each variableItem In reportSectionDefinition.Parameters.Variables
                    If Not Me._reportSectionDefinition.Parameters.Variables.Contains(variableItem.Name) Then
                        Me._reportSectionDefinition.Parameters.Variables.Add(variableItem.Name, variableItem.ContentType)
                    End If
                Next

                UpdateVariables()

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try
        End Sub

        ''' <summary>
        ''' Copy column variables from another report section
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _copyColumnVariablesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _copyColumnVariablesButton.Click
            Try
                Dim reportSectionDefinition As rdReportSectionDefinitionItem = Nothing
                If CopyVariablesDialogBox.DoModal(Me, True, reportSectionDefinition) <> DialogResult.OK Then
                    Return
                End If

                Dim variableItem As VariableItem
                ' Same merge for column variables, matched by name against this section's
                ' ColumnVariables.
                For Each variableItem In reportSectionDefinition.Parameters.ColumnVariables
                    If Not Me._reportSectionDefinition.Parameters.ColumnVariables.Contains(variableItem.Name) Then
                        Me._reportSectionDefinition.Parameters.ColumnVariables.Add(variableItem.Name, variableItem.ContentType)
                    End If
                Next

                UpdateColumnVariables()

            Catch exc As Exception
                ExceptionManager.Instance.ShowDialog(Me, exc)
            End Try
        End Sub

    End Class

End Namespace
