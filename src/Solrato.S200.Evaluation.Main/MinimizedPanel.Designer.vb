<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MinimizedPanel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MinimizedPanel))
        Me._toolStrip = New Solrato.S200.Evaluation.Main.ExtendedToolStrip()
        Me._saveButton = New System.Windows.Forms.ToolStripButton()
        Me._printButton = New System.Windows.Forms.ToolStripButton()
        Me._expandButton = New System.Windows.Forms.ToolStripButton()
        Me._navigationPanelLabel = New System.Windows.Forms.ToolStripLabel()
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_toolStrip
        '
        Me._toolStrip.AutoSize = False
        Me._toolStrip.Dock = System.Windows.Forms.DockStyle.Left
        Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._saveButton, Me._printButton, Me._expandButton, Me._navigationPanelLabel})
        Me._toolStrip.Location = New System.Drawing.Point(0, 0)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me._toolStrip.Size = New System.Drawing.Size(37, 475)
        Me._toolStrip.TabIndex = 0
        Me._toolStrip.Text = "ToolStrip1"
        Me._toolStrip.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        '_saveButton
        '
        Me._saveButton.AutoSize = False
        Me._saveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._saveButton.Image = CType(resources.GetObject("_saveButton.Image"), System.Drawing.Image)
        Me._saveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveButton.Margin = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me._saveButton.Name = "_saveButton"
        Me._saveButton.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me._saveButton.Size = New System.Drawing.Size(25, 22)
        Me._saveButton.Tag = "SaveButton"
        Me._saveButton.ToolTipText = "Save"
        '
        '_printButton
        '
        Me._printButton.AutoSize = False
        Me._printButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._printButton.Image = CType(resources.GetObject("_printButton.Image"), System.Drawing.Image)
        Me._printButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._printButton.Margin = New System.Windows.Forms.Padding(0, 4, 0, 2)
        Me._printButton.Name = "_printButton"
        Me._printButton.Size = New System.Drawing.Size(25, 22)
        Me._printButton.Tag = "PrintButton"
        Me._printButton.ToolTipText = "Print"
        '
        '_expandButton
        '
        Me._expandButton.AutoSize = False
        Me._expandButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._expandButton.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._expandButton.Image = CType(resources.GetObject("_expandButton.Image"), System.Drawing.Image)
        Me._expandButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._expandButton.Margin = New System.Windows.Forms.Padding(0, 10, 0, 2)
        Me._expandButton.Name = "_expandButton"
        Me._expandButton.Size = New System.Drawing.Size(24, 24)
        Me._expandButton.Text = ">"
        Me._expandButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._expandButton.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me._expandButton.ToolTipText = "Expand the Navigation Panel"
        '
        '_navigationPanelLabel
        '
        Me._navigationPanelLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._navigationPanelLabel.Name = "_navigationPanelLabel"
        Me._navigationPanelLabel.Size = New System.Drawing.Size(35, 127)
        Me._navigationPanelLabel.Text = "Navigation Panel"
        '
        'MinimizedPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._toolStrip)
        Me.Name = "MinimizedPanel"
        Me.Size = New System.Drawing.Size(37, 475)
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _navigationPanelLabel As System.Windows.Forms.ToolStripLabel
    Private WithEvents _toolStrip As Solrato.S200.Evaluation.Main.ExtendedToolStrip
    Private WithEvents _expandButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _saveButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _printButton As System.Windows.Forms.ToolStripButton

End Class
