<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ThumbnailViewUserControl
    Inherits S200.Evaluation.Shared.FlowLayoutSelectionItem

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
    Private components As Global.System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ThumbnailViewUserControl))
        Me._summaryFlowLayoutPanel = New Solrato.S200.Evaluation.Shared.FlowLayoutSelectionPanel()
        Me._contextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OrderByToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCurvesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAllGraphsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._displaySettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyGraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyAllGraphsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyThumbnailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyAllThumbnailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExcludeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreExcludedThumbnailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FlagSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcceptSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearStatusOfSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separator3 = New System.Windows.Forms.ToolStripSeparator()
        Me._contextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_summaryFlowLayoutPanel
        '
        Me._summaryFlowLayoutPanel.AllowEmptySelection = False
        Me._summaryFlowLayoutPanel.AutoScroll = True
        Me._summaryFlowLayoutPanel.BackColor = System.Drawing.SystemColors.Control
        Me._summaryFlowLayoutPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._summaryFlowLayoutPanel.CurrentIndex = -1
        Me._summaryFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._summaryFlowLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._summaryFlowLayoutPanel.Name = "_summaryFlowLayoutPanel"
        Me._summaryFlowLayoutPanel.SelectedIndexes = CType(resources.GetObject("_summaryFlowLayoutPanel.SelectedIndexes"), System.Collections.ObjectModel.ReadOnlyCollection(Of Integer))
        Me._summaryFlowLayoutPanel.Size = New System.Drawing.Size(380, 431)
        Me._summaryFlowLayoutPanel.TabIndex = 1
        Me._summaryFlowLayoutPanel.TabStop = True
        '
        '_contextMenuStrip
        '
        Me._contextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OrderByToolStripMenuItem, Me._separator1, Me._displaySettingsMenuItem, Me.ViewDetailsToolStripMenuItem, Me.ExportCurvesToolStripMenuItem, Me.ExportAllGraphsToolStripMenuItem, Me.CopyToolStripMenuItem, Me._separator2, Me.RestoreExcludedThumbnailsToolStripMenuItem, Me.ExcludeToolStripMenuItem, Me.FlagSelectionToolStripMenuItem, Me.AcceptSelectionToolStripMenuItem, Me.ClearStatusOfSelectionToolStripMenuItem, Me._separator3})
        Me._contextMenuStrip.Name = "_contextMenuStrip"
        Me._contextMenuStrip.Size = New System.Drawing.Size(231, 286)
        '
        'OrderByToolStripMenuItem
        '
        Me.OrderByToolStripMenuItem.Name = "OrderByToolStripMenuItem"
        Me.OrderByToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.OrderByToolStripMenuItem.Text = "Arrange By"
        '
        '_separator1
        '
        Me._separator1.Name = "_separator1"
        Me._separator1.Size = New System.Drawing.Size(227, 6)
        '
        'ViewDetailsToolStripMenuItem
        '
        Me.ViewDetailsToolStripMenuItem.Name = "ViewDetailsToolStripMenuItem"
        Me.ViewDetailsToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.ViewDetailsToolStripMenuItem.Text = "Evaluation Details..."
        '
        'ExportCurvesToolStripMenuItem
        '
        Me.ExportCurvesToolStripMenuItem.Name = "ExportCurvesToolStripMenuItem"
        Me.ExportCurvesToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.ExportCurvesToolStripMenuItem.Text = "Export Curves..."
        '
        'ExportAllGraphsToolStripMenuItem
        '
        Me.ExportAllGraphsToolStripMenuItem.Name = "ExportAllGraphsToolStripMenuItem"
        Me.ExportAllGraphsToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.ExportAllGraphsToolStripMenuItem.Text = "Export All Graphs And Table..."
        '
        '_displaySettingsMenuItem
        '
        Me._displaySettingsMenuItem.Name = "_displaySettingsMenuItem"
        Me._displaySettingsMenuItem.Size = New System.Drawing.Size(230, 22)
        Me._displaySettingsMenuItem.Text = "Display Settings..."
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyGraphToolStripMenuItem, Me.CopyAllGraphsToolStripMenuItem, Me.CopyThumbnailToolStripMenuItem, Me.CopyAllThumbnailsToolStripMenuItem})
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'CopyGraphToolStripMenuItem
        '
        Me.CopyGraphToolStripMenuItem.Name = "CopyGraphToolStripMenuItem"
        Me.CopyGraphToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CopyGraphToolStripMenuItem.Text = "Copy Graph"
        '
        'CopyAllGraphsToolStripMenuItem
        '
        Me.CopyAllGraphsToolStripMenuItem.Name = "CopyAllGraphsToolStripMenuItem"
        Me.CopyAllGraphsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CopyAllGraphsToolStripMenuItem.Text = "Copy All Graphs"
        '
        'CopyThumbnailToolStripMenuItem
        '
        Me.CopyThumbnailToolStripMenuItem.Name = "CopyThumbnailToolStripMenuItem"
        Me.CopyThumbnailToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CopyThumbnailToolStripMenuItem.Text = "Copy Thumbnail"
        '
        'CopyAllThumbnailsToolStripMenuItem
        '
        Me.CopyAllThumbnailsToolStripMenuItem.Name = "CopyAllThumbnailsToolStripMenuItem"
        Me.CopyAllThumbnailsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CopyAllThumbnailsToolStripMenuItem.Text = "Copy All Thumbnails"
        '
        '_separator2
        '
        Me._separator2.Name = "_separator2"
        Me._separator2.Size = New System.Drawing.Size(227, 6)
        '
        'ExcludeToolStripMenuItem
        '
        Me.ExcludeToolStripMenuItem.Image = My.Resources.Resources.Disable
        Me.ExcludeToolStripMenuItem.Name = "ExcludeToolStripMenuItem"
        Me.ExcludeToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.ExcludeToolStripMenuItem.Text = "Set Selection To Rejected"
        '
        'RestoreExcludedThumbnailsToolStripMenuItem
        '
        Me.RestoreExcludedThumbnailsToolStripMenuItem.Name = "RestoreExcludedThumbnailsToolStripMenuItem"
        Me.RestoreExcludedThumbnailsToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.RestoreExcludedThumbnailsToolStripMenuItem.Text = "Restore Hidden Thumbnails"
        '
        'FlagSelectionToolStripMenuItem
        '
        Me.FlagSelectionToolStripMenuItem.Image = My.Resources.Resources.Flag
        Me.FlagSelectionToolStripMenuItem.Name = "FlagSelectionToolStripMenuItem"
        Me.FlagSelectionToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.FlagSelectionToolStripMenuItem.Text = "Set Selection To Flagged"
        '
        'AcceptSelectionToolStripMenuItem
        '
        Me.AcceptSelectionToolStripMenuItem.Image = My.Resources.Resources.AllAnnotations_Complete
        Me.AcceptSelectionToolStripMenuItem.Name = "AcceptSelectionToolStripMenuItem"
        Me.AcceptSelectionToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.AcceptSelectionToolStripMenuItem.Text = "Set Selection To Accepted"
        '
        'ClearStatusOfSelectionToolStripMenuItem
        '
        Me.ClearStatusOfSelectionToolStripMenuItem.Image = My.Resources.Resources.NoFlag
        Me.ClearStatusOfSelectionToolStripMenuItem.Name = "ClearStatusOfSelectionToolStripMenuItem"
        Me.ClearStatusOfSelectionToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.ClearStatusOfSelectionToolStripMenuItem.Text = "Clear Status For Selection"
        '
        '_separator3
        '
        Me._separator3.Name = "_separator3"
        Me._separator3.Size = New System.Drawing.Size(227, 6)
        '
        'ThumbnailViewUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._summaryFlowLayoutPanel)
        Me.Name = "ThumbnailViewUserControl"
        Me.Size = New System.Drawing.Size(380, 431)
        Me._contextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RestoreExcludedThumbnailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OrderByToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcludeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportCurvesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyAllGraphsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyThumbnailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyAllThumbnailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _summaryFlowLayoutPanel As S200.Evaluation.Shared.FlowLayoutSelectionPanel
    Protected WithEvents _contextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Protected WithEvents ViewDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _displaySettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportAllGraphsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlagSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcceptSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearStatusOfSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _separator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _separator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _separator3 As System.Windows.Forms.ToolStripSeparator

End Class
