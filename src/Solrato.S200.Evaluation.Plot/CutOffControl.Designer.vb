<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CutOffControl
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
        Me._responseLabel = New System.Windows.Forms.Label
        Me._levelLabel = New System.Windows.Forms.Label
        Me._editCutOffButton = New System.Windows.Forms.Button
        Me._curveRadioButton = New System.Windows.Forms.RadioButton
        Me._leftPanel = New System.Windows.Forms.Panel
        Me._rightPanel = New System.Windows.Forms.Panel
        Me._leftPanel.SuspendLayout()
        Me._rightPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_responseLabel
        '
        Me._responseLabel.AutoSize = True
        Me._responseLabel.Location = New System.Drawing.Point(2, 5)
        Me._responseLabel.Name = "_responseLabel"
        Me._responseLabel.Size = New System.Drawing.Size(84, 13)
        Me._responseLabel.TabIndex = 1
        Me._responseLabel.Text = "Cut-off response"
        '
        '_levelLabel
        '
        Me._levelLabel.AutoSize = True
        Me._levelLabel.Location = New System.Drawing.Point(84, 5)
        Me._levelLabel.Name = "_levelLabel"
        Me._levelLabel.Size = New System.Drawing.Size(52, 13)
        Me._levelLabel.TabIndex = 2
        Me._levelLabel.Text = "XXXXX.X"
        '
        '_editCutOffButton
        '
        Me._editCutOffButton.Enabled = False
        Me._editCutOffButton.Location = New System.Drawing.Point(142, 0)
        Me._editCutOffButton.Name = "_editCutOffButton"
        Me._editCutOffButton.Size = New System.Drawing.Size(109, 23)
        Me._editCutOffButton.TabIndex = 3
        Me._editCutOffButton.Text = "Edit Settings..."
        Me._editCutOffButton.UseVisualStyleBackColor = True
        '
        '_curveRadioButton
        '
        Me._curveRadioButton.AutoSize = True
        Me._curveRadioButton.Location = New System.Drawing.Point(3, 3)
        Me._curveRadioButton.Name = "_curveRadioButton"
        Me._curveRadioButton.Size = New System.Drawing.Size(81, 17)
        Me._curveRadioButton.TabIndex = 4
        Me._curveRadioButton.TabStop = True
        Me._curveRadioButton.Text = "Fc=X-X corr"
        Me._curveRadioButton.UseVisualStyleBackColor = True
        '
        '_leftPanel
        '
        Me._leftPanel.Controls.Add(Me._curveRadioButton)
        Me._leftPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._leftPanel.Location = New System.Drawing.Point(0, 0)
        Me._leftPanel.Name = "_leftPanel"
        Me._leftPanel.Size = New System.Drawing.Size(90, 23)
        Me._leftPanel.TabIndex = 5
        '
        '_rightPanel
        '
        Me._rightPanel.Controls.Add(Me._responseLabel)
        Me._rightPanel.Controls.Add(Me._levelLabel)
        Me._rightPanel.Controls.Add(Me._editCutOffButton)
        Me._rightPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._rightPanel.Location = New System.Drawing.Point(90, 0)
        Me._rightPanel.Name = "_rightPanel"
        Me._rightPanel.Size = New System.Drawing.Size(254, 23)
        Me._rightPanel.TabIndex = 6
        '
        'CutOffControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._rightPanel)
        Me.Controls.Add(Me._leftPanel)
        Me.Name = "CutOffControl"
        Me.Size = New System.Drawing.Size(344, 23)
        Me._leftPanel.ResumeLayout(False)
        Me._leftPanel.PerformLayout()
        Me._rightPanel.ResumeLayout(False)
        Me._rightPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _responseLabel As System.Windows.Forms.Label
    Private WithEvents _levelLabel As System.Windows.Forms.Label
    Private WithEvents _editCutOffButton As System.Windows.Forms.Button
    Private WithEvents _curveRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _leftPanel As System.Windows.Forms.Panel
    Private WithEvents _rightPanel As System.Windows.Forms.Panel

End Class
