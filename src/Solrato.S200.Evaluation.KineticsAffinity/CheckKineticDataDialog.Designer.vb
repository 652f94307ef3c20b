<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckKineticDataDialog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._modificationFactorGroupBox = New System.Windows.Forms.GroupBox()
        Me._trackBarPanel = New System.Windows.Forms.Panel()
        Me._trackBar = New System.Windows.Forms.TrackBar()
        Me._tenLabel = New System.Windows.Forms.Label()
        Me._oneLabel = New System.Windows.Forms.Label()
        Me._optionsGroupBox = New System.Windows.Forms.GroupBox()
        Me._injectionCheckBox = New System.Windows.Forms.CheckBox()
        Me._limitCheckBox = New System.Windows.Forms.CheckBox()
        Me._averagedCheckBox = New System.Windows.Forms.CheckBox()
        Me._compareToGroupBox = New System.Windows.Forms.GroupBox()
        Me._residualsRadioButton = New System.Windows.Forms.RadioButton()
        Me._sensorgramRadioButton = New System.Windows.Forms.RadioButton()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._middlePanel = New System.Windows.Forms.Panel()
        Me._chart = New Solrato.S200.Evaluation.KineticsAffinity.KinChartControl()
        Me._topPanel.SuspendLayout()
        Me._modificationFactorGroupBox.SuspendLayout()
        Me._trackBarPanel.SuspendLayout()
        CType(Me._trackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._optionsGroupBox.SuspendLayout()
        Me._compareToGroupBox.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._middlePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._modificationFactorGroupBox)
        Me._topPanel.Controls.Add(Me._optionsGroupBox)
        Me._topPanel.Controls.Add(Me._compareToGroupBox)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(4, 4)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(642, 95)
        Me._topPanel.TabIndex = 0
        '
        '_modificationFactorGroupBox
        '
        Me._modificationFactorGroupBox.Controls.Add(Me._trackBarPanel)
        Me._modificationFactorGroupBox.Controls.Add(Me._tenLabel)
        Me._modificationFactorGroupBox.Controls.Add(Me._oneLabel)
        Me._modificationFactorGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._modificationFactorGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._modificationFactorGroupBox.Location = New System.Drawing.Point(110, 0)
        Me._modificationFactorGroupBox.Name = "_modificationFactorGroupBox"
        Me._modificationFactorGroupBox.Size = New System.Drawing.Size(332, 95)
        Me._modificationFactorGroupBox.TabIndex = 1
        Me._modificationFactorGroupBox.TabStop = False
        Me._modificationFactorGroupBox.Text = "&Modification factor M"
        '
        '_trackBarPanel
        '
        Me._trackBarPanel.Controls.Add(Me._trackBar)
        Me._trackBarPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._trackBarPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._trackBarPanel.Location = New System.Drawing.Point(23, 17)
        Me._trackBarPanel.Name = "_trackBarPanel"
        Me._trackBarPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._trackBarPanel.Size = New System.Drawing.Size(282, 75)
        Me._trackBarPanel.TabIndex = 1
        '
        '_trackBar
        '
        Me._trackBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._trackBar.LargeChange = 10
        Me._trackBar.Location = New System.Drawing.Point(0, 25)
        Me._trackBar.Maximum = 100
        Me._trackBar.Minimum = 10
        Me._trackBar.Name = "_trackBar"
        Me._trackBar.Size = New System.Drawing.Size(282, 45)
        Me._trackBar.SmallChange = 2
        Me._trackBar.TabIndex = 0
        Me._trackBar.TickStyle = System.Windows.Forms.TickStyle.None
        Me._trackBar.Value = 10
        '
        '_tenLabel
        '
        Me._tenLabel.Dock = System.Windows.Forms.DockStyle.Right
        Me._tenLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tenLabel.Location = New System.Drawing.Point(305, 17)
        Me._tenLabel.Name = "_tenLabel"
        Me._tenLabel.Size = New System.Drawing.Size(24, 75)
        Me._tenLabel.TabIndex = 2
        Me._tenLabel.Text = "10"
        Me._tenLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_oneLabel
        '
        Me._oneLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._oneLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._oneLabel.Location = New System.Drawing.Point(3, 17)
        Me._oneLabel.Name = "_oneLabel"
        Me._oneLabel.Size = New System.Drawing.Size(20, 75)
        Me._oneLabel.TabIndex = 0
        Me._oneLabel.Text = "1"
        Me._oneLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_optionsGroupBox
        '
        Me._optionsGroupBox.Controls.Add(Me._injectionCheckBox)
        Me._optionsGroupBox.Controls.Add(Me._limitCheckBox)
        Me._optionsGroupBox.Controls.Add(Me._averagedCheckBox)
        Me._optionsGroupBox.Dock = System.Windows.Forms.DockStyle.Right
        Me._optionsGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._optionsGroupBox.Location = New System.Drawing.Point(442, 0)
        Me._optionsGroupBox.Name = "_optionsGroupBox"
        Me._optionsGroupBox.Size = New System.Drawing.Size(200, 95)
        Me._optionsGroupBox.TabIndex = 2
        Me._optionsGroupBox.TabStop = False
        Me._optionsGroupBox.Text = "Options"
        '
        '_injectionCheckBox
        '
        Me._injectionCheckBox.AutoSize = True
        Me._injectionCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._injectionCheckBox.Location = New System.Drawing.Point(9, 69)
        Me._injectionCheckBox.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me._injectionCheckBox.Name = "_injectionCheckBox"
        Me._injectionCheckBox.Size = New System.Drawing.Size(121, 17)
        Me._injectionCheckBox.TabIndex = 2
        Me._injectionCheckBox.Text = "&Injection start && stop"
        Me._injectionCheckBox.UseVisualStyleBackColor = True
        '
        '_limitCheckBox
        '
        Me._limitCheckBox.AutoSize = True
        Me._limitCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._limitCheckBox.Location = New System.Drawing.Point(9, 46)
        Me._limitCheckBox.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me._limitCheckBox.Name = "_limitCheckBox"
        Me._limitCheckBox.Size = New System.Drawing.Size(81, 17)
        Me._limitCheckBox.TabIndex = 1
        Me._limitCheckBox.Text = "&Limit guides"
        Me._limitCheckBox.UseVisualStyleBackColor = True
        '
        '_averagedCheckBox
        '
        Me._averagedCheckBox.AutoSize = True
        Me._averagedCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._averagedCheckBox.Location = New System.Drawing.Point(9, 22)
        Me._averagedCheckBox.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me._averagedCheckBox.Name = "_averagedCheckBox"
        Me._averagedCheckBox.Size = New System.Drawing.Size(178, 17)
        Me._averagedCheckBox.TabIndex = 0
        Me._averagedCheckBox.Text = "&Averaged experimental residuals"
        Me._averagedCheckBox.UseVisualStyleBackColor = True
        '
        '_compareToGroupBox
        '
        Me._compareToGroupBox.Controls.Add(Me._residualsRadioButton)
        Me._compareToGroupBox.Controls.Add(Me._sensorgramRadioButton)
        Me._compareToGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._compareToGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._compareToGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._compareToGroupBox.Name = "_compareToGroupBox"
        Me._compareToGroupBox.Size = New System.Drawing.Size(110, 95)
        Me._compareToGroupBox.TabIndex = 0
        Me._compareToGroupBox.TabStop = False
        Me._compareToGroupBox.Text = "Compare to"
        '
        '_residualsRadioButton
        '
        Me._residualsRadioButton.AutoSize = True
        Me._residualsRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._residualsRadioButton.Location = New System.Drawing.Point(9, 45)
        Me._residualsRadioButton.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me._residualsRadioButton.Name = "_residualsRadioButton"
        Me._residualsRadioButton.Size = New System.Drawing.Size(71, 17)
        Me._residualsRadioButton.TabIndex = 1
        Me._residualsRadioButton.TabStop = True
        Me._residualsRadioButton.Text = "&Residuals"
        Me._residualsRadioButton.UseVisualStyleBackColor = True
        '
        '_sensorgramRadioButton
        '
        Me._sensorgramRadioButton.AutoSize = True
        Me._sensorgramRadioButton.Checked = True
        Me._sensorgramRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensorgramRadioButton.Location = New System.Drawing.Point(9, 22)
        Me._sensorgramRadioButton.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me._sensorgramRadioButton.Name = "_sensorgramRadioButton"
        Me._sensorgramRadioButton.Size = New System.Drawing.Size(81, 17)
        Me._sensorgramRadioButton.TabIndex = 0
        Me._sensorgramRadioButton.TabStop = True
        Me._sensorgramRadioButton.Text = "&Sensorgram"
        Me._sensorgramRadioButton.UseVisualStyleBackColor = True
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._closeButton)
        Me._bottomPanel.Controls.Add(Me._helpButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(4, 484)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(642, 30)
        Me._bottomPanel.TabIndex = 0
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(562, 7)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 24)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "&Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(0, 7)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_middlePanel
        '
        Me._middlePanel.Controls.Add(Me._chart)
        Me._middlePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._middlePanel.Location = New System.Drawing.Point(4, 99)
        Me._middlePanel.Name = "_middlePanel"
        Me._middlePanel.Padding = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me._middlePanel.Size = New System.Drawing.Size(642, 385)
        Me._middlePanel.TabIndex = 2
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 8)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(642, 377)
        Me._chart.TabIndex = 0
        '
        'CheckKineticDataDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(650, 518)
        Me.Controls.Add(Me._middlePanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._topPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(656, 550)
        Me.Name = "CheckKineticDataDialog"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Check Kinetic Data"
        Me._topPanel.ResumeLayout(False)
        Me._modificationFactorGroupBox.ResumeLayout(False)
        Me._trackBarPanel.ResumeLayout(False)
        Me._trackBarPanel.PerformLayout()
        CType(Me._trackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me._optionsGroupBox.ResumeLayout(False)
        Me._optionsGroupBox.PerformLayout()
        Me._compareToGroupBox.ResumeLayout(False)
        Me._compareToGroupBox.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        Me._middlePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private WithEvents _topPanel As System.Windows.Forms.Panel
    Private WithEvents _bottomPanel As System.Windows.Forms.Panel
    Private WithEvents _middlePanel As System.Windows.Forms.Panel
    Private WithEvents _compareToGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _optionsGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _modificationFactorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _sensorgramRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _residualsRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _oneLabel As System.Windows.Forms.Label
    Private WithEvents _trackBarPanel As System.Windows.Forms.Panel
    Private WithEvents _tenLabel As System.Windows.Forms.Label
    Private WithEvents _trackBar As System.Windows.Forms.TrackBar
    Private WithEvents _averagedCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _limitCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _injectionCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _chart As Solrato.S200.Evaluation.KineticsAffinity.KinChartControl
    Private WithEvents _closeButton As System.Windows.Forms.Button
    Private WithEvents _helpButton As System.Windows.Forms.Button
End Class
