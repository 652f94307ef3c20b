<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HeaderControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HeaderControl))
        Me._separatorPanel = New System.Windows.Forms.Panel
        Me._toolStrip = New System.Windows.Forms.ToolStrip
        Me._expandButton = New System.Windows.Forms.ToolStripButton
        Me._label = New System.Windows.Forms.ToolStripLabel
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_separatorPanel
        '
        Me._separatorPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._separatorPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me._separatorPanel.Location = New System.Drawing.Point(0, 3)
        Me._separatorPanel.Name = "_separatorPanel"
        Me._separatorPanel.Size = New System.Drawing.Size(468, 2)
        Me._separatorPanel.TabIndex = 2
        '
        '_toolStrip
        '
        Me._toolStrip.AutoSize = False
        Me._toolStrip.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._expandButton, Me._label})
        Me._toolStrip.Location = New System.Drawing.Point(0, 6)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(468, 24)
        Me._toolStrip.TabIndex = 3
        Me._toolStrip.Text = "ToolStrip1"
        '
        '_expandButton
        '
        Me._expandButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._expandButton.AutoSize = False
        Me._expandButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._expandButton.Image = CType(resources.GetObject("_expandButton.Image"), System.Drawing.Image)
        Me._expandButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._expandButton.Name = "_expandButton"
        Me._expandButton.Size = New System.Drawing.Size(30, 21)
        Me._expandButton.Text = "Expand"
        '
        '_label
        '
        Me._label.Name = "_label"
        Me._label.Size = New System.Drawing.Size(35, 21)
        Me._label.Text = "Label"
        '
        'HeaderControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me._toolStrip)
        Me.Controls.Add(Me._separatorPanel)
        Me.Name = "HeaderControl"
        Me.Size = New System.Drawing.Size(468, 30)
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _separatorPanel As System.Windows.Forms.Panel
    Private WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents _expandButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _label As System.Windows.Forms.ToolStripLabel

End Class
