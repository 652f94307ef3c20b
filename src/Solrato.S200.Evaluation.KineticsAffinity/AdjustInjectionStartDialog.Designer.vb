Partial Class AdjustInjectionStartDialog
	Inherits Solrato.Windows.Forms.CloseableBaseForm

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Private WithEvents _buttonPanel As System.Windows.Forms.Panel
	Private WithEvents _helpButton As System.Windows.Forms.Button
	Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _stopLabel As System.Windows.Forms.Label
	Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _stopPanel As System.Windows.Forms.Panel
    Private WithEvents _lengthPanel As System.Windows.Forms.Panel
    Private WithEvents _lengthLabel As System.Windows.Forms.Label
    Private WithEvents _panel As System.Windows.Forms.Panel
    Private WithEvents _subsetGb As System.Windows.Forms.GroupBox
    Private WithEvents _subsetLb As System.Windows.Forms.ListBox
    Private WithEvents _chartGroupBox As System.Windows.Forms.GroupBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
<System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._stopLabel = New System.Windows.Forms.Label
        Me._stopPanel = New System.Windows.Forms.Panel
        Me._lengthPanel = New System.Windows.Forms.Panel
        Me._lengthLabel = New System.Windows.Forms.Label
        Me._panel = New System.Windows.Forms.Panel
        Me._chartGroupBox = New System.Windows.Forms.GroupBox
        Me._subsetGb = New System.Windows.Forms.GroupBox
        Me._subsetLb = New System.Windows.Forms.ListBox
        Me._buttonPanel.SuspendLayout()
        Me._stopPanel.SuspendLayout()
        Me._lengthPanel.SuspendLayout()
        Me._panel.SuspendLayout()
        Me._chartGroupBox.SuspendLayout()
        Me._subsetGb.SuspendLayout()
        Me.SuspendLayout()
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
        '_stopLabel
        '
        Me._stopLabel.BackColor = System.Drawing.Color.White
        Me._stopLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._stopLabel.Location = New System.Drawing.Point(4, 4)
        Me._stopLabel.Name = "_stopLabel"
        Me._stopLabel.Size = New System.Drawing.Size(198, 42)
        Me._stopLabel.TabIndex = 3
        Me._stopLabel.Text = "The injection end cannot be adjusted since the injection length differs between d" & _
            "ifferent curves in the data set. "
        '
        '_stopPanel
        '
        Me._stopPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._stopPanel.BackColor = System.Drawing.Color.White
        Me._stopPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._stopPanel.Controls.Add(Me._stopLabel)
        Me._stopPanel.Location = New System.Drawing.Point(380, 27)
        Me._stopPanel.Name = "_stopPanel"
        Me._stopPanel.Padding = New System.Windows.Forms.Padding(4)
        Me._stopPanel.Size = New System.Drawing.Size(208, 52)
        Me._stopPanel.TabIndex = 4
        '
        '_lengthPanel
        '
        Me._lengthPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lengthPanel.BackColor = System.Drawing.Color.White
        Me._lengthPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._lengthPanel.Controls.Add(Me._lengthLabel)
        Me._lengthPanel.Location = New System.Drawing.Point(433, 27)
        Me._lengthPanel.Name = "_lengthPanel"
        Me._lengthPanel.Padding = New System.Windows.Forms.Padding(4)
        Me._lengthPanel.Size = New System.Drawing.Size(155, 25)
        Me._lengthPanel.TabIndex = 4
        '
        '_lengthLabel
        '
        Me._lengthLabel.BackColor = System.Drawing.Color.White
        Me._lengthLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lengthLabel.Location = New System.Drawing.Point(4, 4)
        Me._lengthLabel.Name = "_lengthLabel"
        Me._lengthLabel.Size = New System.Drawing.Size(145, 15)
        Me._lengthLabel.TabIndex = 3
        Me._lengthLabel.Text = "Contact time: {0:0.0} (s)"
        '
        '_panel
        '
        Me._panel.Controls.Add(Me._chartGroupBox)
        Me._panel.Controls.Add(Me._subsetGb)
        Me._panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._panel.Location = New System.Drawing.Point(3, 3)
        Me._panel.Name = "_panel"
        Me._panel.Size = New System.Drawing.Size(682, 314)
        Me._panel.TabIndex = 5
        '
        '_chartGroupBox
        '
        Me._chartGroupBox.Controls.Add(Me._lengthPanel)
        Me._chartGroupBox.Controls.Add(Me._stopPanel)
        Me._chartGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartGroupBox.Location = New System.Drawing.Point(80, 0)
        Me._chartGroupBox.Name = "_chartGroupBox"
        Me._chartGroupBox.Size = New System.Drawing.Size(602, 314)
        Me._chartGroupBox.TabIndex = 6
        Me._chartGroupBox.TabStop = False
        Me._chartGroupBox.Text = "Sensorgram"
        '
        '_subsetGb
        '
        Me._subsetGb.Controls.Add(Me._subsetLb)
        Me._subsetGb.Dock = System.Windows.Forms.DockStyle.Left
        Me._subsetGb.Location = New System.Drawing.Point(0, 0)
        Me._subsetGb.Name = "_subsetGb"
        Me._subsetGb.Size = New System.Drawing.Size(80, 314)
        Me._subsetGb.TabIndex = 5
        Me._subsetGb.TabStop = False
        Me._subsetGb.Text = "Rmax"
        Me._subsetGb.Visible = False
        '
        '_subsetLb
        '
        Me._subsetLb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._subsetLb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._subsetLb.IntegralHeight = False
        Me._subsetLb.Location = New System.Drawing.Point(3, 16)
        Me._subsetLb.Name = "_subsetLb"
        Me._subsetLb.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me._subsetLb.Size = New System.Drawing.Size(74, 295)
        Me._subsetLb.TabIndex = 0
        '
        'AdjustInjectionStartDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(688, 349)
        Me.Controls.Add(Me._panel)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdjustInjectionStartDialog"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "AdjustInjectionStartDialog"
        Me._buttonPanel.ResumeLayout(False)
        Me._stopPanel.ResumeLayout(False)
        Me._lengthPanel.ResumeLayout(False)
        Me._panel.ResumeLayout(False)
        Me._chartGroupBox.ResumeLayout(False)
        Me._subsetGb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
