<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FitMethodSelectionForm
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
        Me.components = New System.ComponentModel.Container
        Me._modelLabel = New System.Windows.Forms.Label
        Me._helpButton = New System.Windows.Forms.Button
        Me._parametersButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._rmaxPanel = New System.Windows.Forms.Panel
        Me._messageLabel = New System.Windows.Forms.Label
        Me._afcLabel = New System.Windows.Forms.Label
        Me._afcButton = New System.Windows.Forms.Button
        Me._rmaxUnitLabel = New System.Windows.Forms.Label
        Me._rmaxTextBox = New System.Windows.Forms.TextBox
        Me._rmaxLabel = New System.Windows.Forms.Label
        Me._replaceAddGroupBox = New System.Windows.Forms.GroupBox
        Me._addRadioButton = New System.Windows.Forms.RadioButton
        Me._replaceRadioButton = New System.Windows.Forms.RadioButton
        Me._applyToControl = New Solrato.S200.Evaluation.KineticsAffinity.ApplyToControl
        Me._newFitCb = New Solrato.S200.Evaluation.KineticsAffinity.ImageComboBox()
        Me._rmaxPanel.SuspendLayout()
        Me._replaceAddGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_modelLabel
        '
        Me._modelLabel.AutoSize = True
        Me._modelLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._modelLabel.Location = New System.Drawing.Point(6, 20)
        Me._modelLabel.Name = "_modelLabel"
        Me._modelLabel.Size = New System.Drawing.Size(55, 16)
        Me._modelLabel.TabIndex = 2
        Me._modelLabel.Text = "&Model:"
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(5, 353)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 8
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_parametersButton
        '
        Me._parametersButton.Location = New System.Drawing.Point(348, 14)
        Me._parametersButton.Name = "_parametersButton"
        Me._parametersButton.Size = New System.Drawing.Size(80, 24)
        Me._parametersButton.TabIndex = 4
        Me._parametersButton.Text = "&Parameters..."
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(348, 353)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(262, 353)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 24)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_rmaxPanel
        '
        Me._rmaxPanel.Controls.Add(Me._messageLabel)
        Me._rmaxPanel.Controls.Add(Me._afcLabel)
        Me._rmaxPanel.Controls.Add(Me._afcButton)
        Me._rmaxPanel.Controls.Add(Me._rmaxUnitLabel)
        Me._rmaxPanel.Controls.Add(Me._rmaxTextBox)
        Me._rmaxPanel.Controls.Add(Me._rmaxLabel)
        Me._rmaxPanel.Location = New System.Drawing.Point(0, 55)
        Me._rmaxPanel.Name = "_rmaxPanel"
        Me._rmaxPanel.Size = New System.Drawing.Size(442, 98)
        Me._rmaxPanel.TabIndex = 5
        '
        '_messageLabel
        '
        Me._messageLabel.AutoSize = True
        Me._messageLabel.Location = New System.Drawing.Point(6, 74)
        Me._messageLabel.Name = "_messageLabel"
        Me._messageLabel.Size = New System.Drawing.Size(280, 13)
        Me._messageLabel.TabIndex = 5
        Me._messageLabel.Text = "(Adjustments will apply to all series that use Control Rmax.)"
        '
        '_afcLabel
        '
        Me._afcLabel.AutoSize = True
        Me._afcLabel.Location = New System.Drawing.Point(6, 42)
        Me._afcLabel.Name = "_afcLabel"
        Me._afcLabel.Size = New System.Drawing.Size(181, 13)
        Me._afcLabel.TabIndex = 3
        Me._afcLabel.Text = "Adjust Rmax for controls is turned {0}"
        '
        '_afcButton
        '
        Me._afcButton.Location = New System.Drawing.Point(273, 36)
        Me._afcButton.Name = "_afcButton"
        Me._afcButton.Size = New System.Drawing.Size(155, 24)
        Me._afcButton.TabIndex = 4
        Me._afcButton.Text = "A&djust Rmax For Controls..."
        Me._afcButton.UseVisualStyleBackColor = True
        '
        '_rmaxUnitLabel
        '
        Me._rmaxUnitLabel.AutoSize = True
        Me._rmaxUnitLabel.Location = New System.Drawing.Point(227, 9)
        Me._rmaxUnitLabel.Name = "_rmaxUnitLabel"
        Me._rmaxUnitLabel.Size = New System.Drawing.Size(69, 13)
        Me._rmaxUnitLabel.TabIndex = 2
        Me._rmaxUnitLabel.Text = "(RU/100 Da)"
        '
        '_rmaxTextBox
        '
        Me._rmaxTextBox.Location = New System.Drawing.Point(111, 5)
        Me._rmaxTextBox.Name = "_rmaxTextBox"
        Me._rmaxTextBox.Size = New System.Drawing.Size(112, 20)
        Me._rmaxTextBox.TabIndex = 1
        '
        '_rmaxLabel
        '
        Me._rmaxLabel.AutoSize = True
        Me._rmaxLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._rmaxLabel.Location = New System.Drawing.Point(6, 6)
        Me._rmaxLabel.Name = "_rmaxLabel"
        Me._rmaxLabel.Size = New System.Drawing.Size(104, 16)
        Me._rmaxLabel.TabIndex = 0
        Me._rmaxLabel.Text = "Control &Rmax:"
        '
        '_replaceAddGroupBox
        '
        Me._replaceAddGroupBox.Controls.Add(Me._addRadioButton)
        Me._replaceAddGroupBox.Controls.Add(Me._replaceRadioButton)
        Me._replaceAddGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._replaceAddGroupBox.Location = New System.Drawing.Point(5, 159)
        Me._replaceAddGroupBox.Name = "_replaceAddGroupBox"
        Me._replaceAddGroupBox.Size = New System.Drawing.Size(423, 75)
        Me._replaceAddGroupBox.TabIndex = 6
        Me._replaceAddGroupBox.TabStop = False
        Me._replaceAddGroupBox.Text = "R&eplace or Add"
        '
        '_addRadioButton
        '
        Me._addRadioButton.AutoSize = True
        Me._addRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._addRadioButton.Location = New System.Drawing.Point(124, 43)
        Me._addRadioButton.Name = "_addRadioButton"
        Me._addRadioButton.Size = New System.Drawing.Size(95, 17)
        Me._addRadioButton.TabIndex = 1
        Me._addRadioButton.TabStop = True
        Me._addRadioButton.Text = "Add &new fitting"
        Me._addRadioButton.UseVisualStyleBackColor = True
        '
        '_replaceRadioButton
        '
        Me._replaceRadioButton.AutoSize = True
        Me._replaceRadioButton.Checked = True
        Me._replaceRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._replaceRadioButton.Location = New System.Drawing.Point(124, 19)
        Me._replaceRadioButton.Name = "_replaceRadioButton"
        Me._replaceRadioButton.Size = New System.Drawing.Size(129, 17)
        Me._replaceRadioButton.TabIndex = 0
        Me._replaceRadioButton.TabStop = True
        Me._replaceRadioButton.Text = "Re&place current fitting"
        Me._replaceRadioButton.UseVisualStyleBackColor = True
        '
        '_applyToControl
        '
        Me._applyToControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._applyToControl.ApplyTo = Solrato.S200.Evaluation.KineticsAffinity.ApplyTo.Selected
        Me._applyToControl.CustomLabelText = ""
        Me._applyToControl.Location = New System.Drawing.Point(5, 239)
        Me._applyToControl.Name = "_applyToControl"
        Me._applyToControl.Size = New System.Drawing.Size(423, 102)
        Me._applyToControl.TabIndex = 7
        '
        '_newFitCb
        '
        Me._newFitCb.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me._newFitCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._newFitCb.Location = New System.Drawing.Point(62, 17)
        Me._newFitCb.Name = "_newFitCb"
        Me._newFitCb.Size = New System.Drawing.Size(280, 21)
        Me._newFitCb.TabIndex = 3
        '
        'FitMethodSelectionForm
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6, 13)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(434, 384)
        Me.Controls.Add(Me._replaceAddGroupBox)
        Me.Controls.Add(Me._applyToControl)
        Me.Controls.Add(Me._rmaxPanel)
        Me.Controls.Add(Me._newFitCb)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._modelLabel)
        Me.Controls.Add(Me._parametersButton)
        Me.Controls.Add(Me._cancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FitMethodSelectionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fit Settings"
        Me._rmaxPanel.ResumeLayout(False)
        Me._rmaxPanel.PerformLayout()
        Me._replaceAddGroupBox.ResumeLayout(False)
        Me._replaceAddGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _newFitCb As ImageComboBox
    Private WithEvents _modelLabel As System.Windows.Forms.Label
    Private WithEvents _parametersButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _rmaxPanel As System.Windows.Forms.Panel
    Private WithEvents _rmaxUnitLabel As System.Windows.Forms.Label
    Private WithEvents _rmaxTextBox As System.Windows.Forms.TextBox
    Private WithEvents _rmaxLabel As System.Windows.Forms.Label
    Private WithEvents _afcButton As System.Windows.Forms.Button
    Private WithEvents _afcLabel As System.Windows.Forms.Label
    Private WithEvents _messageLabel As System.Windows.Forms.Label
    Private WithEvents _applyToControl As ApplyToControl
    Private WithEvents _replaceAddGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _replaceRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _addRadioButton As System.Windows.Forms.RadioButton

End Class
