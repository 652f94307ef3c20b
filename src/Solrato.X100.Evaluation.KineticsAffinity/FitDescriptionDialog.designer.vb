Partial Class FitDescriptionDialog
#Region "Windows Form Designer generated code "

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me._descriptionLabel = New System.Windows.Forms.Label
		Me._descriptionTextBox = New System.Windows.Forms.TextBox
		Me._helpButton = New System.Windows.Forms.Button
		Me._okButton = New System.Windows.Forms.Button
		Me._cancelButton = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'_descriptionLabel
		'
		Me._descriptionLabel.Location = New System.Drawing.Point(8, 10)
		Me._descriptionLabel.Name = "_descriptionLabel"
		Me._descriptionLabel.Size = New System.Drawing.Size(64, 16)
		Me._descriptionLabel.TabIndex = 0
		Me._descriptionLabel.Text = "Description:"
		'
		'_descriptionTextBox
		'
		Me._descriptionTextBox.Location = New System.Drawing.Point(72, 8)
		Me._descriptionTextBox.Name = "_descriptionTextBox"
		Me._descriptionTextBox.Size = New System.Drawing.Size(336, 20)
		Me._descriptionTextBox.TabIndex = 1
		Me._descriptionTextBox.Text = "WWWWWWWWWWWWWWWWWWWWWWWWWWWWWW"
		'
		'_helpButton
		'
		Me._helpButton.Location = New System.Drawing.Point(8, 40)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.Size = New System.Drawing.Size(80, 25)
		Me._helpButton.TabIndex = 2
		Me._helpButton.Text = "Help"
		'
		'_okButton
		'
		Me._okButton.Location = New System.Drawing.Point(240, 40)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(80, 25)
		Me._okButton.TabIndex = 3
		Me._okButton.Text = "OK"
		'
		'_cancelButton
		'
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(328, 40)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(80, 25)
		Me._cancelButton.TabIndex = 4
		Me._cancelButton.Text = "Cancel"
		'
		'FitDescriptionDialog
		'
		Me.AcceptButton = Me._okButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(418, 69)
		Me.Controls.Add(_cancelButton)
		Me.Controls.Add(_okButton)
		Me.Controls.Add(_helpButton)
		Me.Controls.Add(_descriptionTextBox)
		Me.Controls.Add(_descriptionLabel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FitDescriptionDialog"
		Me.ShowInTaskbar = False
		Me.Text = "FitDescriptionDialog"
		Me.ResumeLayout(False)

	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents _helpButton As System.Windows.Forms.Button
	Friend WithEvents _okButton As System.Windows.Forms.Button
	Friend WithEvents _cancelButton As System.Windows.Forms.Button
	Friend WithEvents _descriptionLabel As System.Windows.Forms.Label
	Friend WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
#End Region

End Class
