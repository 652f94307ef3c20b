<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MasterControl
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MasterControl))
    Me._tabControl = New System.Windows.Forms.TabControl()
    Me._thumbnailsTabPage = New System.Windows.Forms.TabPage()
    Me._thumbnailScreening = New ThumbnailScreeningControl()
    Me._rankingTabPage = New System.Windows.Forms.TabPage()
    Me._rankingScreening = New RankingScreeningControl()
    Me._toolStrip = New System.Windows.Forms.ToolStrip()
    Me._fitButton = New System.Windows.Forms.ToolStripButton()
    Me._settingsToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
    Me._fitSettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me._reportPointSettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me._toolsDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
    Me._rangesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me._annotationsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me._hideRejectedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me._clearFlagsButton = New System.Windows.Forms.ToolStripButton()
    Me._backgroundPanel = New System.Windows.Forms.Panel()
    Me._topPanel = New System.Windows.Forms.Panel()
    Me._linePanel = New System.Windows.Forms.Panel()
    Me._folderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
    Me._customizeExportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me._tabControl.SuspendLayout()
    Me._thumbnailsTabPage.SuspendLayout()
    Me._rankingTabPage.SuspendLayout()
    Me._toolStrip.SuspendLayout()
    Me._backgroundPanel.SuspendLayout()
    Me._topPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    '_tabControl
    '
    Me._tabControl.Controls.Add(Me._thumbnailsTabPage)
    Me._tabControl.Controls.Add(Me._rankingTabPage)
    Me._tabControl.Dock = System.Windows.Forms.DockStyle.Fill
    Me._tabControl.Location = New System.Drawing.Point(0, 10)
    Me._tabControl.Name = "_tabControl"
    Me._tabControl.SelectedIndex = 0
    Me._tabControl.Size = New System.Drawing.Size(470, 465)
    Me._tabControl.TabIndex = 0
    '
    '_thumbnailsTabPage
    '
    Me._thumbnailsTabPage.BackColor = System.Drawing.SystemColors.Control
    Me._thumbnailsTabPage.Controls.Add(Me._thumbnailScreening)
    Me._thumbnailsTabPage.Location = New System.Drawing.Point(4, 22)
    Me._thumbnailsTabPage.Name = "_thumbnailsTabPage"
    Me._thumbnailsTabPage.Size = New System.Drawing.Size(462, 439)
    Me._thumbnailsTabPage.TabIndex = 1
    Me._thumbnailsTabPage.Text = "Thumbnails"
    '
    '_thumbnailScreening
    '
    Me._thumbnailScreening.Columns = Nothing
    Me._thumbnailScreening.CurrentViewType = Util.ViewType.ThumbStandard
    Me._thumbnailScreening.Dock = System.Windows.Forms.DockStyle.Fill
    Me._thumbnailScreening.KinData = Nothing
    Me._thumbnailScreening.Location = New System.Drawing.Point(0, 0)
    Me._thumbnailScreening.Name = "_thumbnailScreening"
    Me._thumbnailScreening.Settings = Nothing
    Me._thumbnailScreening.Size = New System.Drawing.Size(462, 439)
    Me._thumbnailScreening.TabIndex = 0
    Me._thumbnailScreening.ViewMode = ScreeningViewMode.Edit
    '
    '_rankingTabPage
    '
    Me._rankingTabPage.BackColor = System.Drawing.SystemColors.Control
    Me._rankingTabPage.Controls.Add(Me._rankingScreening)
    Me._rankingTabPage.Location = New System.Drawing.Point(4, 22)
    Me._rankingTabPage.Name = "_rankingTabPage"
    Me._rankingTabPage.Size = New System.Drawing.Size(462, 439)
    Me._rankingTabPage.TabIndex = 2
    Me._rankingTabPage.Text = "Results Summary"
    '
    '_rankingScreening
    '
    Me._rankingScreening.Columns = Nothing
    Me._rankingScreening.Dock = System.Windows.Forms.DockStyle.Fill
    Me._rankingScreening.KinData = Nothing
    Me._rankingScreening.Location = New System.Drawing.Point(0, 0)
    Me._rankingScreening.Mode = EnumsAndHelp.KineticsAffinityMode.Undefined
    Me._rankingScreening.Name = "_rankingScreening"
    Me._rankingScreening.Settings = Nothing
    Me._rankingScreening.Size = New System.Drawing.Size(462, 439)
    Me._rankingScreening.TabIndex = 0
    Me._rankingScreening.ViewMode = ScreeningViewMode.Edit
    '
    '_toolStrip
    '
    Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._fitButton, Me._settingsToolStripDropDownButton, Me._toolsDropDownButton, Me._clearFlagsButton})
    Me._toolStrip.Location = New System.Drawing.Point(0, 0)
    Me._toolStrip.Name = "_toolStrip"
    Me._toolStrip.Size = New System.Drawing.Size(470, 25)
    Me._toolStrip.TabIndex = 1
    Me._toolStrip.Text = "ToolStrip1"
    '
    '_fitButton
    '
    Me._fitButton.Image = CType(resources.GetObject("_fitButton.Image"), System.Drawing.Image)
    Me._fitButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me._fitButton.Name = "_fitButton"
    Me._fitButton.Size = New System.Drawing.Size(49, 22)
    Me._fitButton.Text = "F&it..."
    '
    '_settingsToolStripDropDownButton
    '
    Me._settingsToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me._settingsToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._fitSettingsMenuItem, Me._reportPointSettingsMenuItem})
    Me._settingsToolStripDropDownButton.Image = CType(resources.GetObject("_settingsToolStripDropDownButton.Image"), System.Drawing.Image)
    Me._settingsToolStripDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me._settingsToolStripDropDownButton.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
    Me._settingsToolStripDropDownButton.Name = "_settingsToolStripDropDownButton"
    Me._settingsToolStripDropDownButton.Size = New System.Drawing.Size(62, 22)
    Me._settingsToolStripDropDownButton.Text = "&Settings"
    Me._settingsToolStripDropDownButton.ToolTipText = "Settings"
    '
    '_fitSettingsMenuItem
    '
    Me._fitSettingsMenuItem.Name = "_fitSettingsMenuItem"
    Me._fitSettingsMenuItem.Size = New System.Drawing.Size(194, 22)
    Me._fitSettingsMenuItem.Text = "&Fit Settings..."
    '
    '_reportPointSettingsMenuItem
    '
    Me._reportPointSettingsMenuItem.Name = "_reportPointSettingsMenuItem"
    Me._reportPointSettingsMenuItem.Size = New System.Drawing.Size(194, 22)
    Me._reportPointSettingsMenuItem.Text = "&Report Point Settings..."
    '
    '_toolsDropDownButton
    '
    Me._toolsDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me._toolsDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._rangesMenuItem, Me._annotationsMenuItem, Me._customizeExportMenuItem, Me.ToolStripSeparator1, Me._hideRejectedMenuItem, Me.ToolStripSeparator2, Me.PrintToolStripMenuItem})
    Me._toolsDropDownButton.Image = CType(resources.GetObject("_toolsDropDownButton.Image"), System.Drawing.Image)
    Me._toolsDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me._toolsDropDownButton.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
    Me._toolsDropDownButton.Name = "_toolsDropDownButton"
    Me._toolsDropDownButton.Size = New System.Drawing.Size(49, 22)
    Me._toolsDropDownButton.Text = "&Tools"
    '
    '_rangesMenuItem
    '
    Me._rangesMenuItem.Name = "_rangesMenuItem"
    Me._rangesMenuItem.Size = New System.Drawing.Size(175, 22)
    Me._rangesMenuItem.Text = "&Remove Ranges..."
    '
    '_annotationsMenuItem
    '
    Me._annotationsMenuItem.Name = "_annotationsMenuItem"
    Me._annotationsMenuItem.Size = New System.Drawing.Size(175, 22)
    Me._annotationsMenuItem.Text = "&Annotations..."
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(172, 6)
    '
    '_hideRejectedMenuItem
    '
    Me._hideRejectedMenuItem.Name = "_hideRejectedMenuItem"
    Me._hideRejectedMenuItem.Size = New System.Drawing.Size(175, 22)
    Me._hideRejectedMenuItem.Text = "&Hide Rejected"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(172, 6)
    '
    'PrintToolStripMenuItem
    '
    Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
    Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
    Me.PrintToolStripMenuItem.Text = "&Print..."
    '
    '_clearFlagsButton
    '
    Me._clearFlagsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me._clearFlagsButton.Image = My.Resources.Resources.NoFlag
    Me._clearFlagsButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me._clearFlagsButton.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
    Me._clearFlagsButton.Name = "_clearFlagsButton"
    Me._clearFlagsButton.Size = New System.Drawing.Size(68, 22)
    Me._clearFlagsButton.Text = "&Clear Flags"
    '
    '_backgroundPanel
    '
    Me._backgroundPanel.Controls.Add(Me._tabControl)
    Me._backgroundPanel.Controls.Add(Me._topPanel)
    Me._backgroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me._backgroundPanel.Location = New System.Drawing.Point(0, 25)
    Me._backgroundPanel.Name = "_backgroundPanel"
    Me._backgroundPanel.Size = New System.Drawing.Size(470, 475)
    Me._backgroundPanel.TabIndex = 2
    '
    '_topPanel
    '
    Me._topPanel.BackColor = System.Drawing.SystemColors.Control
    Me._topPanel.Controls.Add(Me._linePanel)
    Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me._topPanel.Location = New System.Drawing.Point(0, 0)
    Me._topPanel.Name = "_topPanel"
    Me._topPanel.Size = New System.Drawing.Size(470, 10)
    Me._topPanel.TabIndex = 2
    '
    '_linePanel
    '
    Me._linePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._linePanel.BackColor = System.Drawing.SystemColors.ControlDarkDark
    Me._linePanel.Location = New System.Drawing.Point(0, 3)
    Me._linePanel.Name = "_linePanel"
    Me._linePanel.Size = New System.Drawing.Size(470, 2)
    Me._linePanel.TabIndex = 0
    '
    '_customizeExportMenuItem
    '
    Me._customizeExportMenuItem.Name = "_customizeExportMenuItem"
    Me._customizeExportMenuItem.Size = New System.Drawing.Size(175, 22)
    Me._customizeExportMenuItem.Text = "Customize Export..."
    '
    'MasterControl
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me._backgroundPanel)
    Me.Controls.Add(Me._toolStrip)
    Me.Name = "MasterControl"
    Me.Size = New System.Drawing.Size(470, 500)
    Me._tabControl.ResumeLayout(False)
    Me._thumbnailsTabPage.ResumeLayout(False)
    Me._rankingTabPage.ResumeLayout(False)
    Me._toolStrip.ResumeLayout(False)
    Me._toolStrip.PerformLayout()
    Me._backgroundPanel.ResumeLayout(False)
    Me._topPanel.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents _tabControl As System.Windows.Forms.TabControl
  Private WithEvents _toolStrip As System.Windows.Forms.ToolStrip
  Private WithEvents _thumbnailsTabPage As System.Windows.Forms.TabPage
  Private WithEvents _rankingTabPage As System.Windows.Forms.TabPage
  Private WithEvents _thumbnailScreening As ThumbnailScreeningControl
  Private WithEvents _rankingScreening As RankingScreeningControl
  Private WithEvents _backgroundPanel As System.Windows.Forms.Panel
  Private WithEvents _topPanel As System.Windows.Forms.Panel
  Private WithEvents _linePanel As System.Windows.Forms.Panel
  Private WithEvents _settingsToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
  Private WithEvents _fitButton As System.Windows.Forms.ToolStripButton
  Private WithEvents _clearFlagsButton As System.Windows.Forms.ToolStripButton
  Private WithEvents _folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
Private WithEvents _fitSettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
Private WithEvents _reportPointSettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
Private WithEvents _toolsDropDownButton As System.Windows.Forms.ToolStripDropDownButton
Private WithEvents _rangesMenuItem As System.Windows.Forms.ToolStripMenuItem
Private WithEvents _annotationsMenuItem As System.Windows.Forms.ToolStripMenuItem
Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
Private WithEvents _hideRejectedMenuItem As System.Windows.Forms.ToolStripMenuItem
Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
Private WithEvents _customizeExportMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
