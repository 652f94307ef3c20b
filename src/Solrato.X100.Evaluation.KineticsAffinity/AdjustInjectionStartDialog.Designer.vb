Partial Friend Class AdjustInjectionStartDialog
	Inherits Global.Solrato.Windows.Forms.CloseableBaseForm

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents _chart As KinChartControl
	Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
	Friend WithEvents _helpButton As System.Windows.Forms.Button
	Friend WithEvents _okButton As System.Windows.Forms.Button
	Friend WithEvents _cancelButton As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
           Me._chart = New Global.Solrato.X100.Evaluation.KineticsAffinity.KinChartControl()
           Me._buttonPanel = New System.Windows.Forms.Panel()
           Me._cancelButton = New System.Windows.Forms.Button()
           Me._okButton = New System.Windows.Forms.Button()
           Me._helpButton = New System.Windows.Forms.Button()
           Me._buttonPanel.SuspendLayout()
           Me.SuspendLayout()
           '
           '_chart
           '
           Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
           Me._chart.Location = New System.Drawing.Point(3, 3)
           Me._chart.Name = "_chart"
           Me._chart.Size = New System.Drawing.Size(682, 314)
           Me._chart.TabIndex = 1
           '
           '_buttonPanel
           '
           Me._buttonPanel.Controls.Add(Me._cancelButton)
           Me._buttonPanel.Controls.Add(Me._okButton)
           Me._buttonPanel.Controls.Add(Me._helpButton)
           Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
           Me._buttonPanel.Location = New System.Drawing.Point(3, 317)
           Me._buttonPanel.Name = "_buttonPanel"
           Me._buttonPanel.Size = New System.Drawing.Size(682, 29)
           Me._buttonPanel.TabIndex = 2
           '
           '_cancelButton
           '
           Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
           Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
           Me._cancelButton.Location = New System.Drawing.Point(602, 5)
           Me._cancelButton.Name = "_cancelButton"
           Me._cancelButton.Size = New System.Drawing.Size(80, 24)
           Me._cancelButton.TabIndex = 2
           Me._cancelButton.Text = "Cancel"
           '
           '_okButton
           '
           Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
           Me._okButton.Location = New System.Drawing.Point(517, 5)
           Me._okButton.Name = "_okButton"
           Me._okButton.Size = New System.Drawing.Size(80, 24)
           Me._okButton.TabIndex = 1
           Me._okButton.Text = "OK"
           '
           '_helpButton
           '
           Me._helpButton.Location = New System.Drawing.Point(0, 5)
           Me._helpButton.Name = "_helpButton"
           Me._helpButton.Size = New System.Drawing.Size(80, 24)
           Me._helpButton.TabIndex = 0
           Me._helpButton.Text = "Help"
           '
           'AdjustInjectionStartDialog
           '
           Me.AcceptButton = Me._okButton
           Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
           Me.CancelButton = Me._cancelButton
           Me.ClientSize = New System.Drawing.Size(688, 349)
           Me.Controls.Add(Me._chart)
           Me.Controls.Add(Me._buttonPanel)
           Me.DockPadding.All = 3
           Me.MaximizeBox = False
           Me.MinimizeBox = False
           Me.Name = "AdjustInjectionStartDialog"
           Me.ShowInTaskbar = False
           Me.Text = "AdjustInjectionStartDialog"
           Me._buttonPanel.ResumeLayout(False)
           Me.ResumeLayout(False)

       End Sub

   End Class
