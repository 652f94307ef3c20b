Partial Class PlotSettingsForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents _finishButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _axisSettingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _leftYAxisPanel As System.Windows.Forms.Panel
    Friend WithEvents _leftYAxisResponseLabel As System.Windows.Forms.Label
    Friend WithEvents _leftYAxisRpLabel As System.Windows.Forms.Label
    Friend WithEvents _leftYAxisResponseComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _leftYAxisRpComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _leftYAxisLabel As System.Windows.Forms.Label
    Friend WithEvents _xAxisVariablePanel As System.Windows.Forms.Panel
    Friend WithEvents _xAxisVariableComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _xAxisLabel2 As System.Windows.Forms.Label
    Friend WithEvents _xAxisVariableLabel As System.Windows.Forms.Label
    Friend WithEvents _xAxisRpPanel As System.Windows.Forms.Panel
    Friend WithEvents _xAxisLabel1 As System.Windows.Forms.Label
    Friend WithEvents _xAxisRespTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _xAxisRptLabel As System.Windows.Forms.Label
    Friend WithEvents _xAxisRespTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _xAxisRptComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _plotNameLabel As System.Windows.Forms.Label
    Friend WithEvents _plotNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _plotTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _rpVsRpRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _rpVsVariableRadioButton As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlotSettingsForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me._rpVsRpRadioButton = New System.Windows.Forms.RadioButton
        Me._rpVsVariableRadioButton = New System.Windows.Forms.RadioButton
        Me._plotTypeLabel = New System.Windows.Forms.Label
        Me._plotNameTextBox = New System.Windows.Forms.TextBox
        Me._plotNameLabel = New System.Windows.Forms.Label
        Me._axisSettingGroupBox = New System.Windows.Forms.GroupBox
        Me._xAxisVariablePanel = New System.Windows.Forms.Panel
        Me._xAxisVariableComboBox = New System.Windows.Forms.ComboBox
        Me._xAxisLabel2 = New System.Windows.Forms.Label
        Me._xAxisVariableLabel = New System.Windows.Forms.Label
        Me._xAxisRpPanel = New System.Windows.Forms.Panel
        Me._xAxisLabel1 = New System.Windows.Forms.Label
        Me._xAxisRespTypeLabel = New System.Windows.Forms.Label
        Me._xAxisRptLabel = New System.Windows.Forms.Label
        Me._xAxisRespTypeComboBox = New System.Windows.Forms.ComboBox
        Me._xAxisRptComboBox = New System.Windows.Forms.ComboBox
        Me._leftYAxisPanel = New System.Windows.Forms.Panel
        Me._leftYAxisResponseLabel = New System.Windows.Forms.Label
        Me._leftYAxisRpLabel = New System.Windows.Forms.Label
        Me._leftYAxisResponseComboBox = New System.Windows.Forms.ComboBox
        Me._leftYAxisRpComboBox = New System.Windows.Forms.ComboBox
        Me._leftYAxisLabel = New System.Windows.Forms.Label
        Me._finishButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me._axisSettingGroupBox.SuspendLayout()
        Me._xAxisVariablePanel.SuspendLayout()
        Me._xAxisRpPanel.SuspendLayout()
        Me._leftYAxisPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._rpVsRpRadioButton)
        Me.GroupBox1.Controls.Add(Me._rpVsVariableRadioButton)
        Me.GroupBox1.Controls.Add(Me._plotTypeLabel)
        Me.GroupBox1.Controls.Add(Me._plotNameTextBox)
        Me.GroupBox1.Controls.Add(Me._plotNameLabel)
        Me.GroupBox1.Controls.Add(Me._axisSettingGroupBox)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(568, 264)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plot Settings"
        '
        '_rpVsRpRadioButton
        '
        Me._rpVsRpRadioButton.Location = New System.Drawing.Point(96, 112)
        Me._rpVsRpRadioButton.Name = "_rpVsRpRadioButton"
        Me._rpVsRpRadioButton.Size = New System.Drawing.Size(184, 24)
        Me._rpVsRpRadioButton.TabIndex = 8
        Me._rpVsRpRadioButton.Text = "Report Point vs Report Point"
        '
        '_rpVsVariableRadioButton
        '
        Me._rpVsVariableRadioButton.Location = New System.Drawing.Point(96, 80)
        Me._rpVsVariableRadioButton.Name = "_rpVsVariableRadioButton"
        Me._rpVsVariableRadioButton.Size = New System.Drawing.Size(144, 24)
        Me._rpVsVariableRadioButton.TabIndex = 7
        Me._rpVsVariableRadioButton.Text = "Report Point vs Variable"
        '
        '_plotTypeLabel
        '
        Me._plotTypeLabel.Location = New System.Drawing.Point(16, 82)
        Me._plotTypeLabel.Name = "_plotTypeLabel"
        Me._plotTypeLabel.Size = New System.Drawing.Size(64, 23)
        Me._plotTypeLabel.TabIndex = 6
        Me._plotTypeLabel.Text = "Plot type:"
        '
        '_plotNameTextBox
        '
        Me._plotNameTextBox.Location = New System.Drawing.Point(96, 32)
        Me._plotNameTextBox.Name = "_plotNameTextBox"
        Me._plotNameTextBox.Size = New System.Drawing.Size(280, 20)
        Me._plotNameTextBox.TabIndex = 1
        '
        '_plotNameLabel
        '
        Me._plotNameLabel.Location = New System.Drawing.Point(16, 37)
        Me._plotNameLabel.Name = "_plotNameLabel"
        Me._plotNameLabel.Size = New System.Drawing.Size(72, 16)
        Me._plotNameLabel.TabIndex = 0
        Me._plotNameLabel.Text = "Plot name:"
        '
        '_axisSettingGroupBox
        '
        Me._axisSettingGroupBox.Controls.Add(Me._xAxisVariablePanel)
        Me._axisSettingGroupBox.Controls.Add(Me._xAxisRpPanel)
        Me._axisSettingGroupBox.Controls.Add(Me._leftYAxisPanel)
        Me._axisSettingGroupBox.Location = New System.Drawing.Point(8, 144)
        Me._axisSettingGroupBox.Name = "_axisSettingGroupBox"
        Me._axisSettingGroupBox.Size = New System.Drawing.Size(552, 112)
        Me._axisSettingGroupBox.TabIndex = 3
        Me._axisSettingGroupBox.TabStop = False
        Me._axisSettingGroupBox.Text = "Axis setting"
        '
        '_xAxisVariablePanel
        '
        Me._xAxisVariablePanel.Controls.Add(Me._xAxisVariableComboBox)
        Me._xAxisVariablePanel.Controls.Add(Me._xAxisLabel2)
        Me._xAxisVariablePanel.Controls.Add(Me._xAxisVariableLabel)
        Me._xAxisVariablePanel.Location = New System.Drawing.Point(280, 16)
        Me._xAxisVariablePanel.Name = "_xAxisVariablePanel"
        Me._xAxisVariablePanel.Size = New System.Drawing.Size(264, 64)
        Me._xAxisVariablePanel.TabIndex = 1
        '
        '_xAxisVariableComboBox
        '
        Me._xAxisVariableComboBox.AllowDrop = True
        Me._xAxisVariableComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._xAxisVariableComboBox.Location = New System.Drawing.Point(94, 24)
        Me._xAxisVariableComboBox.Name = "_xAxisVariableComboBox"
        Me._xAxisVariableComboBox.Size = New System.Drawing.Size(156, 21)
        Me._xAxisVariableComboBox.TabIndex = 2
        '
        '_xAxisLabel2
        '
        Me._xAxisLabel2.Location = New System.Drawing.Point(92, 8)
        Me._xAxisLabel2.Name = "_xAxisLabel2"
        Me._xAxisLabel2.Size = New System.Drawing.Size(100, 16)
        Me._xAxisLabel2.TabIndex = 0
        Me._xAxisLabel2.Text = "X-Axis"
        '
        '_xAxisVariableLabel
        '
        Me._xAxisVariableLabel.Location = New System.Drawing.Point(8, 30)
        Me._xAxisVariableLabel.Name = "_xAxisVariableLabel"
        Me._xAxisVariableLabel.Size = New System.Drawing.Size(56, 16)
        Me._xAxisVariableLabel.TabIndex = 1
        Me._xAxisVariableLabel.Text = "Variable:"
        '
        '_xAxisRpPanel
        '
        Me._xAxisRpPanel.Controls.Add(Me._xAxisLabel1)
        Me._xAxisRpPanel.Controls.Add(Me._xAxisRespTypeLabel)
        Me._xAxisRpPanel.Controls.Add(Me._xAxisRptLabel)
        Me._xAxisRpPanel.Controls.Add(Me._xAxisRespTypeComboBox)
        Me._xAxisRpPanel.Controls.Add(Me._xAxisRptComboBox)
        Me._xAxisRpPanel.Location = New System.Drawing.Point(280, 16)
        Me._xAxisRpPanel.Name = "_xAxisRpPanel"
        Me._xAxisRpPanel.Size = New System.Drawing.Size(264, 88)
        Me._xAxisRpPanel.TabIndex = 25
        '
        '_xAxisLabel1
        '
        Me._xAxisLabel1.Location = New System.Drawing.Point(92, 8)
        Me._xAxisLabel1.Name = "_xAxisLabel1"
        Me._xAxisLabel1.Size = New System.Drawing.Size(100, 16)
        Me._xAxisLabel1.TabIndex = 28
        Me._xAxisLabel1.Text = "X-Axis"
        '
        '_xAxisRespTypeLabel
        '
        Me._xAxisRespTypeLabel.Location = New System.Drawing.Point(6, 62)
        Me._xAxisRespTypeLabel.Name = "_xAxisRespTypeLabel"
        Me._xAxisRespTypeLabel.Size = New System.Drawing.Size(88, 13)
        Me._xAxisRespTypeLabel.TabIndex = 2
        Me._xAxisRespTypeLabel.Text = "Response Type:"
        '
        '_xAxisRptLabel
        '
        Me._xAxisRptLabel.Location = New System.Drawing.Point(6, 30)
        Me._xAxisRptLabel.Name = "_xAxisRptLabel"
        Me._xAxisRptLabel.Size = New System.Drawing.Size(72, 13)
        Me._xAxisRptLabel.TabIndex = 0
        Me._xAxisRptLabel.Text = "Report Point:"
        '
        '_xAxisRespTypeComboBox
        '
        Me._xAxisRespTypeComboBox.AllowDrop = True
        Me._xAxisRespTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._xAxisRespTypeComboBox.Location = New System.Drawing.Point(94, 56)
        Me._xAxisRespTypeComboBox.Name = "_xAxisRespTypeComboBox"
        Me._xAxisRespTypeComboBox.Size = New System.Drawing.Size(156, 21)
        Me._xAxisRespTypeComboBox.TabIndex = 3
        '
        '_xAxisRptComboBox
        '
        Me._xAxisRptComboBox.AllowDrop = True
        Me._xAxisRptComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._xAxisRptComboBox.Location = New System.Drawing.Point(94, 24)
        Me._xAxisRptComboBox.Name = "_xAxisRptComboBox"
        Me._xAxisRptComboBox.Size = New System.Drawing.Size(156, 21)
        Me._xAxisRptComboBox.TabIndex = 1
        '
        '_leftYAxisPanel
        '
        Me._leftYAxisPanel.Controls.Add(Me._leftYAxisResponseLabel)
        Me._leftYAxisPanel.Controls.Add(Me._leftYAxisRpLabel)
        Me._leftYAxisPanel.Controls.Add(Me._leftYAxisResponseComboBox)
        Me._leftYAxisPanel.Controls.Add(Me._leftYAxisRpComboBox)
        Me._leftYAxisPanel.Controls.Add(Me._leftYAxisLabel)
        Me._leftYAxisPanel.Location = New System.Drawing.Point(8, 16)
        Me._leftYAxisPanel.Name = "_leftYAxisPanel"
        Me._leftYAxisPanel.Size = New System.Drawing.Size(264, 88)
        Me._leftYAxisPanel.TabIndex = 0
        '
        '_leftYAxisResponseLabel
        '
        Me._leftYAxisResponseLabel.Location = New System.Drawing.Point(4, 62)
        Me._leftYAxisResponseLabel.Name = "_leftYAxisResponseLabel"
        Me._leftYAxisResponseLabel.Size = New System.Drawing.Size(88, 13)
        Me._leftYAxisResponseLabel.TabIndex = 3
        Me._leftYAxisResponseLabel.Text = "Response Type:"
        '
        '_leftYAxisRpLabel
        '
        Me._leftYAxisRpLabel.Location = New System.Drawing.Point(4, 30)
        Me._leftYAxisRpLabel.Name = "_leftYAxisRpLabel"
        Me._leftYAxisRpLabel.Size = New System.Drawing.Size(72, 13)
        Me._leftYAxisRpLabel.TabIndex = 1
        Me._leftYAxisRpLabel.Text = "Report Point:"
        '
        '_leftYAxisResponseComboBox
        '
        Me._leftYAxisResponseComboBox.AllowDrop = True
        Me._leftYAxisResponseComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._leftYAxisResponseComboBox.Location = New System.Drawing.Point(92, 56)
        Me._leftYAxisResponseComboBox.Name = "_leftYAxisResponseComboBox"
        Me._leftYAxisResponseComboBox.Size = New System.Drawing.Size(156, 21)
        Me._leftYAxisResponseComboBox.TabIndex = 4
        '
        '_leftYAxisRpComboBox
        '
        Me._leftYAxisRpComboBox.AllowDrop = True
        Me._leftYAxisRpComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._leftYAxisRpComboBox.Location = New System.Drawing.Point(92, 24)
        Me._leftYAxisRpComboBox.Name = "_leftYAxisRpComboBox"
        Me._leftYAxisRpComboBox.Size = New System.Drawing.Size(156, 21)
        Me._leftYAxisRpComboBox.TabIndex = 2
        '
        '_leftYAxisLabel
        '
        Me._leftYAxisLabel.Location = New System.Drawing.Point(92, 8)
        Me._leftYAxisLabel.Name = "_leftYAxisLabel"
        Me._leftYAxisLabel.Size = New System.Drawing.Size(100, 16)
        Me._leftYAxisLabel.TabIndex = 0
        Me._leftYAxisLabel.Text = "Left Y-Axis"
        '
        '_finishButton
        '
        Me._finishButton.Location = New System.Drawing.Point(416, 280)
        Me._finishButton.Name = "_finishButton"
        Me._finishButton.Size = New System.Drawing.Size(75, 23)
        Me._finishButton.TabIndex = 2
        Me._finishButton.Text = "&Finish"
        '
        '_cancelButton
        '
        Me._cancelButton.Location = New System.Drawing.Point(496, 280)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Text = "&Cancel"
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(8, 280)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 4
        Me._helpButton.Text = "&Help"
        '
        'PlotSettingsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(578, 312)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._finishButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PlotSettingsForm"
        Me.ShowInTaskbar = False
        Me.Text = "PlotSettingsForm"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me._axisSettingGroupBox.ResumeLayout(False)
        Me._xAxisVariablePanel.ResumeLayout(False)
        Me._xAxisRpPanel.ResumeLayout(False)
        Me._leftYAxisPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
