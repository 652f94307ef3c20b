Imports Solrato.ExceptionManagement
Imports Solrato.Windows.Forms.ReportControl.ReportData

Namespace Designer

    ''' <summary>
    ''' Asks for the name of a new report layout and adds it, with an empty section layout for every
    ''' report section definition.
    ''' </summary>
    Friend Class NewReportLayoutDialog
        Inherits System.Windows.Forms.Form

        Private _nameLabel As New Label
        Private _nameTextBox As New TextBox
        ''' <summary>
        ''' WithEvents lets _okButton_Click attach through its Handles clause.
        ''' </summary>
        Private WithEvents _okButton As New Button
        Private _cancelButton As New Button

        Public Sub New()
            MyBase.New()
            _nameLabel.SetBounds(8, 12, 88, 16)
            _nameLabel.Text = "Layout &name:"
            _nameTextBox.SetBounds(100, 10, 200, 20)
            ' OK has no DialogResult, unlike Cancel, so a click does not close the dialog by
            ' itself. The handler sets Me.DialogResult only after the name passes validation and
            ' the layout is stored.
            _okButton.SetBounds(144, 44, 75, 23)
            _okButton.Text = "OK"
            _cancelButton.SetBounds(225, 44, 75, 23)
            _cancelButton.Text = "Cancel"
            _cancelButton.DialogResult = DialogResult.Cancel
            Me.Controls.AddRange(New Control() {_nameLabel, _nameTextBox, _okButton, _cancelButton})
            ' Enter runs the same Click handler, so the same validation applies.
            Me.AcceptButton = _okButton
            Me.CancelButton = _cancelButton
            Me.ClientSize = New Size(310, 76)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.Text = "New Report Layout"
        End Sub

        Friend Function DoModal(ByVal parent As Form) As DialogResult
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Icon = parent.Icon
            ' OK comes back only when a layout has been added to DataManager. Cancel or closing
            ' the window adds nothing.
            Return Me.ShowDialog(parent)
        End Function

        Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
            Try
                ' Trim drops outer spaces, so "  " becomes empty and is rejected, and " A " is
                ' stored as "A".
                Dim name As String = _nameTextBox.Text.Trim
                ' An empty name or one already in use (in any letter case) keeps the dialog open.
                If name.Length = 0 OrElse DataManager.Instance.ReportLayouts.ContainsKey(name) Then
                    MessageBox.Show("Enter a name that no other layout has", "Solrato", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Exit Sub leaves DialogResult unset, so the dialog stays open with the cursor
                    ' back in the name box.
                    _nameTextBox.Focus()
                    Exit Sub
                End If

                Dim layout As New rdReportLayoutItem
                layout.SetName(name)
                ' One section layout is created per definition, keyed by that definition's name.
                ' With no definitions, the new layout has no section layouts.
                For Each definition As rdReportSectionDefinitionItem In DataManager.Instance.ReportDefinitions
                    layout.SectionLayouts.Add(definition.Name, New rdReportSectionLayoutItem(definition.Name))
                Next
                ' The layout joins the shared collection only once it is fully built. A failure
                ' earlier in the loop leaves ReportLayouts unchanged.
                DataManager.Instance.ReportLayouts.Add(layout)
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                ' The error is shown with this form as owner. DialogResult stays unset, so the
                ' dialog remains open.
                ExceptionManager.Instance.ShowDialog(Me, ex)
            End Try
        End Sub

    End Class

End Namespace
