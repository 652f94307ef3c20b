Partial Class PrintEvaluationMethodDialog
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents _buttonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _selectPrinterControl As Solrato.S200.Evaluation.Shared.SelectPrinterControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._selectPrinterControl = New Solrato.S200.Evaluation.Shared.SelectPrinterControl
        Me._buttonsPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._buttonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_selectPrinterControl
        '
        Me._selectPrinterControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._selectPrinterControl.Location = New System.Drawing.Point(5, 5)
        Me._selectPrinterControl.Name = "_selectPrinterControl"
        Me._selectPrinterControl.Size = New System.Drawing.Size(438, 127)
        Me._selectPrinterControl.TabIndex = 0
        '
        '_buttonsPanel
        '
        Me._buttonsPanel.Controls.Add(Me._cancelButton)
        Me._buttonsPanel.Controls.Add(Me._okButton)
        Me._buttonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonsPanel.Location = New System.Drawing.Point(5, 132)
        Me._buttonsPanel.Name = "_buttonsPanel"
        Me._buttonsPanel.Size = New System.Drawing.Size(438, 29)
        Me._buttonsPanel.TabIndex = 4
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(358, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(273, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 24)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "OK"
        '
        'PrintEvaluationMethodDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(448, 166)
        Me.Controls.Add(Me._selectPrinterControl)
        Me.Controls.Add(Me._buttonsPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintEvaluationMethodDialog"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.Text = "Print Evaluation Method"
        Me._buttonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
