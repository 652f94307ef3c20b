<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThumbnailStandard
    Inherits Solrato.S200.Evaluation.Shared.FlowLayoutSelectionItem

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
        Me.components = New System.ComponentModel.Container()
        Me._thumbNailPanel = New System.Windows.Forms.Panel()
        Me._toolStrip = New System.Windows.Forms.ToolStrip()
        Me._statusButton = New System.Windows.Forms.ToolStripButton()
        Me.exclamationToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me._sampleValueLabel = New System.Windows.Forms.Label()
        Me._ligandValueLabel = New System.Windows.Forms.Label()
        Me._sampleInfoLabel = New System.Windows.Forms.Label()
        Me._ligandInfoLabel = New System.Windows.Forms.Label()
        Me._kd2ValueLabel = New System.Windows.Forms.Label()
        Me._ka2ValueLabel = New System.Windows.Forms.Label()
        Me._kd2InfoLabel = New System.Windows.Forms.Label()
        Me._ka2InfoLabel = New System.Windows.Forms.Label()
        Me._chartPictureBox = New System.Windows.Forms.PictureBox()
        Me._kd1ValueLabel = New System.Windows.Forms.Label()
        Me._ka1ValueLabel = New System.Windows.Forms.Label()
        Me._modelLabel = New System.Windows.Forms.Label()
        Me._kd1InfoLabel = New System.Windows.Forms.Label()
        Me._ka1InfoLabel = New System.Windows.Forms.Label()
        Me._fitLabel = New System.Windows.Forms.Label()
        Me._statusMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExcludedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FlaggedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcceptedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._annotationButton = New System.Windows.Forms.ToolStripLabel()
        Me._thumbNailPanel.SuspendLayout()
        Me._toolStrip.SuspendLayout()
        CType(Me._chartPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._statusMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_thumbNailPanel
        '
        Me._thumbNailPanel.BackColor = System.Drawing.SystemColors.Control
        Me._thumbNailPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._thumbNailPanel.Controls.Add(Me._toolStrip)
        Me._thumbNailPanel.Controls.Add(Me._sampleValueLabel)
        Me._thumbNailPanel.Controls.Add(Me._ligandValueLabel)
        Me._thumbNailPanel.Controls.Add(Me._sampleInfoLabel)
        Me._thumbNailPanel.Controls.Add(Me._ligandInfoLabel)
        Me._thumbNailPanel.Controls.Add(Me._kd2ValueLabel)
        Me._thumbNailPanel.Controls.Add(Me._ka2ValueLabel)
        Me._thumbNailPanel.Controls.Add(Me._kd2InfoLabel)
        Me._thumbNailPanel.Controls.Add(Me._ka2InfoLabel)
        Me._thumbNailPanel.Controls.Add(Me._chartPictureBox)
        Me._thumbNailPanel.Controls.Add(Me._kd1ValueLabel)
        Me._thumbNailPanel.Controls.Add(Me._ka1ValueLabel)
        Me._thumbNailPanel.Controls.Add(Me._modelLabel)
        Me._thumbNailPanel.Controls.Add(Me._kd1InfoLabel)
        Me._thumbNailPanel.Controls.Add(Me._ka1InfoLabel)
        Me._thumbNailPanel.Controls.Add(Me._fitLabel)
        Me._thumbNailPanel.Location = New System.Drawing.Point(3, 3)
        Me._thumbNailPanel.Name = "_thumbNailPanel"
        Me._thumbNailPanel.Size = New System.Drawing.Size(293, 311)
        Me._thumbNailPanel.TabIndex = 0
        '
        '_toolStrip
        '
        Me._toolStrip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._toolStrip.BackColor = System.Drawing.SystemColors.Control
        Me._toolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._statusButton, Me.exclamationToolStripLabel, Me._annotationButton})
        Me._toolStrip.Location = New System.Drawing.Point(202, 284)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(89, 25)
        Me._toolStrip.TabIndex = 46
        Me._toolStrip.Text = "ToolStrip1"
        '
        '_statusButton
        '
        Me._statusButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._statusButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._statusButton.Image = Global.Solrato.S200.Evaluation.KineticsAffinity.My.Resources.Resources.AllAnnotations_Complete
        Me._statusButton.Name = "_statusButton"
        Me._statusButton.Size = New System.Drawing.Size(23, 22)
        '
        'exclamationToolStripLabel
        '
        Me.exclamationToolStripLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.exclamationToolStripLabel.Image = Global.Solrato.S200.Evaluation.KineticsAffinity.My.Resources.Resources.Yellow
        Me.exclamationToolStripLabel.Name = "exclamationToolStripLabel"
        Me.exclamationToolStripLabel.Size = New System.Drawing.Size(16, 22)
        '
        '_sampleValueLabel
        '
        Me._sampleValueLabel.AutoEllipsis = True
        Me._sampleValueLabel.BackColor = System.Drawing.SystemColors.Control
        Me._sampleValueLabel.Location = New System.Drawing.Point(207, 6)
        Me._sampleValueLabel.MinimumSize = New System.Drawing.Size(53, 2)
        Me._sampleValueLabel.Name = "_sampleValueLabel"
        Me._sampleValueLabel.Size = New System.Drawing.Size(79, 14)
        Me._sampleValueLabel.TabIndex = 45
        '
        '_ligandValueLabel
        '
        Me._ligandValueLabel.AutoEllipsis = True
        Me._ligandValueLabel.BackColor = System.Drawing.SystemColors.Control
        Me._ligandValueLabel.Location = New System.Drawing.Point(63, 6)
        Me._ligandValueLabel.MinimumSize = New System.Drawing.Size(10, 2)
        Me._ligandValueLabel.Name = "_ligandValueLabel"
        Me._ligandValueLabel.Size = New System.Drawing.Size(10, 14)
        Me._ligandValueLabel.TabIndex = 44
        '
        '_sampleInfoLabel
        '
        Me._sampleInfoLabel.AutoSize = True
        Me._sampleInfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me._sampleInfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sampleInfoLabel.Location = New System.Drawing.Point(149, 6)
        Me._sampleInfoLabel.Name = "_sampleInfoLabel"
        Me._sampleInfoLabel.Size = New System.Drawing.Size(52, 13)
        Me._sampleInfoLabel.TabIndex = 43
        Me._sampleInfoLabel.Text = "Sample:"
        '
        '_ligandInfoLabel
        '
        Me._ligandInfoLabel.AutoSize = True
        Me._ligandInfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me._ligandInfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ligandInfoLabel.Location = New System.Drawing.Point(12, 6)
        Me._ligandInfoLabel.Name = "_ligandInfoLabel"
        Me._ligandInfoLabel.Size = New System.Drawing.Size(49, 13)
        Me._ligandInfoLabel.TabIndex = 42
        Me._ligandInfoLabel.Text = "Ligand:"
        '
        '_kd2ValueLabel
        '
        Me._kd2ValueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._kd2ValueLabel.BackColor = System.Drawing.SystemColors.Control
        Me._kd2ValueLabel.Location = New System.Drawing.Point(228, 264)
        Me._kd2ValueLabel.MinimumSize = New System.Drawing.Size(53, 2)
        Me._kd2ValueLabel.Name = "_kd2ValueLabel"
        Me._kd2ValueLabel.Size = New System.Drawing.Size(60, 14)
        Me._kd2ValueLabel.TabIndex = 34
        '
        '_ka2ValueLabel
        '
        Me._ka2ValueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._ka2ValueLabel.BackColor = System.Drawing.SystemColors.Control
        Me._ka2ValueLabel.Location = New System.Drawing.Point(228, 245)
        Me._ka2ValueLabel.MinimumSize = New System.Drawing.Size(53, 2)
        Me._ka2ValueLabel.Name = "_ka2ValueLabel"
        Me._ka2ValueLabel.Size = New System.Drawing.Size(60, 14)
        Me._ka2ValueLabel.TabIndex = 33
        '
        '_kd2InfoLabel
        '
        Me._kd2InfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._kd2InfoLabel.AutoSize = True
        Me._kd2InfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me._kd2InfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._kd2InfoLabel.Location = New System.Drawing.Point(149, 264)
        Me._kd2InfoLabel.Name = "_kd2InfoLabel"
        Me._kd2InfoLabel.Size = New System.Drawing.Size(32, 13)
        Me._kd2InfoLabel.TabIndex = 32
        Me._kd2InfoLabel.Text = "kd2:"
        '
        '_ka2InfoLabel
        '
        Me._ka2InfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._ka2InfoLabel.AutoSize = True
        Me._ka2InfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me._ka2InfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ka2InfoLabel.Location = New System.Drawing.Point(149, 245)
        Me._ka2InfoLabel.Name = "_ka2InfoLabel"
        Me._ka2InfoLabel.Size = New System.Drawing.Size(32, 13)
        Me._ka2InfoLabel.TabIndex = 31
        Me._ka2InfoLabel.Text = "ka2:"
        '
        '_chartPictureBox
        '
        Me._chartPictureBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._chartPictureBox.Location = New System.Drawing.Point(3, 24)
        Me._chartPictureBox.Name = "_chartPictureBox"
        Me._chartPictureBox.Size = New System.Drawing.Size(285, 199)
        Me._chartPictureBox.TabIndex = 30
        Me._chartPictureBox.TabStop = False
        '
        '_kd1ValueLabel
        '
        Me._kd1ValueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._kd1ValueLabel.BackColor = System.Drawing.SystemColors.Control
        Me._kd1ValueLabel.Location = New System.Drawing.Point(88, 264)
        Me._kd1ValueLabel.MinimumSize = New System.Drawing.Size(53, 2)
        Me._kd1ValueLabel.Name = "_kd1ValueLabel"
        Me._kd1ValueLabel.Size = New System.Drawing.Size(60, 14)
        Me._kd1ValueLabel.TabIndex = 21
        '
        '_ka1ValueLabel
        '
        Me._ka1ValueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._ka1ValueLabel.BackColor = System.Drawing.SystemColors.Control
        Me._ka1ValueLabel.Location = New System.Drawing.Point(88, 245)
        Me._ka1ValueLabel.MinimumSize = New System.Drawing.Size(53, 2)
        Me._ka1ValueLabel.Name = "_ka1ValueLabel"
        Me._ka1ValueLabel.Size = New System.Drawing.Size(60, 14)
        Me._ka1ValueLabel.TabIndex = 20
        '
        '_modelLabel
        '
        Me._modelLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._modelLabel.BackColor = System.Drawing.SystemColors.Control
        Me._modelLabel.Location = New System.Drawing.Point(63, 226)
        Me._modelLabel.MinimumSize = New System.Drawing.Size(53, 0)
        Me._modelLabel.Name = "_modelLabel"
        Me._modelLabel.Size = New System.Drawing.Size(223, 19)
        Me._modelLabel.TabIndex = 19
        Me._modelLabel.UseMnemonic = False
        '
        '_kd1InfoLabel
        '
        Me._kd1InfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._kd1InfoLabel.AutoSize = True
        Me._kd1InfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me._kd1InfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._kd1InfoLabel.Location = New System.Drawing.Point(12, 264)
        Me._kd1InfoLabel.Name = "_kd1InfoLabel"
        Me._kd1InfoLabel.Size = New System.Drawing.Size(25, 13)
        Me._kd1InfoLabel.TabIndex = 18
        Me._kd1InfoLabel.Text = "kd:"
        '
        '_ka1InfoLabel
        '
        Me._ka1InfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._ka1InfoLabel.AutoSize = True
        Me._ka1InfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me._ka1InfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ka1InfoLabel.Location = New System.Drawing.Point(12, 245)
        Me._ka1InfoLabel.Name = "_ka1InfoLabel"
        Me._ka1InfoLabel.Size = New System.Drawing.Size(25, 13)
        Me._ka1InfoLabel.TabIndex = 17
        Me._ka1InfoLabel.Text = "ka:"
        '
        '_fitLabel
        '
        Me._fitLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._fitLabel.AutoSize = True
        Me._fitLabel.BackColor = System.Drawing.SystemColors.Control
        Me._fitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fitLabel.Location = New System.Drawing.Point(12, 226)
        Me._fitLabel.Name = "_fitLabel"
        Me._fitLabel.Size = New System.Drawing.Size(45, 13)
        Me._fitLabel.TabIndex = 16
        Me._fitLabel.Text = "Model:"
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
        Me.ExcludedToolStripMenuItem.Image = Global.Solrato.S200.Evaluation.KineticsAffinity.My.Resources.Resources.Disable
        Me.ExcludedToolStripMenuItem.Name = "ExcludedToolStripMenuItem"
        Me.ExcludedToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ExcludedToolStripMenuItem.Text = "d"
        Me.ExcludedToolStripMenuItem.ToolTipText = "Rejected"
        '
        'ClearedToolStripMenuItem
        '
        Me.ClearedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearedToolStripMenuItem.Image = Global.Solrato.S200.Evaluation.KineticsAffinity.My.Resources.Resources.NoFlag
        Me.ClearedToolStripMenuItem.Name = "ClearedToolStripMenuItem"
        Me.ClearedToolStripMenuItem.Size = New System.Drawing.Size(81, 22)
        Me.ClearedToolStripMenuItem.Text = "c"
        Me.ClearedToolStripMenuItem.ToolTipText = "Cleared"
        '
        'FlaggedToolStripMenuItem
        '
        Me.FlaggedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FlaggedToolStripMenuItem.Image = Global.Solrato.S200.Evaluation.KineticsAffinity.My.Resources.Resources.Flag
        Me.FlaggedToolStripMenuItem.Name = "FlaggedToolStripMenuItem"
        Me.FlaggedToolStripMenuItem.Size = New System.Drawing.Size(81, 22)
        Me.FlaggedToolStripMenuItem.Text = "b"
        Me.FlaggedToolStripMenuItem.ToolTipText = "Flagged"
        '
        'AcceptedToolStripMenuItem
        '
        Me.AcceptedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AcceptedToolStripMenuItem.Image = Global.Solrato.S200.Evaluation.KineticsAffinity.My.Resources.Resources.AllAnnotations_Complete
        Me.AcceptedToolStripMenuItem.Name = "AcceptedToolStripMenuItem"
        Me.AcceptedToolStripMenuItem.Size = New System.Drawing.Size(81, 22)
        Me.AcceptedToolStripMenuItem.Text = "a"
        Me.AcceptedToolStripMenuItem.ToolTipText = "Accepted"
        '
        '_annotationButton
        '
        Me._annotationButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._annotationButton.Image = Global.Solrato.S200.Evaluation.KineticsAffinity.My.Resources.Resources.noannotation
        Me._annotationButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._annotationButton.Name = "_annotationButton"
        Me._annotationButton.Size = New System.Drawing.Size(16, 22)
        '
        'ThumbnailStandard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._thumbNailPanel)
        Me.Name = "ThumbnailStandard"
        Me.Size = New System.Drawing.Size(299, 317)
        Me._thumbNailPanel.ResumeLayout(False)
        Me._thumbNailPanel.PerformLayout()
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        CType(Me._chartPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._statusMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _contextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents IncludeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcludeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _thumbNailPanel As System.Windows.Forms.Panel
    Protected WithEvents _kd1ValueLabel As System.Windows.Forms.Label
    Protected WithEvents _ka1ValueLabel As System.Windows.Forms.Label
    Protected WithEvents _modelLabel As System.Windows.Forms.Label
    Protected WithEvents _kd1InfoLabel As System.Windows.Forms.Label
    Protected WithEvents _ka1InfoLabel As System.Windows.Forms.Label
    Protected WithEvents _chartPictureBox As System.Windows.Forms.PictureBox
    Protected WithEvents _kd2ValueLabel As System.Windows.Forms.Label
    Protected WithEvents _ka2ValueLabel As System.Windows.Forms.Label
    Protected WithEvents _kd2InfoLabel As System.Windows.Forms.Label
    Protected WithEvents _ka2InfoLabel As System.Windows.Forms.Label
    Protected WithEvents _sampleValueLabel As System.Windows.Forms.Label
    Protected WithEvents _ligandValueLabel As System.Windows.Forms.Label
    Protected WithEvents _sampleInfoLabel As System.Windows.Forms.Label
    Protected WithEvents _ligandInfoLabel As System.Windows.Forms.Label
    Protected WithEvents _fitLabel As System.Windows.Forms.Label
    Friend WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ExcludedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlaggedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcceptedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _statusMenuStrip As System.Windows.Forms.ContextMenuStrip
    Private WithEvents _statusButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents exclamationToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _annotationButton As System.Windows.Forms.ToolStripLabel
End Class
