<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThumbnailScreeningControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ThumbnailScreeningControl))
        Me._toolStrip = New System.Windows.Forms.ToolStrip
        Me._viewButton = New System.Windows.Forms.ToolStripDropDownButton
        Me._smallThumbnailsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._standardThumbnailsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._extendedThumbnailsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me._reportPointsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._sensorgramsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me._displaySettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._arrangeByButton = New System.Windows.Forms.ToolStripDropDownButton
        Me._backgroundPanel = New System.Windows.Forms.Panel()
        Me._thumbnailView = New ThumbnailViewUserControl()
        Me._toolStrip.SuspendLayout()
        Me._backgroundPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_toolStrip
        '
        Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._viewButton, Me._arrangeByButton})
        Me._toolStrip.Location = New System.Drawing.Point(0, 0)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(619, 25)
        Me._toolStrip.TabIndex = 2
        Me._toolStrip.Text = "ToolStrip1"
        '
        '_viewButton
        '
        Me._viewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._viewButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._smallThumbnailsMenuItem, Me._standardThumbnailsMenuItem, Me._extendedThumbnailsMenuItem, Me.ToolStripSeparator2, Me._reportPointsMenuItem, Me._sensorgramsMenuItem, Me.ToolStripSeparator1, Me._displaySettingsMenuItem})
        Me._viewButton.Image = CType(resources.GetObject("_viewButton.Image"), System.Drawing.Image)
        Me._viewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._viewButton.Name = "_viewButton"
        Me._viewButton.Size = New System.Drawing.Size(45, 22)
        Me._viewButton.Text = "&View"
        '
        '_smallThumbnailsMenuItem
        '
        Me._smallThumbnailsMenuItem.Name = "_smallThumbnailsMenuItem"
        Me._smallThumbnailsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._smallThumbnailsMenuItem.Text = "S&mall Thumbnails"
        '
        '_standardThumbnailsMenuItem
        '
        Me._standardThumbnailsMenuItem.Name = "_standardThumbnailsMenuItem"
        Me._standardThumbnailsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._standardThumbnailsMenuItem.Text = "S&tandard Thumbnails"
        '
        '_extendedThumbnailsMenuItem
        '
        Me._extendedThumbnailsMenuItem.Name = "_extendedThumbnailsMenuItem"
        Me._extendedThumbnailsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._extendedThumbnailsMenuItem.Text = "E&xtended Thumbnails"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(185, 6)
        '
        '_reportPointsMenuItem
        '
        Me._reportPointsMenuItem.Name = "_reportPointsMenuItem"
        Me._reportPointsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._reportPointsMenuItem.Text = "&Resp vs Conc"
        '
        '_sensorgramsMenuItem
        '
        Me._sensorgramsMenuItem.Name = "_sensorgramsMenuItem"
        Me._sensorgramsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._sensorgramsMenuItem.Text = "&Sensorgrams"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(185, 6)
        '
        '_displaySettingsMenuItem
        '
        Me._displaySettingsMenuItem.Name = "_displaySettingsMenuItem"
        Me._displaySettingsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._displaySettingsMenuItem.Text = "&Display Settings..."
        '
        '_arrangeByButton
        '
        Me._arrangeByButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._arrangeByButton.Image = CType(resources.GetObject("_arrangeByButton.Image"), System.Drawing.Image)
        Me._arrangeByButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._arrangeByButton.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me._arrangeByButton.Name = "_arrangeByButton"
        Me._arrangeByButton.Size = New System.Drawing.Size(78, 22)
        Me._arrangeByButton.Text = "&Arrange By"
        '
        '_backgroundPanel
        '
        Me._backgroundPanel.Controls.Add(Me._thumbnailView)
        Me._backgroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._backgroundPanel.Location = New System.Drawing.Point(0, 25)
        Me._backgroundPanel.Name = "_backgroundPanel"
        Me._backgroundPanel.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me._backgroundPanel.Size = New System.Drawing.Size(619, 713)
        Me._backgroundPanel.TabIndex = 4
        '
        '_thumbnailView
        '
        Me._thumbnailView.Columns = Nothing
        Me._thumbnailView.CurrentFit = Nothing
        Me._thumbnailView.CurrentViewType = Util.ViewType.ThumbStandard
        Me._thumbnailView.DisplayStatusDefault = StatusDisplayMode.Enabled
        Me._thumbnailView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._thumbnailView.KinData = Nothing
        Me._thumbnailView.Location = New System.Drawing.Point(0, 2)
        Me._thumbnailView.Name = "_thumbnailView"
        Me._thumbnailView.SelectedFits = New Solrato.S200.Evaluation.KineticsAffinity.ModelFit(-1) {}
        Me._thumbnailView.SelectionMode = ThumbnailSelectionMode.MouseOver
        Me._thumbnailView.Settings = Nothing
        Me._thumbnailView.Size = New System.Drawing.Size(619, 711)
        Me._thumbnailView.TabIndex = 3
        '
        'ThumbnailScreeningControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._backgroundPanel)
        Me.Controls.Add(Me._toolStrip)
        Me.Name = "ThumbnailScreeningControl"
        Me.Size = New System.Drawing.Size(619, 738)
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me._backgroundPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _viewButton As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents _reportPointsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _sensorgramsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _thumbnailView As ThumbnailViewUserControl
    Private WithEvents _displaySettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _smallThumbnailsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _standardThumbnailsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _extendedThumbnailsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _backgroundPanel As System.Windows.Forms.Panel
    Private WithEvents _arrangeByButton As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents _toolStrip As System.Windows.Forms.ToolStrip
End Class
