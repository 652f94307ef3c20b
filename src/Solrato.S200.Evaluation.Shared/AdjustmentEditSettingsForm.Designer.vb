Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdjustmentEditSettingsForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me._helpButton = New System.Windows.Forms.Button
		Me._okButton = New System.Windows.Forms.Button
		Me._cancelButton = New System.Windows.Forms.Button
		Me._response0Label = New System.Windows.Forms.Label
		Me._response0TextBox = New System.Windows.Forms.TextBox
		Me.SuspendLayout()
		'
		'_helpButton
		'
		Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._helpButton.Location = New System.Drawing.Point(4, 102)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.Size = New System.Drawing.Size(80, 24)
		Me._helpButton.TabIndex = 1
		Me._helpButton.Text = "Help"
		Me._helpButton.UseVisualStyleBackColor = True
		'
		'_okButton
		'
		Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._okButton.Location = New System.Drawing.Point(142, 102)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(80, 24)
		Me._okButton.TabIndex = 2
		Me._okButton.Text = "OK"
		Me._okButton.UseVisualStyleBackColor = True
		'
		'_cancelButton
		'
		Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(228, 102)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(80, 24)
		Me._cancelButton.TabIndex = 3
		Me._cancelButton.Text = "Cancel"
		Me._cancelButton.UseVisualStyleBackColor = True
		'
		'_response0Label
		'
		Me._response0Label.AutoSize = True
		Me._response0Label.Location = New System.Drawing.Point(8, 22)
		Me._response0Label.Name = "_response0Label"
		Me._response0Label.Size = New System.Drawing.Size(137, 13)
		Me._response0Label.TabIndex = 4
		Me._response0Label.Text = "Response set as zero level:"
		'
		'_response0TextBox
		'
		Me._response0TextBox.Location = New System.Drawing.Point(151, 19)
		Me._response0TextBox.Name = "_response0TextBox"
		Me._response0TextBox.Size = New System.Drawing.Size(50, 20)
		Me._response0TextBox.TabIndex = 0
		'
		'AdjustmentEditSettingsForm
		'
		Me.AcceptButton = Me._okButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(313, 131)
		Me.Controls.Add(Me._response0TextBox)
		Me.Controls.Add(Me._response0Label)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._okButton)
		Me.Controls.Add(Me._helpButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "AdjustmentEditSettingsForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Set zero level"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private WithEvents _helpButton As System.Windows.Forms.Button
	Private WithEvents _okButton As System.Windows.Forms.Button
	Private WithEvents _cancelButton As System.Windows.Forms.Button
	Private WithEvents _response0TextBox As System.Windows.Forms.TextBox
	Private WithEvents _response0Label As System.Windows.Forms.Label
End Class
