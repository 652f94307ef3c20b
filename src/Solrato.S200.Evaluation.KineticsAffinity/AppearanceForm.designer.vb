<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppearanceForm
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
        Me._helpButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl()
        Me._messagePanel = New System.Windows.Forms.Panel()
        Me._messageLabel = New System.Windows.Forms.Label()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._messagePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(7, 381)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 4
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(361, 381)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 24)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(447, 381)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_grid
        '
        Me._grid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._grid.Location = New System.Drawing.Point(7, 6)
        Me._grid.Name = "_grid"
        Me._grid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeIntoCode
        Me._grid.Size = New System.Drawing.Size(520, 326)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 2
        Me._grid.Text = "GridControl1"
        Me._grid.UseRightToLeftCompatibleTextBox = True
        '
        '_messagePanel
        '
        Me._messagePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._messagePanel.BackColor = System.Drawing.SystemColors.Info
        Me._messagePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._messagePanel.Controls.Add(Me._messageLabel)
        Me._messagePanel.Location = New System.Drawing.Point(7, 338)
        Me._messagePanel.Name = "_messagePanel"
        Me._messagePanel.Padding = New System.Windows.Forms.Padding(4)
        Me._messagePanel.Size = New System.Drawing.Size(520, 28)
        Me._messagePanel.TabIndex = 3
        '
        '_messageLabel
        '
        Me._messageLabel.AutoSize = True
        Me._messageLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._messageLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._messageLabel.Location = New System.Drawing.Point(4, 4)
        Me._messageLabel.Name = "_messageLabel"
        Me._messageLabel.Size = New System.Drawing.Size(498, 15)
        Me._messageLabel.TabIndex = 0
        Me._messageLabel.Text = "Use this feature for presentation purposes. Settings will be lost when the curve " & _
            "set is changed."
        '
        'AppearanceForm
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(534, 412)
        Me.Controls.Add(Me._messagePanel)
        Me.Controls.Add(Me._grid)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._helpButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(550, 450)
        Me.Name = "AppearanceForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Curve Appearance"
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._messagePanel.ResumeLayout(False)
        Me._messagePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
    Private WithEvents _messagePanel As System.Windows.Forms.Panel
    Private WithEvents _messageLabel As System.Windows.Forms.Label
End Class
