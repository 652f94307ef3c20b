<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdjustmentSettingsForm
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdjustmentSettingsForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me._variableLabel = New System.Windows.Forms.Label()
        Me._responseTypeLabel = New System.Windows.Forms.Label()
        Me._reportPointLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me._zoomLockCheckBox = New System.Windows.Forms.CheckBox()
        Me._editSettingsButton = New System.Windows.Forms.Button()
        Me._response0TextBox = New System.Windows.Forms.TextBox()
        Me._messageTextBox = New System.Windows.Forms.TextBox()
        Me._useAdjustmentCheckBox = New System.Windows.Forms.CheckBox()
        Me._adjustedChart = New AxBchartLib.AxBchart()
        Me._originalChart = New AxBchartLib.AxBchart()
        Me._polynomialRadioButton = New System.Windows.Forms.RadioButton()
        Me._linearRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._negativeControlCombo = New System.Windows.Forms.ComboBox()
        Me._positiveControlCombo = New System.Windows.Forms.ComboBox()
        Me._negativeControlLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me._adjustedChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._originalChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me._variableLabel)
        Me.GroupBox1.Controls.Add(Me._responseTypeLabel)
        Me.GroupBox1.Controls.Add(Me._reportPointLabel)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(843, 42)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plot definition"
        '
        '_variableLabel
        '
        Me._variableLabel.AutoSize = True
        Me._variableLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._variableLabel.Location = New System.Drawing.Point(431, 20)
        Me._variableLabel.Name = "_variableLabel"
        Me._variableLabel.Size = New System.Drawing.Size(45, 13)
        Me._variableLabel.TabIndex = 2
        Me._variableLabel.Text = "Variable"
        Me._variableLabel.UseMnemonic = False
        '
        '_responseTypeLabel
        '
        Me._responseTypeLabel.AutoSize = True
        Me._responseTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._responseTypeLabel.Location = New System.Drawing.Point(208, 20)
        Me._responseTypeLabel.Name = "_responseTypeLabel"
        Me._responseTypeLabel.Size = New System.Drawing.Size(78, 13)
        Me._responseTypeLabel.TabIndex = 1
        Me._responseTypeLabel.Text = "Response type"
        '
        '_reportPointLabel
        '
        Me._reportPointLabel.AutoSize = True
        Me._reportPointLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reportPointLabel.Location = New System.Drawing.Point(6, 20)
        Me._reportPointLabel.Name = "_reportPointLabel"
        Me._reportPointLabel.Size = New System.Drawing.Size(65, 13)
        Me._reportPointLabel.TabIndex = 0
        Me._reportPointLabel.Text = "Report point"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me._zoomLockCheckBox)
        Me.GroupBox2.Controls.Add(Me._editSettingsButton)
        Me.GroupBox2.Controls.Add(Me._response0TextBox)
        Me.GroupBox2.Controls.Add(Me._messageTextBox)
        Me.GroupBox2.Controls.Add(Me._useAdjustmentCheckBox)
        Me.GroupBox2.Controls.Add(Me._adjustedChart)
        Me.GroupBox2.Controls.Add(Me._originalChart)
        Me.GroupBox2.Controls.Add(Me._polynomialRadioButton)
        Me.GroupBox2.Controls.Add(Me._linearRadioButton)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me._negativeControlCombo)
        Me.GroupBox2.Controls.Add(Me._positiveControlCombo)
        Me.GroupBox2.Controls.Add(Me._negativeControlLabel)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 75)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(842, 459)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Adjustment settings"
        '
        '_zoomLockCheckBox
        '
        Me._zoomLockCheckBox.AutoSize = True
        Me._zoomLockCheckBox.Checked = True
        Me._zoomLockCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._zoomLockCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._zoomLockCheckBox.Location = New System.Drawing.Point(753, 19)
        Me._zoomLockCheckBox.Name = "_zoomLockCheckBox"
        Me._zoomLockCheckBox.Size = New System.Drawing.Size(80, 17)
        Me._zoomLockCheckBox.TabIndex = 21
        Me._zoomLockCheckBox.Text = "Zoom Lock"
        Me._zoomLockCheckBox.UseVisualStyleBackColor = True
        '
        '_editSettingsButton
        '
        Me._editSettingsButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._editSettingsButton.Location = New System.Drawing.Point(341, 73)
        Me._editSettingsButton.Name = "_editSettingsButton"
        Me._editSettingsButton.Size = New System.Drawing.Size(87, 24)
        Me._editSettingsButton.TabIndex = 10
        Me._editSettingsButton.Text = "Set zero level"
        Me._editSettingsButton.UseVisualStyleBackColor = True
        '
        '_response0TextBox
        '
        Me._response0TextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._response0TextBox.Location = New System.Drawing.Point(241, 77)
        Me._response0TextBox.Name = "_response0TextBox"
        Me._response0TextBox.ReadOnly = True
        Me._response0TextBox.Size = New System.Drawing.Size(85, 20)
        Me._response0TextBox.TabIndex = 9
        '
        '_messageTextBox
        '
        Me._messageTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._messageTextBox.Location = New System.Drawing.Point(487, 269)
        Me._messageTextBox.Multiline = True
        Me._messageTextBox.Name = "_messageTextBox"
        Me._messageTextBox.Size = New System.Drawing.Size(329, 151)
        Me._messageTextBox.TabIndex = 13
        '
        '_useAdjustmentCheckBox
        '
        Me._useAdjustmentCheckBox.AutoSize = True
        Me._useAdjustmentCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._useAdjustmentCheckBox.Location = New System.Drawing.Point(10, 21)
        Me._useAdjustmentCheckBox.Name = "_useAdjustmentCheckBox"
        Me._useAdjustmentCheckBox.Size = New System.Drawing.Size(154, 17)
        Me._useAdjustmentCheckBox.TabIndex = 0
        Me._useAdjustmentCheckBox.Text = "&Use adjustment for controls"
        Me._useAdjustmentCheckBox.UseVisualStyleBackColor = True
        '
        '_adjustedChart
        '
        Me._adjustedChart.Location = New System.Drawing.Point(434, 145)
        Me._adjustedChart.Name = "_adjustedChart"
        Me._adjustedChart.OcxState = CType(resources.GetObject("_adjustedChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._adjustedChart.Size = New System.Drawing.Size(399, 305)
        Me._adjustedChart.TabIndex = 12
        '
        '_originalChart
        '
        Me._originalChart.Location = New System.Drawing.Point(9, 145)
        Me._originalChart.Name = "_originalChart"
        Me._originalChart.OcxState = CType(resources.GetObject("_originalChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._originalChart.Size = New System.Drawing.Size(399, 305)
        Me._originalChart.TabIndex = 11
        '
        '_polynomialRadioButton
        '
        Me._polynomialRadioButton.AutoSize = True
        Me._polynomialRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._polynomialRadioButton.Location = New System.Drawing.Point(91, 99)
        Me._polynomialRadioButton.Name = "_polynomialRadioButton"
        Me._polynomialRadioButton.Size = New System.Drawing.Size(75, 17)
        Me._polynomialRadioButton.TabIndex = 7
        Me._polynomialRadioButton.Text = "Polynomial"
        Me._polynomialRadioButton.UseVisualStyleBackColor = True
        '
        '_linearRadioButton
        '
        Me._linearRadioButton.AutoSize = True
        Me._linearRadioButton.Checked = True
        Me._linearRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._linearRadioButton.Location = New System.Drawing.Point(91, 76)
        Me._linearRadioButton.Name = "_linearRadioButton"
        Me._linearRadioButton.Size = New System.Drawing.Size(54, 17)
        Me._linearRadioButton.TabIndex = 6
        Me._linearRadioButton.TabStop = True
        Me._linearRadioButton.Text = "Linear"
        Me._linearRadioButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Fitting function:"
        '
        '_negativeControlCombo
        '
        Me._negativeControlCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._negativeControlCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._negativeControlCombo.FormattingEnabled = True
        Me._negativeControlCombo.Location = New System.Drawing.Point(341, 45)
        Me._negativeControlCombo.Name = "_negativeControlCombo"
        Me._negativeControlCombo.Size = New System.Drawing.Size(121, 21)
        Me._negativeControlCombo.TabIndex = 4
        '
        '_positiveControlCombo
        '
        Me._positiveControlCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._positiveControlCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._positiveControlCombo.FormattingEnabled = True
        Me._positiveControlCombo.Location = New System.Drawing.Point(94, 45)
        Me._positiveControlCombo.Name = "_positiveControlCombo"
        Me._positiveControlCombo.Size = New System.Drawing.Size(121, 21)
        Me._positiveControlCombo.TabIndex = 2
        '
        '_negativeControlLabel
        '
        Me._negativeControlLabel.AutoSize = True
        Me._negativeControlLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._negativeControlLabel.Location = New System.Drawing.Point(238, 48)
        Me._negativeControlLabel.Name = "_negativeControlLabel"
        Me._negativeControlLabel.Size = New System.Drawing.Size(88, 13)
        Me._negativeControlLabel.TabIndex = 3
        Me._negativeControlLabel.Text = "Negative control:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Positive control:"
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 539)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 4
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(779, 539)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(698, 539)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "&OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'AdjustmentSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(865, 572)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdjustmentSettingsForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Adjustment for controls"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me._adjustedChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._originalChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _responseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _reportPointLabel As System.Windows.Forms.Label
    Friend WithEvents _variableLabel As System.Windows.Forms.Label
    Friend WithEvents _negativeControlLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _polynomialRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _linearRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _negativeControlCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _positiveControlCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _adjustedChart As AxBchartLib.AxBchart
    Friend WithEvents _originalChart As AxBchartLib.AxBchart
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _useAdjustmentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _messageTextBox As System.Windows.Forms.TextBox
    Private WithEvents _response0TextBox As System.Windows.Forms.TextBox
    Private WithEvents _editSettingsButton As System.Windows.Forms.Button
    Friend WithEvents _zoomLockCheckBox As System.Windows.Forms.CheckBox
End Class
