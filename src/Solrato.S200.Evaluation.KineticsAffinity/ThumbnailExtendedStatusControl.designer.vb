<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThumbnailExtendedStatusControl
     Inherits ThumbnailExtended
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
        Me.components = New System.ComponentModel.Container
        Me._toolStrip = New System.Windows.Forms.ToolStrip
        Me._statusButton = New System.Windows.Forms.ToolStripButton
        Me.exclamationToolStripLabel = New System.Windows.Forms.ToolStripLabel
        Me._statusMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExcludedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FlaggedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcceptedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._annotationButton = New System.Windows.Forms.ToolStripLabel
        Me._toolStrip.SuspendLayout()
        Me._statusMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_toolStrip
        '
        Me._toolStrip.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me._toolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._statusButton, Me.exclamationToolStripLabel, Me._annotationButton})
        Me._toolStrip.Location = New System.Drawing.Point(207, 331)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(89, 25)
        Me._toolStrip.TabIndex = 47
        Me._toolStrip.Text = "ToolStrip1"
        '
        '_statusButton
        '
        Me._statusButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._statusButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._statusButton.Image = My.Resources.Resources.AllAnnotations_Complete
        Me._statusButton.Name = "_statusButton"
        Me._statusButton.Size = New System.Drawing.Size(23, 22)
        '
        'exclamationToolStripLabel
        '
        Me.exclamationToolStripLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.exclamationToolStripLabel.Image = My.Resources.Resources.Yellow
        Me.exclamationToolStripLabel.Name = "exclamationToolStripLabel"
        Me.exclamationToolStripLabel.Size = New System.Drawing.Size(16, 22)
        '
        '_statusMenuStrip
        '
        Me._statusMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExcludedToolStripMenuItem, Me.ClearedToolStripMenuItem, Me.FlaggedToolStripMenuItem, Me.AcceptedToolStripMenuItem})
        Me._statusMenuStrip.Name = "_statusMenuStrip"
        Me._statusMenuStrip.Size = New System.Drawing.Size(82, 92)
        '
        'ExcludedToolStripMenuItem
        '
        Me.ExcludedToolStripMenuItem.AutoSize = False
        Me.ExcludedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExcludedToolStripMenuItem.Image = My.Resources.Resources.Disable
        Me.ExcludedToolStripMenuItem.Name = "ExcludedToolStripMenuItem"
        Me.ExcludedToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ExcludedToolStripMenuItem.Text = "d"
        Me.ExcludedToolStripMenuItem.ToolTipText = "Rejected"
        '
        'ClearedToolStripMenuItem
        '
        Me.ClearedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearedToolStripMenuItem.Image = My.Resources.Resources.NoFlag
        Me.ClearedToolStripMenuItem.Name = "ClearedToolStripMenuItem"
        Me.ClearedToolStripMenuItem.Size = New System.Drawing.Size(81, 22)
        Me.ClearedToolStripMenuItem.Text = "c"
        Me.ClearedToolStripMenuItem.ToolTipText = "Cleared"
        '
        'FlaggedToolStripMenuItem
        '
        Me.FlaggedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FlaggedToolStripMenuItem.Image = My.Resources.Resources.Flag
        Me.FlaggedToolStripMenuItem.Name = "FlaggedToolStripMenuItem"
        Me.FlaggedToolStripMenuItem.Size = New System.Drawing.Size(81, 22)
        Me.FlaggedToolStripMenuItem.Text = "b"
        Me.FlaggedToolStripMenuItem.ToolTipText = "Flagged"
        '
        'AcceptedToolStripMenuItem
        '
        Me.AcceptedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AcceptedToolStripMenuItem.Image = My.Resources.Resources.AllAnnotations_Complete
        Me.AcceptedToolStripMenuItem.Name = "AcceptedToolStripMenuItem"
        Me.AcceptedToolStripMenuItem.Size = New System.Drawing.Size(81, 22)
        Me.AcceptedToolStripMenuItem.Text = "a"
        Me.AcceptedToolStripMenuItem.ToolTipText = "Accepted"
        '
        '_annotationButton
        '
        Me._annotationButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._annotationButton.Image = My.Resources.Resources.noannotation
        Me._annotationButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._annotationButton.Name = "_annotationButton"
        Me._annotationButton.Size = New System.Drawing.Size(16, 22)
        '
        'ThumbnailExtendedStatusControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._toolStrip)
        Me.Name = "ThumbnailExtendedStatusControl"
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me._statusMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents _statusButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _statusMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExcludedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlaggedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcceptedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents exclamationToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _annotationButton As System.Windows.Forms.ToolStripLabel
End Class
