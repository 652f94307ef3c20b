<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComponentsDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._closeButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._chart = New KinChartControl
        Me._topPanel = New System.Windows.Forms.Panel
        Me._label = New System.Windows.Forms.Label
        Me._curveSelector = New Solrato.X100.Evaluation.Shared.ItemPreviousNext
        Me._buttonPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(5, 409)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(622, 32)
        Me._buttonPanel.TabIndex = 0
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(542, 8)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 24)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 8)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(5, 41)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(622, 368)
        Me._chart.TabIndex = 1
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._label)
        Me._topPanel.Controls.Add(Me._curveSelector)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(5, 5)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(622, 36)
        Me._topPanel.TabIndex = 2
        '
        '_label
        '
        Me._label.AutoSize = True
        Me._label.Location = New System.Drawing.Point(3, 10)
        Me._label.Name = "_label"
        Me._label.Size = New System.Drawing.Size(44, 13)
        Me._label.TabIndex = 1
        Me._label.Text = "Display:"
        '
        '_curveSelector
        '
        Me._curveSelector.Location = New System.Drawing.Point(53, 5)
        Me._curveSelector.Name = "_curveSelector"
        Me._curveSelector.Size = New System.Drawing.Size(294, 24)
        Me._curveSelector.TabIndex = 0
        '
        'ComponentsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(632, 446)
        Me.Controls.Add(Me._chart)
        Me.Controls.Add(Me._topPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ComponentsDialog"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.Text = "ComponentsDialog"
        Me._buttonPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me._topPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _chart As KinChartControl
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _curveSelector As Solrato.X100.Evaluation.Shared.ItemPreviousNext
    Friend WithEvents _label As System.Windows.Forms.Label
End Class
