
Partial Class ExtrapolationRangeDialog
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
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents _groupBox As System.Windows.Forms.GroupBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents _extrapolationRangeTb As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents _helpBtn As System.Windows.Forms.Button
	Friend WithEvents _OKBtn As System.Windows.Forms.Button
	Friend WithEvents _cancelBtn As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me._groupBox = New System.Windows.Forms.GroupBox
		Me.Label2 = New System.Windows.Forms.Label
		Me._extrapolationRangeTb = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me._helpBtn = New System.Windows.Forms.Button
		Me._OKBtn = New System.Windows.Forms.Button
		Me._cancelBtn = New System.Windows.Forms.Button
		Me._groupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'_groupBox
		'
		Me._groupBox.Controls.Add(Me.Label2)
		Me._groupBox.Controls.Add(Me._extrapolationRangeTb)
		Me._groupBox.Controls.Add(Me.Label1)
		Me._groupBox.Location = New System.Drawing.Point(5, 5)
		Me._groupBox.Name = "_groupBox"
		Me._groupBox.Size = New System.Drawing.Size(320, 48)
		Me._groupBox.TabIndex = 0
		Me._groupBox.TabStop = False
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(272, 20)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(32, 20)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "(RU)"
		'
		'_extrapolationRangeTb
		'
		Me._extrapolationRangeTb.Location = New System.Drawing.Point(168, 16)
		Me._extrapolationRangeTb.Name = "_extrapolationRangeTb"
		Me._extrapolationRangeTb.Size = New System.Drawing.Size(96, 20)
		Me._extrapolationRangeTb.TabIndex = 1
		Me._extrapolationRangeTb.Text = ""
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(152, 20)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "&Extrapolation Range (x-axis):"
		'
		'_helpBtn
		'
		Me._helpBtn.Location = New System.Drawing.Point(5, 70)
		Me._helpBtn.Name = "_helpBtn"
		Me._helpBtn.Size = New System.Drawing.Size(80, 25)
		Me._helpBtn.TabIndex = 1
		Me._helpBtn.Text = "&Help"
		'
		'_OKBtn
		'
		Me._OKBtn.Location = New System.Drawing.Point(160, 70)
		Me._OKBtn.Name = "_OKBtn"
		Me._OKBtn.Size = New System.Drawing.Size(80, 25)
		Me._OKBtn.TabIndex = 2
		Me._OKBtn.Text = "OK"
		'
		'_cancelBtn
		'
		Me._cancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelBtn.Location = New System.Drawing.Point(245, 70)
		Me._cancelBtn.Name = "_cancelBtn"
		Me._cancelBtn.Size = New System.Drawing.Size(80, 25)
		Me._cancelBtn.TabIndex = 3
		Me._cancelBtn.Text = "Cancel"
		'
		'ExtrapolationRangeDialog
		'
		Me.AcceptButton = Me._OKBtn
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me._cancelBtn
		Me.ClientSize = New System.Drawing.Size(330, 103)
		Me.Controls.Add(Me._cancelBtn)
		Me.Controls.Add(Me._OKBtn)
		Me.Controls.Add(Me._helpBtn)
		Me.Controls.Add(Me._groupBox)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ExtrapolationRangeDialog"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.Text = "ExtrapolationRangeDialog"
		Me._groupBox.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	
End Class
