<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyToControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me._applyToGroupBox = New System.Windows.Forms.GroupBox
        Me._panel = New System.Windows.Forms.Panel
        Me._flaggedCB = New System.Windows.Forms.CheckBox
        Me._label = New System.Windows.Forms.Label
        Me._clearedCB = New System.Windows.Forms.CheckBox
        Me._selectedCB = New System.Windows.Forms.CheckBox
        Me._customLabel = New System.Windows.Forms.Label
        Me._applyToGroupBox.SuspendLayout()
        Me._panel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_applyToGroupBox
        '
        Me._applyToGroupBox.Controls.Add(Me._customLabel)
        Me._applyToGroupBox.Controls.Add(Me._panel)
        Me._applyToGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._applyToGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._applyToGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._applyToGroupBox.Name = "_applyToGroupBox"
        Me._applyToGroupBox.Size = New System.Drawing.Size(282, 132)
        Me._applyToGroupBox.TabIndex = 0
        Me._applyToGroupBox.TabStop = False
        Me._applyToGroupBox.Text = "&Apply To"
        '
        '_panel
        '
        Me._panel.Controls.Add(Me._flaggedCB)
        Me._panel.Controls.Add(Me._label)
        Me._panel.Controls.Add(Me._clearedCB)
        Me._panel.Controls.Add(Me._selectedCB)
        Me._panel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._panel.Location = New System.Drawing.Point(17, 19)
        Me._panel.Name = "_panel"
        Me._panel.Size = New System.Drawing.Size(253, 76)
        Me._panel.TabIndex = 4
        '
        '_flaggedCB
        '
        Me._flaggedCB.AutoSize = True
        Me._flaggedCB.Location = New System.Drawing.Point(138, 30)
        Me._flaggedCB.Name = "_flaggedCB"
        Me._flaggedCB.Size = New System.Drawing.Size(64, 17)
        Me._flaggedCB.TabIndex = 2
        Me._flaggedCB.Text = "&Flagged"
        Me._flaggedCB.UseVisualStyleBackColor = True
        '
        '_label
        '
        Me._label.AutoSize = True
        Me._label.Location = New System.Drawing.Point(4, 58)
        Me._label.Name = "_label"
        Me._label.Size = New System.Drawing.Size(246, 13)
        Me._label.TabIndex = 3
        Me._label.Text = "Action will not apply to accepted or rejected series."
        '
        '_clearedCB
        '
        Me._clearedCB.AutoSize = True
        Me._clearedCB.Location = New System.Drawing.Point(138, 5)
        Me._clearedCB.Name = "_clearedCB"
        Me._clearedCB.Size = New System.Drawing.Size(62, 17)
        Me._clearedCB.TabIndex = 1
        Me._clearedCB.Text = "&Cleared"
        Me._clearedCB.UseVisualStyleBackColor = True
        '
        '_selectedCB
        '
        Me._selectedCB.AutoSize = True
        Me._selectedCB.Location = New System.Drawing.Point(38, 5)
        Me._selectedCB.Name = "_selectedCB"
        Me._selectedCB.Size = New System.Drawing.Size(68, 17)
        Me._selectedCB.TabIndex = 0
        Me._selectedCB.Text = "&Selected"
        Me._selectedCB.UseVisualStyleBackColor = True
        '
        '_customLabel
        '
        Me._customLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._customLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._customLabel.Location = New System.Drawing.Point(6, 94)
        Me._customLabel.Name = "_customLabel"
        Me._customLabel.Size = New System.Drawing.Size(270, 30)
        Me._customLabel.TabIndex = 4
        Me._customLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._customLabel.UseMnemonic = False
        '
        'ApplyToControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._applyToGroupBox)
        Me.Name = "ApplyToControl"
        Me.Size = New System.Drawing.Size(282, 132)
        Me._applyToGroupBox.ResumeLayout(False)
        Me._panel.ResumeLayout(False)
        Me._panel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _selectedCB As System.Windows.Forms.CheckBox
    Friend WithEvents _flaggedCB As System.Windows.Forms.CheckBox
    Friend WithEvents _clearedCB As System.Windows.Forms.CheckBox
    Private WithEvents _label As System.Windows.Forms.Label
    Private WithEvents _applyToGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _panel As System.Windows.Forms.Panel
    Private WithEvents _customLabel As System.Windows.Forms.Label

End Class
