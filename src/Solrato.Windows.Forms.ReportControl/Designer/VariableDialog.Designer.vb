Namespace Designer
    Partial Friend Class VariableDialog
        Inherits CloseableBaseForm

#Region " Windows Form Designer generated code "

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Private WithEvents _okButton As System.Windows.Forms.Button
        Private WithEvents _cancelButton As System.Windows.Forms.Button
        Private WithEvents _contentTypeComboBox As System.Windows.Forms.ComboBox
        Private WithEvents _nameTextBox As System.Windows.Forms.TextBox
        Private WithEvents _nameLabel As System.Windows.Forms.Label
        Private WithEvents _contentTypeLabel As System.Windows.Forms.Label
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me._okButton = New System.Windows.Forms.Button
            Me._cancelButton = New System.Windows.Forms.Button
            Me._contentTypeComboBox = New System.Windows.Forms.ComboBox
            Me._nameTextBox = New System.Windows.Forms.TextBox
            Me._nameLabel = New System.Windows.Forms.Label
            Me._contentTypeLabel = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            '_okButton
            '
            Me._okButton.Location = New System.Drawing.Point(128, 80)
            Me._okButton.Name = "_okButton"
            Me._okButton.TabIndex = 4
            Me._okButton.Text = "OK"
            '
            '_cancelButton
            '
            Me._cancelButton.Location = New System.Drawing.Point(208, 80)
            Me._cancelButton.Name = "_cancelButton"
            Me._cancelButton.TabIndex = 5
            Me._cancelButton.Text = "Cancel"
            '
            '_contentTypeComboBox
            '
            Me._contentTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me._contentTypeComboBox.Location = New System.Drawing.Point(88, 40)
            Me._contentTypeComboBox.Name = "_contentTypeComboBox"
            Me._contentTypeComboBox.Size = New System.Drawing.Size(152, 21)
            Me._contentTypeComboBox.TabIndex = 3
            '
            '_nameTextBox
            '
            Me._nameTextBox.Location = New System.Drawing.Point(88, 8)
            Me._nameTextBox.Name = "_nameTextBox"
            Me._nameTextBox.Size = New System.Drawing.Size(192, 20)
            Me._nameTextBox.TabIndex = 1
            Me._nameTextBox.Text = ""
            '
            '_nameLabel
            '
            Me._nameLabel.Location = New System.Drawing.Point(8, 8)
            Me._nameLabel.Name = "_nameLabel"
            Me._nameLabel.Size = New System.Drawing.Size(72, 16)
            Me._nameLabel.TabIndex = 0
            Me._nameLabel.Text = "&Name:"
            '
            '_contentTypeLabel
            '
            Me._contentTypeLabel.Location = New System.Drawing.Point(8, 40)
            Me._contentTypeLabel.Name = "_contentTypeLabel"
            Me._contentTypeLabel.Size = New System.Drawing.Size(72, 16)
            Me._contentTypeLabel.TabIndex = 2
            Me._contentTypeLabel.Text = "&Data type:"
            '
            'VariableDialog
            '
            Me.AcceptButton = Me._okButton
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.CancelButton = Me._cancelButton
            Me.ClientSize = New System.Drawing.Size(288, 109)
            Me.Controls.Add(Me._contentTypeLabel)
            Me.Controls.Add(Me._nameLabel)
            Me.Controls.Add(Me._nameTextBox)
            Me.Controls.Add(Me._contentTypeComboBox)
            Me.Controls.Add(Me._cancelButton)
            Me.Controls.Add(Me._okButton)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "VariableDialog"
            Me.ShowInTaskbar = False
            Me.Text = "Variable Definition"
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
