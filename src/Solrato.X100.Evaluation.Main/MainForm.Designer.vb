Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "
    Friend WithEvents _evaluationExplorerToolStrip As EvaluationExplorerToolStrip


    Friend WithEvents _evaluationExplorer As EvaluationExplorerPanel

#Region "MenuItems"
    Friend WithEvents _mainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents _viewPopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _evaluationExplorerMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _evaluationPopupMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _toolsPopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _customReportPointsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _keywordTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _modelsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _kineticsModelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _affinityModelsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents separatorBeforePreferencesMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _preferencesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _windowPopupMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _tileHorizontallyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _tileVerticallyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _cascadeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _arrangeIconsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _closeAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _helpPopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _helpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorHelp As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _aboutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _filePopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _openMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _openFromDBMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _appendFileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _appendFromDbMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _closeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _saveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _saveAsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _printMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _propertiesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _exportMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exportToExcelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exportReportPointTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _recentFileList1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList2MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList3MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList4MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exitMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

    Friend WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _openToolBarButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _saveToolBarButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _printToolBarButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

    Private components As System.ComponentModel.IContainer

    'This method is required for Windows Form Designer support.
    'Do not change the method contents inside the source code editor. The Forms designer might
    'not be able to load this method if it was changed manually.
    '
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim _separatorFile7 As System.Windows.Forms.ToolStripSeparator
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.statusBar = New System.Windows.Forms.StatusBar()
        Me.ToolbarImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.EvaluationExplorerImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._mainMenu = New System.Windows.Forms.MenuStrip()
        Me._filePopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._openMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._openFromDBMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._appendFileMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._appendFromDbMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._closeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separatorFile1 = New System.Windows.Forms.ToolStripSeparator()
        Me._saveMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._saveAsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separatorFile2 = New System.Windows.Forms.ToolStripSeparator()
        Me._printMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separatorFile4 = New System.Windows.Forms.ToolStripSeparator()
        Me._propertiesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separatorFile5 = New System.Windows.Forms.ToolStripSeparator()
        Me._exportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._exportToExcelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._exportReportPointTableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separatorFile6 = New System.Windows.Forms.ToolStripSeparator()
        Me._recentFileList1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._recentFileList2MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._recentFileList3MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._recentFileList4MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._exitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._viewPopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._evaluationExplorerMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._evaluationPopupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolsPopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._customReportPointsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._keywordTableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._modelsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._kineticsModelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._affinityModelsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.separatorBeforePreferencesMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me._preferencesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._windowPopupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._tileHorizontallyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._tileVerticallyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._cascadeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._arrangeIconsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._closeAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._helpPopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._helpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separatorHelp = New System.Windows.Forms.ToolStripSeparator()
        Me._aboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolStrip = New System.Windows.Forms.ToolStrip()
        Me._openToolBarButton = New System.Windows.Forms.ToolStripButton()
        Me._saveToolBarButton = New System.Windows.Forms.ToolStripButton()
        Me._toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me._printToolBarButton = New System.Windows.Forms.ToolStripButton()
        Me._toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me._evaluationExplorerToolStrip = New Solrato.X100.Evaluation.Main.EvaluationExplorerToolStrip()
        Me._evaluationExplorer = New Solrato.X100.Evaluation.Main.EvaluationExplorerPanel()
        _separatorFile7 = New System.Windows.Forms.ToolStripSeparator()
        Me._mainMenu.SuspendLayout()
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_separatorFile7
        '
        _separatorFile7.Name = "_separatorFile7"
        _separatorFile7.Size = New System.Drawing.Size(225, 6)
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(0, 501)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.ShowPanels = True
        Me.statusBar.Size = New System.Drawing.Size(873, 22)
        Me.statusBar.TabIndex = 12
        '
        'ToolbarImageList
        '
        Me.ToolbarImageList.ImageStream = CType(resources.GetObject("ToolbarImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolbarImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ToolbarImageList.Images.SetKeyName(0, "")
        Me.ToolbarImageList.Images.SetKeyName(1, "")
        Me.ToolbarImageList.Images.SetKeyName(2, "")
        Me.ToolbarImageList.Images.SetKeyName(3, "")
        Me.ToolbarImageList.Images.SetKeyName(4, "")
        Me.ToolbarImageList.Images.SetKeyName(5, "")
        Me.ToolbarImageList.Images.SetKeyName(6, "")
        '
        'EvaluationExplorerImageList
        '
        Me.EvaluationExplorerImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.EvaluationExplorerImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.EvaluationExplorerImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        '_mainMenu
        '
        Me._mainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._filePopUpMenuItem, Me._viewPopUpMenuItem, Me._evaluationPopupMenuItem, Me._toolsPopUpMenuItem, Me._windowPopupMenuItem, Me._helpPopUpMenuItem})
        Me._mainMenu.Location = New System.Drawing.Point(0, 0)
        Me._mainMenu.MdiWindowListItem = Me._windowPopupMenuItem
        Me._mainMenu.Name = "_mainMenu"
        Me._mainMenu.Size = New System.Drawing.Size(873, 24)
        Me._mainMenu.TabIndex = 1
        Me._mainMenu.Text = "MenuStrip1"
        '
        '_filePopUpMenuItem
        '
        Me._filePopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._openMenuItem, Me._openFromDBMenuItem, Me._appendFileMenuItem, Me._appendFromDbMenuItem, Me._closeMenuItem, Me._separatorFile1, Me._saveMenuItem, Me._saveAsMenuItem, Me._separatorFile2, Me._printMenuItem, Me._separatorFile4, Me._propertiesMenuItem, Me._separatorFile5, Me._exportMenuItem, Me._separatorFile6, Me._recentFileList1MenuItem, Me._recentFileList2MenuItem, Me._recentFileList3MenuItem, Me._recentFileList4MenuItem, _separatorFile7, Me._exitMenuItem})
        Me._filePopUpMenuItem.Name = "_filePopUpMenuItem"
        Me._filePopUpMenuItem.Size = New System.Drawing.Size(35, 20)
        Me._filePopUpMenuItem.Text = "&File"
        '
        '_openMenuItem
        '
        Me._openMenuItem.Name = "_openMenuItem"
        Me._openMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._openMenuItem.Text = "Open File... [service]"
        '
        '_openFromDBMenuItem
        '
        Me._openFromDBMenuItem.Name = "_openFromDBMenuItem"
        Me._openFromDBMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me._openFromDBMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._openFromDBMenuItem.Text = "&Open..."
        '
        '_appendFileMenuItem
        '
        Me._appendFileMenuItem.Name = "_appendFileMenuItem"
        Me._appendFileMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._appendFileMenuItem.Text = "Append Result &File...[service]"
        '
        '_appendFromDbMenuItem
        '
        Me._appendFromDbMenuItem.Name = "_appendFromDbMenuItem"
        Me._appendFromDbMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._appendFromDbMenuItem.Text = "Append Result..."
        '
        '_closeMenuItem
        '
        Me._closeMenuItem.Name = "_closeMenuItem"
        Me._closeMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._closeMenuItem.Text = "&Close"
        '
        '_separatorFile1
        '
        Me._separatorFile1.Name = "_separatorFile1"
        Me._separatorFile1.Size = New System.Drawing.Size(225, 6)
        '
        '_saveMenuItem
        '
        Me._saveMenuItem.Name = "_saveMenuItem"
        Me._saveMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me._saveMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._saveMenuItem.Text = "&Save"
        '
        '_saveAsMenuItem
        '
        Me._saveAsMenuItem.Name = "_saveAsMenuItem"
        Me._saveAsMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._saveAsMenuItem.Text = "Save &As..."
        '
        '_separatorFile2
        '
        Me._separatorFile2.Name = "_separatorFile2"
        Me._separatorFile2.Size = New System.Drawing.Size(225, 6)
        '
        '_printMenuItem
        '
        Me._printMenuItem.Enabled = False
        Me._printMenuItem.Name = "_printMenuItem"
        Me._printMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me._printMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._printMenuItem.Text = "&Print..."
        '
        '_separatorFile4
        '
        Me._separatorFile4.Name = "_separatorFile4"
        Me._separatorFile4.Size = New System.Drawing.Size(225, 6)
        '
        '_propertiesMenuItem
        '
        Me._propertiesMenuItem.Enabled = False
        Me._propertiesMenuItem.Name = "_propertiesMenuItem"
        Me._propertiesMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._propertiesMenuItem.Text = "P&roperties..."
        '
        '_separatorFile5
        '
        Me._separatorFile5.Name = "_separatorFile5"
        Me._separatorFile5.Size = New System.Drawing.Size(225, 6)
        '
        '_exportMenuItem
        '
        Me._exportMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._exportToExcelMenuItem, Me._exportReportPointTableMenuItem})
        Me._exportMenuItem.Name = "_exportMenuItem"
        Me._exportMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._exportMenuItem.Text = "Expor&t"
        '
        '_exportToExcelMenuItem
        '
        Me._exportToExcelMenuItem.Name = "_exportToExcelMenuItem"
        Me._exportToExcelMenuItem.Size = New System.Drawing.Size(175, 22)
        Me._exportToExcelMenuItem.Text = "Results To &Excel..."
        '
        '_exportReportPointTableMenuItem
        '
        Me._exportReportPointTableMenuItem.Name = "_exportReportPointTableMenuItem"
        Me._exportReportPointTableMenuItem.Size = New System.Drawing.Size(175, 22)
        Me._exportReportPointTableMenuItem.Text = "&Report Point Table"
        '
        '_separatorFile6
        '
        Me._separatorFile6.Name = "_separatorFile6"
        Me._separatorFile6.Size = New System.Drawing.Size(225, 6)
        '
        '_recentFileList1MenuItem
        '
        Me._recentFileList1MenuItem.Name = "_recentFileList1MenuItem"
        Me._recentFileList1MenuItem.Size = New System.Drawing.Size(228, 22)
        '
        '_recentFileList2MenuItem
        '
        Me._recentFileList2MenuItem.Name = "_recentFileList2MenuItem"
        Me._recentFileList2MenuItem.Size = New System.Drawing.Size(228, 22)
        '
        '_recentFileList3MenuItem
        '
        Me._recentFileList3MenuItem.Name = "_recentFileList3MenuItem"
        Me._recentFileList3MenuItem.Size = New System.Drawing.Size(228, 22)
        '
        '_recentFileList4MenuItem
        '
        Me._recentFileList4MenuItem.Name = "_recentFileList4MenuItem"
        Me._recentFileList4MenuItem.Size = New System.Drawing.Size(228, 22)
        '
        '_exitMenuItem
        '
        Me._exitMenuItem.Name = "_exitMenuItem"
        Me._exitMenuItem.Size = New System.Drawing.Size(228, 22)
        Me._exitMenuItem.Text = "E&xit"
        '
        '_viewPopUpMenuItem
        '
        Me._viewPopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._evaluationExplorerMenuItem})
        Me._viewPopUpMenuItem.Name = "_viewPopUpMenuItem"
        Me._viewPopUpMenuItem.Size = New System.Drawing.Size(41, 20)
        Me._viewPopUpMenuItem.Text = "&View"
        '
        '_evaluationExplorerMenuItem
        '
        Me._evaluationExplorerMenuItem.Name = "_evaluationExplorerMenuItem"
        Me._evaluationExplorerMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me._evaluationExplorerMenuItem.Size = New System.Drawing.Size(216, 22)
        Me._evaluationExplorerMenuItem.Text = "&Evaluation Explorer"
        '
        '_evaluationPopupMenuItem
        '
        Me._evaluationPopupMenuItem.Name = "_evaluationPopupMenuItem"
        Me._evaluationPopupMenuItem.Size = New System.Drawing.Size(69, 20)
        Me._evaluationPopupMenuItem.Text = "&Evaluation"
        '
        '_toolsPopUpMenuItem
        '
        Me._toolsPopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._customReportPointsMenuItem, Me._keywordTableMenuItem, Me._modelsMenuItem, Me.separatorBeforePreferencesMenuItem, Me._preferencesMenuItem})
        Me._toolsPopUpMenuItem.Name = "_toolsPopUpMenuItem"
        Me._toolsPopUpMenuItem.Size = New System.Drawing.Size(44, 20)
        Me._toolsPopUpMenuItem.Text = "&Tools"
        '
        '_customReportPointsMenuItem
        '
        Me._customReportPointsMenuItem.Name = "_customReportPointsMenuItem"
        Me._customReportPointsMenuItem.Size = New System.Drawing.Size(201, 22)
        Me._customReportPointsMenuItem.Text = "Custom Report Points..."
        '
        '_keywordTableMenuItem
        '
        Me._keywordTableMenuItem.Name = "_keywordTableMenuItem"
        Me._keywordTableMenuItem.Size = New System.Drawing.Size(201, 22)
        Me._keywordTableMenuItem.Text = "Keyword Table..."
        '
        '_modelsMenuItem
        '
        Me._modelsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._kineticsModelMenuItem, Me._affinityModelsMenuItem})
        Me._modelsMenuItem.Name = "_modelsMenuItem"
        Me._modelsMenuItem.Size = New System.Drawing.Size(201, 22)
        Me._modelsMenuItem.Text = "Models"
        '
        '_kineticsModelMenuItem
        '
        Me._kineticsModelMenuItem.Name = "_kineticsModelMenuItem"
        Me._kineticsModelMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._kineticsModelMenuItem.Text = "Kinetics..."
        '
        '_affinityModelsMenuItem
        '
        Me._affinityModelsMenuItem.Name = "_affinityModelsMenuItem"
        Me._affinityModelsMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._affinityModelsMenuItem.Text = "Affinity..."
        '
        'separatorBeforePreferencesMenuItem
        '
        Me.separatorBeforePreferencesMenuItem.Name = "separatorBeforePreferencesMenuItem"
        Me.separatorBeforePreferencesMenuItem.Size = New System.Drawing.Size(198, 6)
        '
        '_preferencesMenuItem
        '
        Me._preferencesMenuItem.Name = "_preferencesMenuItem"
        Me._preferencesMenuItem.Size = New System.Drawing.Size(201, 22)
        Me._preferencesMenuItem.Text = "&Preferences..."
        '
        '_windowPopupMenuItem
        '
        Me._windowPopupMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._tileHorizontallyMenuItem, Me._tileVerticallyMenuItem, Me._cascadeMenuItem, Me._arrangeIconsMenuItem, Me._closeAllToolStripMenuItem})
        Me._windowPopupMenuItem.Name = "_windowPopupMenuItem"
        Me._windowPopupMenuItem.Size = New System.Drawing.Size(57, 20)
        Me._windowPopupMenuItem.Text = "&Window"
        '
        '_tileHorizontallyMenuItem
        '
        Me._tileHorizontallyMenuItem.Name = "_tileHorizontallyMenuItem"
        Me._tileHorizontallyMenuItem.Size = New System.Drawing.Size(160, 22)
        Me._tileHorizontallyMenuItem.Text = "Tile &Horizontally"
        '
        '_tileVerticallyMenuItem
        '
        Me._tileVerticallyMenuItem.Name = "_tileVerticallyMenuItem"
        Me._tileVerticallyMenuItem.Size = New System.Drawing.Size(160, 22)
        Me._tileVerticallyMenuItem.Text = "Tile &Vertically"
        '
        '_cascadeMenuItem
        '
        Me._cascadeMenuItem.Name = "_cascadeMenuItem"
        Me._cascadeMenuItem.Size = New System.Drawing.Size(160, 22)
        Me._cascadeMenuItem.Text = "&Cascade"
        '
        '_arrangeIconsMenuItem
        '
        Me._arrangeIconsMenuItem.Name = "_arrangeIconsMenuItem"
        Me._arrangeIconsMenuItem.Size = New System.Drawing.Size(160, 22)
        Me._arrangeIconsMenuItem.Text = "&Arrange Icons"
        '
        '_closeAllToolStripMenuItem
        '
        Me._closeAllToolStripMenuItem.Name = "_closeAllToolStripMenuItem"
        Me._closeAllToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me._closeAllToolStripMenuItem.Text = "Close A&ll"
        '
        '_helpPopUpMenuItem
        '
        Me._helpPopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._helpMenuItem, Me._separatorHelp, Me._aboutMenuItem})
        Me._helpPopUpMenuItem.Name = "_helpPopUpMenuItem"
        Me._helpPopUpMenuItem.Size = New System.Drawing.Size(40, 20)
        Me._helpPopUpMenuItem.Text = "&Help"
        '
        '_helpMenuItem
        '
        Me._helpMenuItem.Name = "_helpMenuItem"
        Me._helpMenuItem.Size = New System.Drawing.Size(126, 22)
        Me._helpMenuItem.Text = "&Show..."
        '
        '_separatorHelp
        '
        Me._separatorHelp.Name = "_separatorHelp"
        Me._separatorHelp.Size = New System.Drawing.Size(123, 6)
        '
        '_aboutMenuItem
        '
        Me._aboutMenuItem.Name = "_aboutMenuItem"
        Me._aboutMenuItem.Size = New System.Drawing.Size(126, 22)
        Me._aboutMenuItem.Text = "&About..."
        '
        '_toolStrip
        '
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._openToolBarButton, Me._saveToolBarButton, Me._toolStripSeparator1, Me._printToolBarButton, Me._toolStripSeparator2})
        Me._toolStrip.Location = New System.Drawing.Point(25, 24)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(848, 25)
        Me._toolStrip.TabIndex = 0
        '
        '_openToolBarButton
        '
        Me._openToolBarButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._openToolBarButton.Image = CType(resources.GetObject("_openToolBarButton.Image"), System.Drawing.Image)
        Me._openToolBarButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._openToolBarButton.Name = "_openToolBarButton"
        Me._openToolBarButton.Size = New System.Drawing.Size(23, 22)
        Me._openToolBarButton.Tag = "OpenButton"
        '
        '_saveToolBarButton
        '
        Me._saveToolBarButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._saveToolBarButton.Image = CType(resources.GetObject("_saveToolBarButton.Image"), System.Drawing.Image)
        Me._saveToolBarButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveToolBarButton.Name = "_saveToolBarButton"
        Me._saveToolBarButton.Size = New System.Drawing.Size(23, 22)
        Me._saveToolBarButton.Tag = "SaveButton"
        '
        '_toolStripSeparator1
        '
        Me._toolStripSeparator1.Name = "_toolStripSeparator1"
        Me._toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        Me._toolStripSeparator1.Tag = "Separator"
        '
        '_printToolBarButton
        '
        Me._printToolBarButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._printToolBarButton.Image = CType(resources.GetObject("_printToolBarButton.Image"), System.Drawing.Image)
        Me._printToolBarButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._printToolBarButton.Name = "_printToolBarButton"
        Me._printToolBarButton.Size = New System.Drawing.Size(23, 22)
        Me._printToolBarButton.Tag = "PrintButton"
        '
        '_toolStripSeparator2
        '
        Me._toolStripSeparator2.Name = "_toolStripSeparator2"
        Me._toolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        Me._toolStripSeparator2.Tag = "Separator"
        '
        '_evaluationExplorerToolStrip
        '
        Me._evaluationExplorerToolStrip.Dock = System.Windows.Forms.DockStyle.Left
        Me._evaluationExplorerToolStrip.Location = New System.Drawing.Point(0, 24)
        Me._evaluationExplorerToolStrip.Name = "_evaluationExplorerToolStrip"
        Me._evaluationExplorerToolStrip.Size = New System.Drawing.Size(25, 477)
        Me._evaluationExplorerToolStrip.TabIndex = 7
        '
        '_evaluationExplorer
        '
        Me._evaluationExplorer.Location = New System.Drawing.Point(27, 52)
        Me._evaluationExplorer.Name = "_evaluationExplorer"
        Me._evaluationExplorer.Size = New System.Drawing.Size(163, 452)
        Me._evaluationExplorer.TabIndex = 8
        Me._evaluationExplorer.Visible = False
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(873, 523)
        Me.Controls.Add(Me._toolStrip)
        Me.Controls.Add(Me._evaluationExplorerToolStrip)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me._evaluationExplorer)
        Me.Controls.Add(Me._mainMenu)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me._mainMenu
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Solrato X100 Evaluation"
        Me._mainMenu.ResumeLayout(False)
        Me._mainMenu.PerformLayout()
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolbarImageList As System.Windows.Forms.ImageList
    Friend WithEvents EvaluationExplorerImageList As System.Windows.Forms.ImageList
    Public WithEvents statusBar As System.Windows.Forms.StatusBar

#End Region

End Class
