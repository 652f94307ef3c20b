<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlankSubtractionSettingsForm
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
        Me._blankNameComboBox = New System.Windows.Forms.ComboBox()
        Me._blankSubtractionModeComboBox = New System.Windows.Forms.ComboBox()
        Me._useBlankSubtractionCheckBox = New System.Windows.Forms.CheckBox()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._helpButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_blankNameComboBox
        '
        Me._blankNameComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._blankNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._blankNameComboBox.FormattingEnabled = True
        Me._blankNameComboBox.Location = New System.Drawing.Point(123, 68)
        Me._blankNameComboBox.Name = "_blankNameComboBox"
        Me._blankNameComboBox.Size = New System.Drawing.Size(217, 21)
        Me._blankNameComboBox.TabIndex = 4
        '
        '_blankSubtractionModeComboBox
        '
        Me._blankSubtractionModeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._blankSubtractionModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._blankSubtractionModeComboBox.FormattingEnabled = True
        Me._blankSubtractionModeComboBox.Location = New System.Drawing.Point(123, 95)
        Me._blankSubtractionModeComboBox.Name = "_blankSubtractionModeComboBox"
        Me._blankSubtractionModeComboBox.Size = New System.Drawing.Size(217, 21)
        Me._blankSubtractionModeComboBox.TabIndex = 6
        '
        '_useBlankSubtractionCheckBox
        '
        Me._useBlankSubtractionCheckBox.AutoSize = True
        Me._useBlankSubtractionCheckBox.Location = New System.Drawing.Point(21, 22)
        Me._useBlankSubtractionCheckBox.Name = "_useBlankSubtractionCheckBox"
        Me._useBlankSubtractionCheckBox.Size = New System.Drawing.Size(132, 17)
        Me._useBlankSubtractionCheckBox.TabIndex = 2
        Me._useBlankSubtractionCheckBox.Text = "Use Blank Subtraction"
        Me._useBlankSubtractionCheckBox.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(265, 134)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(184, 134)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "&OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Blank sample name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 98)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Subtraction settings "
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(21, 134)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 7
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        'BlankSubtractionSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 169)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._useBlankSubtractionCheckBox)
        Me.Controls.Add(Me._blankSubtractionModeComboBox)
        Me.Controls.Add(Me._blankNameComboBox)
        Me.Name = "BlankSubtractionSettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Blank Subtraction Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _blankNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _blankSubtractionModeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _useBlankSubtractionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents _helpButton As System.Windows.Forms.Button
End Class
