' Lets the user pick how a model is edited, interaction or equation, and passes that choice back
' to the caller. The caller invokes DoModal, which fills the combo box, shows the form modally
' over the parent, and on OK maps the selected display string to an enum value written into the
' ByRef argument. The OK and Cancel handlers set DialogResult, which closes the form and decides
' which branch DoModal returns through.
Option Strict On
Option Explicit On 


Imports System.Windows.Forms
Imports System.Drawing
Imports Solrato.Help
Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms


''' -----------------------------------------------------------------------------
''' <summary>
''' Utility dialog to select the editing mode for a model (interaction or
''' equation). The selected mode is returned by reference.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Friend Class EditingModeDialog
    Inherits CloseableBaseForm

#Region " Class Members "

    ''' <summary>
    ''' These display strings are also the keys matched in DoModal's Select Case, so renaming one
    ''' changes both the list text and the mapping.
    ''' </summary>
    Private Const _INTERACTION_MODEL As String = "Interaction model"
    Private Const _EQUATION_MODEL As String = "Equation model"

#End Region


#Region " Constructor "

    Public Sub New()
        MyBase.New()
        InitializeComponent() 

    End Sub

#End Region

#Region " Class Methods "


    Friend Function DoModal(ByVal parent As Form, ByRef modelEditMode As EnumsAndHelp.ModelEditingMode) As DialogResult
        Me.Text = "Editing Mode"
 
        ' parent must not be Nothing, because its Icon is read here.
        Me.Icon = parent.Icon

        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

        Me._editModeComboBox.Items.Add(_INTERACTION_MODEL)
        Me._editModeComboBox.Items.Add(_EQUATION_MODEL)
        ' Index 0 preselects the interaction model, so pressing OK without changing the selection
        ' yields Interaction.
        Me._editModeComboBox.SelectedIndex = 0

        If Me.ShowDialog(parent) = System.Windows.Forms.DialogResult.OK Then

            ' If no case matches, modelEditMode keeps whatever value the caller passed in.
            Select Case Me._editModeComboBox.SelectedItem.ToString()
                Case _INTERACTION_MODEL
                    modelEditMode = EnumsAndHelp.ModelEditingMode.Interaction

                Case _EQUATION_MODEL
                    modelEditMode = EnumsAndHelp.ModelEditingMode.Equation

            End Select

            Return System.Windows.Forms.DialogResult.OK
        Else

            ' Any result other than OK, including closing the window, is reported as Cancel and
            ' leaves modelEditMode unchanged.
            Return System.Windows.Forms.DialogResult.Cancel
        End If

    End Function

#End Region

#Region " Event Handlers "

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' On a modal form, setting DialogResult closes it and becomes the value ShowDialog
            ' returns.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try

    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ' HelpTopicToString adds a KinSummary_ or KineticsAffinity_ prefix to the topic name,
            ' depending on KineticsSummaryHelp.
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ModelEditMode)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)

        End Try
    End Sub

#End Region

End Class
