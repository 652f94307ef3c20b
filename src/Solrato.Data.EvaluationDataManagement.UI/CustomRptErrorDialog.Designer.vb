Partial Class CustomRptErrorDialog
	Inherits Solrato.Windows.Forms.CloseableBaseForm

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
	Private components As System.ComponentModel.IContainer

	Friend WithEvents _textBox As System.Windows.Forms.TextBox
	Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
	Friend WithEvents _closeButton As System.Windows.Forms.Button

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me._textBox = New System.Windows.Forms.TextBox
		Me._buttonPanel = New System.Windows.Forms.Panel
		Me._closeButton = New System.Windows.Forms.Button
		Me._buttonPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'_textBox
		'
		Me._textBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._textBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me._textBox.Location = New System.Drawing.Point(3, 3)
		Me._textBox.Multiline = True
		Me._textBox.Name = "_textBox"
		Me._textBox.ReadOnly = True
		Me._textBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me._textBox.Size = New System.Drawing.Size(626, 418)
		Me._textBox.TabIndex = 0
		Me._textBox.Text = "_textBox"
		'
		'_buttonPanel
		'
		Me._buttonPanel.Controls.Add(Me._closeButton)
		Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me._buttonPanel.Location = New System.Drawing.Point(3, 421)
		Me._buttonPanel.Name = "_buttonPanel"
		Me._buttonPanel.Size = New System.Drawing.Size(626, 29)
		Me._buttonPanel.TabIndex = 2
		'
		'_closeButton
		'
		Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._closeButton.Location = New System.Drawing.Point(273, 5)
		Me._closeButton.Name = "_closeButton"
		Me._closeButton.Size = New System.Drawing.Size(80, 24)
		Me._closeButton.TabIndex = 2
		Me._closeButton.Text = "Close"
		'
		'CustomRptErrorDialog
		'
		Me.AcceptButton = Me._closeButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me._closeButton
		Me.ClientSize = New System.Drawing.Size(632, 453)
		Me.Controls.Add(Me._textBox)
		Me.Controls.Add(Me._buttonPanel)
		Me.DockPadding.All = 3
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "CustomRptErrorDialog"
		Me.ShowInTaskbar = False
		Me.Text = "CustomRptErrorDialog"
		Me._buttonPanel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
