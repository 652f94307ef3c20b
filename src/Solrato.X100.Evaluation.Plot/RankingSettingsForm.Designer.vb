Option Explicit On 

Partial Friend Class RankingSettingsForm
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

	Friend WithEvents _helpButton As System.Windows.Forms.Button
	Friend WithEvents _toolsGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents _finishButton As System.Windows.Forms.Button
	Friend WithEvents _cancelButton As System.Windows.Forms.Button
	Friend WithEvents _oneRankingRadioButton As System.Windows.Forms.RadioButton
	Friend WithEvents _twoRankingRadioButton As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents _firstValueTextBox As System.Windows.Forms.TextBox
	Friend WithEvents _secondValueTextBox As System.Windows.Forms.TextBox
	Friend WithEvents _firstValueLabel As System.Windows.Forms.Label
	Friend WithEvents _secondValueLabel As System.Windows.Forms.Label
	Friend WithEvents _noneRadioButton As System.Windows.Forms.RadioButton


	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RankingSettingsForm))
		Me._toolsGroupBox = New System.Windows.Forms.GroupBox
		Me._noneRadioButton = New System.Windows.Forms.RadioButton
		Me._twoRankingRadioButton = New System.Windows.Forms.RadioButton
		Me._oneRankingRadioButton = New System.Windows.Forms.RadioButton
		Me._finishButton = New System.Windows.Forms.Button
		Me._cancelButton = New System.Windows.Forms.Button
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me._secondValueTextBox = New System.Windows.Forms.TextBox
		Me._firstValueTextBox = New System.Windows.Forms.TextBox
		Me._secondValueLabel = New System.Windows.Forms.Label
		Me._firstValueLabel = New System.Windows.Forms.Label
		Me._helpButton = New System.Windows.Forms.Button
		Me._toolsGroupBox.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'_toolsGroupBox
		'
		Me._toolsGroupBox.Controls.Add(Me._noneRadioButton)
		Me._toolsGroupBox.Controls.Add(Me._twoRankingRadioButton)
		Me._toolsGroupBox.Controls.Add(Me._oneRankingRadioButton)
		Me._toolsGroupBox.Location = New System.Drawing.Point(8, 8)
		Me._toolsGroupBox.Name = "_toolsGroupBox"
		Me._toolsGroupBox.Size = New System.Drawing.Size(304, 104)
		Me._toolsGroupBox.TabIndex = 0
		Me._toolsGroupBox.TabStop = False
		Me._toolsGroupBox.Text = "Ranking Settings"
		'
		'_noneRadioButton
		'
		Me._noneRadioButton.Location = New System.Drawing.Point(8, 24)
		Me._noneRadioButton.Name = "_noneRadioButton"
		Me._noneRadioButton.Size = New System.Drawing.Size(104, 24)
		Me._noneRadioButton.TabIndex = 2
		Me._noneRadioButton.Text = "&None"
		'
		'_twoRankingRadioButton
		'
		Me._twoRankingRadioButton.Location = New System.Drawing.Point(8, 72)
		Me._twoRankingRadioButton.Name = "_twoRankingRadioButton"
		Me._twoRankingRadioButton.Size = New System.Drawing.Size(160, 24)
		Me._twoRankingRadioButton.TabIndex = 1
		Me._twoRankingRadioButton.Text = "&Two Ranking Boundaries"
		'
		'_oneRankingRadioButton
		'
		Me._oneRankingRadioButton.Location = New System.Drawing.Point(8, 48)
		Me._oneRankingRadioButton.Name = "_oneRankingRadioButton"
		Me._oneRankingRadioButton.Size = New System.Drawing.Size(152, 24)
		Me._oneRankingRadioButton.TabIndex = 0
		Me._oneRankingRadioButton.Text = "&One Ranking Boundary"
		'
		'_finishButton
		'
		Me._finishButton.Location = New System.Drawing.Point(158, 216)
		Me._finishButton.Name = "_finishButton"
		Me._finishButton.Size = New System.Drawing.Size(75, 23)
		Me._finishButton.TabIndex = 2
		Me._finishButton.Text = "&Finish"
		'
		'_cancelButton
		'
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(238, 216)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(75, 23)
		Me._cancelButton.TabIndex = 3
		Me._cancelButton.Text = "&Cancel"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me._secondValueTextBox)
		Me.GroupBox1.Controls.Add(Me._firstValueTextBox)
		Me.GroupBox1.Controls.Add(Me._secondValueLabel)
		Me.GroupBox1.Controls.Add(Me._firstValueLabel)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 120)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(304, 88)
		Me.GroupBox1.TabIndex = 4
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Ranking Boundaries"
		'
		'_secondValueTextBox
		'
		Me._secondValueTextBox.Location = New System.Drawing.Point(112, 56)
		Me._secondValueTextBox.Name = "_secondValueTextBox"
		Me._secondValueTextBox.Size = New System.Drawing.Size(168, 20)
		Me._secondValueTextBox.TabIndex = 1
		'
		'_firstValueTextBox
		'
		Me._firstValueTextBox.Location = New System.Drawing.Point(112, 24)
		Me._firstValueTextBox.Name = "_firstValueTextBox"
		Me._firstValueTextBox.Size = New System.Drawing.Size(168, 20)
		Me._firstValueTextBox.TabIndex = 0
		'
		'_secondValueLabel
		'
		Me._secondValueLabel.Location = New System.Drawing.Point(24, 56)
		Me._secondValueLabel.Name = "_secondValueLabel"
		Me._secondValueLabel.Size = New System.Drawing.Size(100, 23)
		Me._secondValueLabel.TabIndex = 3
		Me._secondValueLabel.Text = "&Second Value:"
		'
		'_firstValueLabel
		'
		Me._firstValueLabel.Location = New System.Drawing.Point(24, 24)
		Me._firstValueLabel.Name = "_firstValueLabel"
		Me._firstValueLabel.Size = New System.Drawing.Size(120, 23)
		Me._firstValueLabel.TabIndex = 2
		Me._firstValueLabel.Text = "F&irst Value:"
		'
		'_helpButton
		'
		Me._helpButton.Location = New System.Drawing.Point(8, 216)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.Size = New System.Drawing.Size(75, 23)
		Me._helpButton.TabIndex = 5
		Me._helpButton.Text = "&Help"
		'
		'RankingSettingsForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(322, 247)
		Me.Controls.Add(Me._helpButton)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._finishButton)
		Me.Controls.Add(Me._toolsGroupBox)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "RankingSettingsForm"
		Me.ShowInTaskbar = False
		Me.Text = "New Ranking"
		Me._toolsGroupBox.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

End Class
