<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits Solrato.S200.Evaluation.EvaluationManagement.MdiParentBaseForm

    'Form overrides dispose to clean up the component list.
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
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me._tabControl = New System.Windows.Forms.TabControl
        Me._tableTabPage = New System.Windows.Forms.TabPage
        Me._thumbnailsTabPage = New System.Windows.Forms.TabPage
        Me._kakdTabPage = New System.Windows.Forms.TabPage
        Me._KDTabPage = New System.Windows.Forms.TabPage
        Me._menu = New System.Windows.Forms.MenuStrip
        Me._fileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._fileOpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._appendEvaluationFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._closeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me._saveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._saveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me._printToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._propertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me._recentFileList1MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList2MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList3MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList4MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList5MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList6MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList7MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList8MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._viewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._viewTableMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me._viewSmallThumbsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._viewStandardThumbsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._viewExtendedThumbsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me._viewKaKdPlotMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me._viewKDPlotMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._helpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._contentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._indexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me._aboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolStrip = New System.Windows.Forms.ToolStrip
        Me._toolOpenFileButton = New System.Windows.Forms.ToolStripButton
        Me._toolSaveFileButton = New System.Windows.Forms.ToolStripButton
        Me._toolPrintButton = New System.Windows.Forms.ToolStripButton
        Me._toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me._toolViewButton = New System.Windows.Forms.ToolStripDropDownButton
        Me._toolViewTableMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolViewSmallThumbsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolViewStandardThumbsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolViewExtendedThumbsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolViewKaKdPlot = New System.Windows.Forms.ToolStripMenuItem
        Me._toolViewKDPlot = New System.Windows.Forms.ToolStripMenuItem
        Me._helpButton = New System.Windows.Forms.Button
        Me._appendButton = New System.Windows.Forms.Button
        Me._openButton = New System.Windows.Forms.Button
        Me._folderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me._tabControl.SuspendLayout()
        Me._menu.SuspendLayout()
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_tabControl
        '
        Me._tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tabControl.Controls.Add(Me._tableTabPage)
        Me._tabControl.Controls.Add(Me._thumbnailsTabPage)
        Me._tabControl.Controls.Add(Me._kakdTabPage)
        Me._tabControl.Controls.Add(Me._KDTabPage)
        Me._tabControl.Location = New System.Drawing.Point(6, 55)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(875, 560)
        Me._tabControl.TabIndex = 0
        '
        '_tableTabPage
        '
        Me._tableTabPage.Location = New System.Drawing.Point(4, 22)
        Me._tableTabPage.Name = "_tableTabPage"
        Me._tableTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._tableTabPage.Size = New System.Drawing.Size(867, 534)
        Me._tableTabPage.TabIndex = 3
        Me._tableTabPage.Text = "Table"
        Me._tableTabPage.UseVisualStyleBackColor = True
        '
        '_thumbnailsTabPage
        '
        Me._thumbnailsTabPage.Location = New System.Drawing.Point(4, 22)
        Me._thumbnailsTabPage.Name = "_thumbnailsTabPage"
        Me._thumbnailsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._thumbnailsTabPage.Size = New System.Drawing.Size(867, 534)
        Me._thumbnailsTabPage.TabIndex = 1
        Me._thumbnailsTabPage.Text = "Thumbnails"
        Me._thumbnailsTabPage.UseVisualStyleBackColor = True
        '
        '_kakdTabPage
        '
        Me._kakdTabPage.Location = New System.Drawing.Point(4, 22)
        Me._kakdTabPage.Name = "_kakdTabPage"
        Me._kakdTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._kakdTabPage.Size = New System.Drawing.Size(867, 534)
        Me._kakdTabPage.TabIndex = 4
        Me._kakdTabPage.Text = "On-Off Rate Map"
        Me._kakdTabPage.UseVisualStyleBackColor = True
        '
        '_KDTabPage
        '
        Me._KDTabPage.Location = New System.Drawing.Point(4, 22)
        Me._KDTabPage.Name = "_KDTabPage"
        Me._KDTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._KDTabPage.Size = New System.Drawing.Size(867, 534)
        Me._KDTabPage.TabIndex = 5
        Me._KDTabPage.Text = "Steady State KD Plot"
        Me._KDTabPage.UseVisualStyleBackColor = True
        '
        '_menu
        '
        Me._menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._fileToolStripMenuItem, Me._viewToolStripMenuItem, Me._helpToolStripMenuItem})
        Me._menu.Location = New System.Drawing.Point(0, 0)
        Me._menu.Name = "_menu"
        Me._menu.Size = New System.Drawing.Size(886, 24)
        Me._menu.TabIndex = 1
        Me._menu.Text = "MenuStrip1"
        '
        '_fileToolStripMenuItem
        '
        Me._fileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._fileOpenToolStripMenuItem, Me._appendEvaluationFileToolStripMenuItem, Me._closeToolStripMenuItem, Me._toolStripSeparator3, Me._saveToolStripMenuItem, Me._saveAsToolStripMenuItem, Me._toolStripSeparator2, Me._printToolStripMenuItem, Me._propertiesToolStripMenuItem, Me._toolStripSeparator7, Me._recentFileList1MenuItem, Me._recentFileList2MenuItem, Me._recentFileList3MenuItem, Me._recentFileList4MenuItem, Me._recentFileList5MenuItem, Me._recentFileList6MenuItem, Me._recentFileList7MenuItem, Me._recentFileList8MenuItem, Me._exitToolStripMenuItem})
        Me._fileToolStripMenuItem.Name = "_fileToolStripMenuItem"
        Me._fileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me._fileToolStripMenuItem.Text = "&File"
        '
        '_fileOpenToolStripMenuItem
        '
        Me._fileOpenToolStripMenuItem.Name = "_fileOpenToolStripMenuItem"
        Me._fileOpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me._fileOpenToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._fileOpenToolStripMenuItem.Text = "&Open..."
        '
        '_appendEvaluationFileToolStripMenuItem
        '
        Me._appendEvaluationFileToolStripMenuItem.Name = "_appendEvaluationFileToolStripMenuItem"
        Me._appendEvaluationFileToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._appendEvaluationFileToolStripMenuItem.Text = "Append File..."
        '
        '_closeToolStripMenuItem
        '
        Me._closeToolStripMenuItem.Name = "_closeToolStripMenuItem"
        Me._closeToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._closeToolStripMenuItem.Text = "&Close"
        '
        '_toolStripSeparator3
        '
        Me._toolStripSeparator3.Name = "_toolStripSeparator3"
        Me._toolStripSeparator3.Size = New System.Drawing.Size(152, 6)
        '
        '_saveToolStripMenuItem
        '
        Me._saveToolStripMenuItem.Name = "_saveToolStripMenuItem"
        Me._saveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me._saveToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._saveToolStripMenuItem.Text = "&Save"
        '
        '_saveAsToolStripMenuItem
        '
        Me._saveAsToolStripMenuItem.Name = "_saveAsToolStripMenuItem"
        Me._saveAsToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._saveAsToolStripMenuItem.Text = "Save &As..."
        '
        '_toolStripSeparator2
        '
        Me._toolStripSeparator2.Name = "_toolStripSeparator2"
        Me._toolStripSeparator2.Size = New System.Drawing.Size(152, 6)
        '
        '_printToolStripMenuItem
        '
        Me._printToolStripMenuItem.Enabled = False
        Me._printToolStripMenuItem.Name = "_printToolStripMenuItem"
        Me._printToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me._printToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._printToolStripMenuItem.Text = "&Print..."
        '
        '_propertiesToolStripMenuItem
        '
        Me._propertiesToolStripMenuItem.Name = "_propertiesToolStripMenuItem"
        Me._propertiesToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._propertiesToolStripMenuItem.Text = "P&roperties..."
        '
        '_toolStripSeparator7
        '
        Me._toolStripSeparator7.Name = "_toolStripSeparator7"
        Me._toolStripSeparator7.Size = New System.Drawing.Size(152, 6)
        '
        '_recentFileList1MenuItem
        '
        Me._recentFileList1MenuItem.Name = "_recentFileList1MenuItem"
        Me._recentFileList1MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList1MenuItem.Text = "&1"
        '
        '_recentFileList2MenuItem
        '
        Me._recentFileList2MenuItem.Name = "_recentFileList2MenuItem"
        Me._recentFileList2MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList2MenuItem.Text = "&2"
        '
        '_recentFileList3MenuItem
        '
        Me._recentFileList3MenuItem.Name = "_recentFileList3MenuItem"
        Me._recentFileList3MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList3MenuItem.Text = "&3"
        '
        '_recentFileList4MenuItem
        '
        Me._recentFileList4MenuItem.Name = "_recentFileList4MenuItem"
        Me._recentFileList4MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList4MenuItem.Text = "&4"
        '
        '_recentFileList5MenuItem
        '
        Me._recentFileList5MenuItem.Name = "_recentFileList5MenuItem"
        Me._recentFileList5MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList5MenuItem.Text = "&5"
        '
        '_recentFileList6MenuItem
        '
        Me._recentFileList6MenuItem.Name = "_recentFileList6MenuItem"
        Me._recentFileList6MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList6MenuItem.Text = "&6"
        '
        '_recentFileList7MenuItem
        '
        Me._recentFileList7MenuItem.Name = "_recentFileList7MenuItem"
        Me._recentFileList7MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList7MenuItem.Text = "&7"
        '
        '_recentFileList8MenuItem
        '
        Me._recentFileList8MenuItem.Name = "_recentFileList8MenuItem"
        Me._recentFileList8MenuItem.Size = New System.Drawing.Size(155, 22)
        Me._recentFileList8MenuItem.Text = "&8"
        '
        '_exitToolStripMenuItem
        '
        Me._exitToolStripMenuItem.Name = "_exitToolStripMenuItem"
        Me._exitToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me._exitToolStripMenuItem.Text = "E&xit"
        '
        '_viewToolStripMenuItem
        '
        Me._viewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._viewTableMenuItem, Me._toolStripSeparator6, Me._viewSmallThumbsMenuItem, Me._viewStandardThumbsMenuItem, Me._viewExtendedThumbsMenuItem, Me._toolStripSeparator4, Me._viewKaKdPlotMenuItem, Me.ToolStripSeparator1, Me._viewKDPlotMenuItem})
        Me._viewToolStripMenuItem.Name = "_viewToolStripMenuItem"
        Me._viewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me._viewToolStripMenuItem.Text = "&View"
        '
        '_viewTableMenuItem
        '
        Me._viewTableMenuItem.Name = "_viewTableMenuItem"
        Me._viewTableMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._viewTableMenuItem.Text = "&Table"
        '
        '_toolStripSeparator6
        '
        Me._toolStripSeparator6.Name = "_toolStripSeparator6"
        Me._toolStripSeparator6.Size = New System.Drawing.Size(185, 6)
        '
        '_viewSmallThumbsMenuItem
        '
        Me._viewSmallThumbsMenuItem.Name = "_viewSmallThumbsMenuItem"
        Me._viewSmallThumbsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._viewSmallThumbsMenuItem.Text = "S&mall Thumbnails"
        '
        '_viewStandardThumbsMenuItem
        '
        Me._viewStandardThumbsMenuItem.Name = "_viewStandardThumbsMenuItem"
        Me._viewStandardThumbsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._viewStandardThumbsMenuItem.Text = "&Standard Thumbnails"
        '
        '_viewExtendedThumbsMenuItem
        '
        Me._viewExtendedThumbsMenuItem.Name = "_viewExtendedThumbsMenuItem"
        Me._viewExtendedThumbsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._viewExtendedThumbsMenuItem.Text = "&Extended Thumbnails"
        '
        '_toolStripSeparator4
        '
        Me._toolStripSeparator4.Name = "_toolStripSeparator4"
        Me._toolStripSeparator4.Size = New System.Drawing.Size(185, 6)
        '
        '_viewKaKdPlotMenuItem
        '
        Me._viewKaKdPlotMenuItem.CheckOnClick = True
        Me._viewKaKdPlotMenuItem.Name = "_viewKaKdPlotMenuItem"
        Me._viewKaKdPlotMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._viewKaKdPlotMenuItem.Text = "&On-Off Rate Map"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(185, 6)
        '
        '_viewKDPlotMenuItem
        '
        Me._viewKDPlotMenuItem.Name = "_viewKDPlotMenuItem"
        Me._viewKDPlotMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._viewKDPlotMenuItem.Text = "Steady State &KD Plot"
        '
        '_helpToolStripMenuItem
        '
        Me._helpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._contentsToolStripMenuItem, Me._indexToolStripMenuItem, Me._toolStripSeparator8, Me._aboutToolStripMenuItem})
        Me._helpToolStripMenuItem.Name = "_helpToolStripMenuItem"
        Me._helpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me._helpToolStripMenuItem.Text = "&Help"
        '
        '_contentsToolStripMenuItem
        '
        Me._contentsToolStripMenuItem.Name = "_contentsToolStripMenuItem"
        Me._contentsToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me._contentsToolStripMenuItem.Text = "&Contents..."
        '
        '_indexToolStripMenuItem
        '
        Me._indexToolStripMenuItem.Name = "_indexToolStripMenuItem"
        Me._indexToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me._indexToolStripMenuItem.Text = "&Index..."
        '
        '_toolStripSeparator8
        '
        Me._toolStripSeparator8.Name = "_toolStripSeparator8"
        Me._toolStripSeparator8.Size = New System.Drawing.Size(128, 6)
        '
        '_aboutToolStripMenuItem
        '
        Me._aboutToolStripMenuItem.Name = "_aboutToolStripMenuItem"
        Me._aboutToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me._aboutToolStripMenuItem.Text = "&About..."
        '
        '_toolStrip
        '
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._toolOpenFileButton, Me._toolSaveFileButton, Me._toolPrintButton, Me._toolStripSeparator5, Me._toolViewButton})
        Me._toolStrip.Location = New System.Drawing.Point(0, 24)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(886, 25)
        Me._toolStrip.TabIndex = 2
        Me._toolStrip.Text = "_toolStrip"
        '
        '_toolOpenFileButton
        '
        Me._toolOpenFileButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._toolOpenFileButton.Image = CType(resources.GetObject("_toolOpenFileButton.Image"), System.Drawing.Image)
        Me._toolOpenFileButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._toolOpenFileButton.Name = "_toolOpenFileButton"
        Me._toolOpenFileButton.Size = New System.Drawing.Size(23, 22)
        Me._toolOpenFileButton.Text = "Open..."
        '
        '_toolSaveFileButton
        '
        Me._toolSaveFileButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._toolSaveFileButton.Enabled = False
        Me._toolSaveFileButton.Image = CType(resources.GetObject("_toolSaveFileButton.Image"), System.Drawing.Image)
        Me._toolSaveFileButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._toolSaveFileButton.Name = "_toolSaveFileButton"
        Me._toolSaveFileButton.Size = New System.Drawing.Size(23, 22)
        Me._toolSaveFileButton.Text = "Save"
        '
        '_toolPrintButton
        '
        Me._toolPrintButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._toolPrintButton.Enabled = False
        Me._toolPrintButton.Image = CType(resources.GetObject("_toolPrintButton.Image"), System.Drawing.Image)
        Me._toolPrintButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._toolPrintButton.Name = "_toolPrintButton"
        Me._toolPrintButton.Size = New System.Drawing.Size(23, 22)
        Me._toolPrintButton.Text = "Print..."
        '
        '_toolStripSeparator5
        '
        Me._toolStripSeparator5.Name = "_toolStripSeparator5"
        Me._toolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        '_toolViewButton
        '
        Me._toolViewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._toolViewButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._toolViewTableMenuItem, Me._toolViewSmallThumbsMenuItem, Me._toolViewStandardThumbsMenuItem, Me._toolViewExtendedThumbsMenuItem, Me._toolViewKaKdPlot, Me._toolViewKDPlot})
        Me._toolViewButton.Image = CType(resources.GetObject("_toolViewButton.Image"), System.Drawing.Image)
        Me._toolViewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._toolViewButton.Name = "_toolViewButton"
        Me._toolViewButton.Size = New System.Drawing.Size(29, 22)
        Me._toolViewButton.Text = "Views"
        '
        '_toolViewTableMenuItem
        '
        Me._toolViewTableMenuItem.Name = "_toolViewTableMenuItem"
        Me._toolViewTableMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._toolViewTableMenuItem.Text = "Table"
        '
        '_toolViewSmallThumbsMenuItem
        '
        Me._toolViewSmallThumbsMenuItem.Name = "_toolViewSmallThumbsMenuItem"
        Me._toolViewSmallThumbsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._toolViewSmallThumbsMenuItem.Text = "Small Thumbnails"
        '
        '_toolViewStandardThumbsMenuItem
        '
        Me._toolViewStandardThumbsMenuItem.Name = "_toolViewStandardThumbsMenuItem"
        Me._toolViewStandardThumbsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._toolViewStandardThumbsMenuItem.Text = "Standard Thumbnails"
        '
        '_toolViewExtendedThumbsMenuItem
        '
        Me._toolViewExtendedThumbsMenuItem.Name = "_toolViewExtendedThumbsMenuItem"
        Me._toolViewExtendedThumbsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._toolViewExtendedThumbsMenuItem.Text = "Extended Thumbnails"
        '
        '_toolViewKaKdPlot
        '
        Me._toolViewKaKdPlot.Name = "_toolViewKaKdPlot"
        Me._toolViewKaKdPlot.Size = New System.Drawing.Size(188, 22)
        Me._toolViewKaKdPlot.Text = "On-Off Rate Map"
        '
        '_toolViewKDPlot
        '
        Me._toolViewKDPlot.Name = "_toolViewKDPlot"
        Me._toolViewKDPlot.Size = New System.Drawing.Size(188, 22)
        Me._toolViewKDPlot.Text = "Steady State KD Plot"
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(6, 617)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_appendButton
        '
        Me._appendButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._appendButton.Location = New System.Drawing.Point(792, 617)
        Me._appendButton.Name = "_appendButton"
        Me._appendButton.Size = New System.Drawing.Size(89, 23)
        Me._appendButton.TabIndex = 4
        Me._appendButton.Text = "&Append File..."
        Me._appendButton.UseVisualStyleBackColor = True
        '
        '_openButton
        '
        Me._openButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._openButton.Location = New System.Drawing.Point(711, 617)
        Me._openButton.Name = "_openButton"
        Me._openButton.Size = New System.Drawing.Size(75, 23)
        Me._openButton.TabIndex = 5
        Me._openButton.Text = "&Open..."
        Me._openButton.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(886, 644)
        Me.Controls.Add(Me._openButton)
        Me.Controls.Add(Me._appendButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._toolStrip)
        Me.Controls.Add(Me._tabControl)
        Me.Controls.Add(Me._menu)
        Me.Name = "MainForm"
        Me.Text = "Kinetics Summary"
        Me._tabControl.ResumeLayout(False)
        Me._menu.ResumeLayout(False)
        Me._menu.PerformLayout()
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents _menu As System.Windows.Forms.MenuStrip
    Protected WithEvents _tabControl As System.Windows.Forms.TabControl
    Protected WithEvents _thumbnailsTabPage As System.Windows.Forms.TabPage
    Protected WithEvents _tableTabPage As System.Windows.Forms.TabPage
    Protected WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Protected WithEvents _viewTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _viewSmallThumbsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _viewStandardThumbsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _viewExtendedThumbsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _viewKaKdPlotMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _toolViewTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _toolViewSmallThumbsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _toolViewStandardThumbsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _toolViewExtendedThumbsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _toolOpenFileButton As System.Windows.Forms.ToolStripButton
    Protected WithEvents _toolSaveFileButton As System.Windows.Forms.ToolStripButton
    Protected WithEvents _toolPrintButton As System.Windows.Forms.ToolStripButton
    Protected WithEvents _toolViewButton As System.Windows.Forms.ToolStripDropDownButton
    Protected WithEvents _appendEvaluationFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _aboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _contentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _fileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _helpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _indexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _printToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _saveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _propertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _viewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents _toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents _toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents _fileOpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _saveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _closeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents _toolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents _recentFileList1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _recentFileList2MenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _recentFileList3MenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _recentFileList4MenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _recentFileList5MenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _recentFileList6MenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _recentFileList7MenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents _recentFileList8MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _appendButton As System.Windows.Forms.Button
    Friend WithEvents _openButton As System.Windows.Forms.Button
    Friend WithEvents _kakdTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _toolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _toolViewKaKdPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _toolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _KDTabPage As System.Windows.Forms.TabPage
    Protected WithEvents _viewKDPlotMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _toolViewKDPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog

End Class
