<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PreferencesDialog
	Inherits Solrato.Windows.Forms.CloseableBaseForm

	#Region "Dispose"
	' Overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean) 
		If disposing Then 
			If Not components Is Nothing Then 
				components.Dispose()
			End If 
		End If 
		MyBase.Dispose(disposing)
	End Sub
	#End Region ' "Dispose"

	#Region "Windows Form Designer generated code"
	'Required by the Windows Form Designer 
	Private components As System.ComponentModel.IContainer
	
	'NOTE: The following procedure is required by the Windows Form Designer 
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor. 
	<DebuggerStepThrough()> _
	Private Sub InitializeComponent() 
		Me._parameterStatisticsGroupBox = New System.Windows.Forms.GroupBox
		Me._TValueRadioButton = New System.Windows.Forms.RadioButton
		Me._standardErrorRadioButton = New System.Windows.Forms.RadioButton
		Me._okButton = New System.Windows.Forms.Button
		Me._cancelButton = New System.Windows.Forms.Button
		Me._helpButton = New System.Windows.Forms.Button
		Me._parameterStatisticsGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'_parameterStatisticsGroupBox
		'
		Me._parameterStatisticsGroupBox.Controls.Add(Me._TValueRadioButton)
		Me._parameterStatisticsGroupBox.Controls.Add(Me._standardErrorRadioButton)
		Me._parameterStatisticsGroupBox.Location = New System.Drawing.Point(3, 6)
		Me._parameterStatisticsGroupBox.Name = "_parameterStatisticsGroupBox"
		Me._parameterStatisticsGroupBox.Size = New System.Drawing.Size(277, 88)
		Me._parameterStatisticsGroupBox.TabIndex = 0
		Me._parameterStatisticsGroupBox.TabStop = False
		Me._parameterStatisticsGroupBox.Text = "Fit Parameter Statistics:"
		'
		'_TValueRadioButton
		'
		Me._TValueRadioButton.AutoSize = True
		Me._TValueRadioButton.Location = New System.Drawing.Point(19, 60)
		Me._TValueRadioButton.Name = "_TValueRadioButton"
		Me._TValueRadioButton.Size = New System.Drawing.Size(61, 17)
		Me._TValueRadioButton.TabIndex = 1
		Me._TValueRadioButton.TabStop = True
		Me._TValueRadioButton.Text = "T-value"
		Me._TValueRadioButton.UseVisualStyleBackColor = True
		'
		'_standardErrorRadioButton
		'
		Me._standardErrorRadioButton.AutoSize = True
		Me._standardErrorRadioButton.Location = New System.Drawing.Point(19, 28)
		Me._standardErrorRadioButton.Name = "_standardErrorRadioButton"
		Me._standardErrorRadioButton.Size = New System.Drawing.Size(116, 17)
		Me._standardErrorRadioButton.TabIndex = 0
		Me._standardErrorRadioButton.TabStop = True
		Me._standardErrorRadioButton.Text = "Standard Error (SE)"
		Me._standardErrorRadioButton.UseVisualStyleBackColor = True
		'
		'_okButton
		'
		Me._okButton.Location = New System.Drawing.Point(124, 100)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(75, 23)
		Me._okButton.TabIndex = 2
		Me._okButton.Text = "OK"
		Me._okButton.UseVisualStyleBackColor = True
		'
		'_cancelButton
		'
		Me._cancelButton.Location = New System.Drawing.Point(205, 100)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(75, 23)
		Me._cancelButton.TabIndex = 3
		Me._cancelButton.Text = "Cancel"
		Me._cancelButton.UseVisualStyleBackColor = True
		'
		'_helpButton
		'
		Me._helpButton.Location = New System.Drawing.Point(3, 100)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.Size = New System.Drawing.Size(75, 23)
		Me._helpButton.TabIndex = 7
		Me._helpButton.Text = "&Help"
		'
		'PreferencesDialog
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(284, 128)
		Me.Controls.Add(Me._helpButton)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._okButton)
		Me.Controls.Add(Me._parameterStatisticsGroupBox)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "PreferencesDialog"
		Me.ShowInTaskbar = False
		Me.Text = "Preferences"
		Me._parameterStatisticsGroupBox.ResumeLayout(False)
		Me._parameterStatisticsGroupBox.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents _parameterStatisticsGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents _TValueRadioButton As System.Windows.Forms.RadioButton
	Friend WithEvents _standardErrorRadioButton As System.Windows.Forms.RadioButton
	Friend WithEvents _okButton As System.Windows.Forms.Button
	Friend WithEvents _cancelButton As System.Windows.Forms.Button
	Friend WithEvents _helpButton As System.Windows.Forms.Button
	#End Region 'Windows Form Designer generated code

End Class
