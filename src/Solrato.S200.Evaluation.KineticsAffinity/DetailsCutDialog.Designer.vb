<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailsCutDialog
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If (disposing AndAlso (components IsNot Nothing)) Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me._cutCurves = New Solrato.S200.Evaluation.KineticsAffinity.CutCurvesControl
		Me._cancelButton = New System.Windows.Forms.Button
		Me._okButton = New System.Windows.Forms.Button
		Me._helpButton = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'_cutCurves
		'
		Me._cutCurves.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cutCurves.Location = New System.Drawing.Point(10, 6)
		Me._cutCurves.Name = "_cutCurves"
		Me._cutCurves.Size = New System.Drawing.Size(794, 519)
		Me._cutCurves.TabIndex = 2
		'
		'_cancelButton
		'
		Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(726, 531)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(80, 24)
		Me._cancelButton.TabIndex = 1
		Me._cancelButton.Text = "Cancel"
		Me._cancelButton.UseVisualStyleBackColor = True
		'
		'_okButton
		'
		Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._okButton.Location = New System.Drawing.Point(640, 531)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(80, 24)
		Me._okButton.TabIndex = 0
		Me._okButton.Text = "OK"
		Me._okButton.UseVisualStyleBackColor = True
		'
		'_helpButton
		'
		Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._helpButton.Location = New System.Drawing.Point(10, 531)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.Size = New System.Drawing.Size(80, 24)
		Me._helpButton.TabIndex = 3
		Me._helpButton.Text = "&Help"
		Me._helpButton.UseVisualStyleBackColor = True
		'
		'DetailsCutDialog
		'
		Me.AcceptButton = Me._okButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(814, 562)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._cutCurves)
		Me.Controls.Add(Me._helpButton)
		Me.Controls.Add(Me._okButton)
		Me.Name = "DetailsCutDialog"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select Data"
		Me.ResumeLayout(False)

	End Sub
	Private WithEvents _cutCurves As CutCurvesControl
	Private WithEvents _okButton As System.Windows.Forms.Button
	Private WithEvents _cancelButton As System.Windows.Forms.Button
	Private WithEvents _helpButton As System.Windows.Forms.Button
End Class
