Imports Solrato.S200.Evaluation.EvaluationManagement.S200EvalSettings
Imports Solrato.S200.Evaluation.EvaluationManagement.EvaluationManager
Imports Solrato.Framework.AuditTrailImpl
Imports Solrato.S200.Evaluation.Shared


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm

    Private components As System.ComponentModel.IContainer

#Region "Attributes"
    Friend WithEvents _mainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents _filePopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _evaluationPopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _toolsPopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _openMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _appendResultFileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _closeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _saveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _saveAsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _applyEvaluationMethodMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _saveEvaluationMethodAsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _printMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _auditTrailMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _propertiesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _exportMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exportResultsToExcelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exportResultsToXMLMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exportReportPointTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _publishedProceduresMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorAfterPublishedProceduresMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _recentFileList1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList2MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList3MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList4MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _exitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _customReportPointsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _keywordTableMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _modelsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _kineticsModelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _affinityModelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorBeforePreferencesMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _preferencesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _windowPopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _tileHorizontallyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _tileVerticallyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _cascadeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _arrangeIconsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _helpPopUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _helpContentsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _helpIndexMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _helpOnMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorHelp As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _aboutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorFile3 As System.Windows.Forms.ToolStripSeparator
#End Region

    Friend WithEvents _navigationPanel As NavigationPanel

    Public WithEvents _statusBar As System.Windows.Forms.StatusBar

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        Me.components = Nothing
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._mainMenu = New System.Windows.Forms.MenuStrip
        Me._filePopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._openMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._appendResultFileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._closeMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorFile1 = New System.Windows.Forms.ToolStripSeparator
        Me._saveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._saveAsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorFile2 = New System.Windows.Forms.ToolStripSeparator
        Me._applyEvaluationMethodMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._saveEvaluationMethodAsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorFile3 = New System.Windows.Forms.ToolStripSeparator
        Me._printMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorFile4 = New System.Windows.Forms.ToolStripSeparator
        Me._auditTrailMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._propertiesMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorFile5 = New System.Windows.Forms.ToolStripSeparator
        Me._exportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._exportResultsToExcelMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._exportResultsToXMLMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._exportReportPointTableMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorFile6 = New System.Windows.Forms.ToolStripSeparator
        Me._publishedProceduresMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorAfterPublishedProceduresMenuItem = New System.Windows.Forms.ToolStripSeparator
        Me._recentFileList1MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList2MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList3MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList4MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList5MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList6MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList7MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._recentFileList8MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._exitMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._evaluationPopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._toolsPopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._customReportPointsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._keywordTableMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._modelsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._kineticsModelMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._affinityModelMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorBeforeKineticsSummary = New System.Windows.Forms.ToolStripSeparator
        Me._kineticsSummaryMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorBeforePreferencesMenuItem = New System.Windows.Forms.ToolStripSeparator
        Me._preferencesMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._windowPopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._tileHorizontallyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._tileVerticallyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._cascadeMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._arrangeIconsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._closeAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._helpPopUpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._helpContentsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._helpIndexMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._helpOnMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._separatorHelp = New System.Windows.Forms.ToolStripSeparator
        Me._aboutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._statusBar = New System.Windows.Forms.StatusBar
        Me._navigationPanel = New Solrato.S200.Evaluation.Main.NavigationPanel
        Me._minimizedPanel = New Solrato.S200.Evaluation.Main.MinimizedPanel
        Dim _separatorFile7 As ToolStripSeparator = New ToolStripSeparator
        Me._mainMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        '_separatorFile7
        '
        _separatorFile7.Name = "_separatorFile7"
        _separatorFile7.Size = New System.Drawing.Size(223, 6)
        '
        '_mainMenu
        '
        Me._mainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._filePopUpMenuItem, Me._evaluationPopUpMenuItem, Me._toolsPopUpMenuItem, Me._windowPopUpMenuItem, Me._helpPopUpMenuItem})
        Me._mainMenu.Location = New System.Drawing.Point(0, 0)
        Me._mainMenu.MdiWindowListItem = Me._windowPopUpMenuItem
        Me._mainMenu.Name = "_mainMenu"
        Me._mainMenu.Size = New System.Drawing.Size(856, 24)
        Me._mainMenu.TabIndex = 1
        Me._mainMenu.Text = "MenuStrip1"
        '
        '_filePopUpMenuItem
        '
        Me._filePopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._openMenuItem, Me._appendResultFileMenuItem, Me._closeMenuItem, Me._separatorFile1, Me._saveMenuItem, Me._saveAsMenuItem, Me._separatorFile2, Me._applyEvaluationMethodMenuItem, Me._saveEvaluationMethodAsMenuItem, Me._separatorFile3, Me._printMenuItem, Me._separatorFile4, Me._auditTrailMenuItem, Me._propertiesMenuItem, Me._separatorFile5, Me._exportMenuItem, Me._separatorFile6, Me._publishedProceduresMenuItem, Me._separatorAfterPublishedProceduresMenuItem, Me._recentFileList1MenuItem, Me._recentFileList2MenuItem, Me._recentFileList3MenuItem, Me._recentFileList4MenuItem, Me._recentFileList5MenuItem, Me._recentFileList6MenuItem, Me._recentFileList7MenuItem, Me._recentFileList8MenuItem, _separatorFile7, Me._exitMenuItem})
        Me._filePopUpMenuItem.Name = "_filePopUpMenuItem"
        Me._filePopUpMenuItem.Size = New System.Drawing.Size(37, 20)
        Me._filePopUpMenuItem.Text = "&File"
        '
        '_openMenuItem
        '
        Me._openMenuItem.Image = My.Resources.Resources.open
        Me._openMenuItem.Name = "_openMenuItem"
        Me._openMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me._openMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._openMenuItem.Text = "&Open..."
        '
        '_appendResultFileMenuItem
        '
        Me._appendResultFileMenuItem.Image = My.Resources.Resources.append
        Me._appendResultFileMenuItem.Name = "_appendResultFileMenuItem"
        Me._appendResultFileMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._appendResultFileMenuItem.Text = "Append Result &File..."
        '
        '_closeMenuItem
        '
        Me._closeMenuItem.Name = "_closeMenuItem"
        Me._closeMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._closeMenuItem.Text = "&Close"
        '
        '_separatorFile1
        '
        Me._separatorFile1.Name = "_separatorFile1"
        Me._separatorFile1.Size = New System.Drawing.Size(223, 6)
        '
        '_saveMenuItem
        '
        Me._saveMenuItem.Image = My.Resources.Resources.save
        Me._saveMenuItem.Name = "_saveMenuItem"
        Me._saveMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me._saveMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._saveMenuItem.Text = "&Save"
        '
        '_saveAsMenuItem
        '
        Me._saveAsMenuItem.Name = "_saveAsMenuItem"
        Me._saveAsMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._saveAsMenuItem.Text = "Save &As..."
        '
        '_separatorFile2
        '
        Me._separatorFile2.Name = "_separatorFile2"
        Me._separatorFile2.Size = New System.Drawing.Size(223, 6)
        '
        '_applyEvaluationMethodMenuItem
        '
        Me._applyEvaluationMethodMenuItem.Name = "_applyEvaluationMethodMenuItem"
        Me._applyEvaluationMethodMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._applyEvaluationMethodMenuItem.Text = "Apply &Evaluation Method..."
        '
        '_saveEvaluationMethodAsMenuItem
        '
        Me._saveEvaluationMethodAsMenuItem.Name = "_saveEvaluationMethodAsMenuItem"
        Me._saveEvaluationMethodAsMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._saveEvaluationMethodAsMenuItem.Text = "Save Evaluation &Method As..."
        '
        '_separatorFile3
        '
        Me._separatorFile3.Name = "_separatorFile3"
        Me._separatorFile3.Size = New System.Drawing.Size(223, 6)
        '
        '_printMenuItem
        '
        Me._printMenuItem.Image = My.Resources.Resources.printer
        Me._printMenuItem.Name = "_printMenuItem"
        Me._printMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me._printMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._printMenuItem.Text = "&Print..."
        '
        '_separatorFile4
        '
        Me._separatorFile4.Name = "_separatorFile4"
        Me._separatorFile4.Size = New System.Drawing.Size(223, 6)
        '
        '_auditTrailMenuItem
        '
        Me._auditTrailMenuItem.Name = "_auditTrailMenuItem"
        Me._auditTrailMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._auditTrailMenuItem.Text = "A&udit Trail..."
        '
        '_propertiesMenuItem
        '
        Me._propertiesMenuItem.Name = "_propertiesMenuItem"
        Me._propertiesMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._propertiesMenuItem.Text = "P&roperties..."
        '
        '_separatorFile5
        '
        Me._separatorFile5.Name = "_separatorFile5"
        Me._separatorFile5.Size = New System.Drawing.Size(223, 6)
        '
        '_exportMenuItem
        '
        Me._exportMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._exportResultsToExcelMenuItem, Me._exportResultsToXMLMenuItem, Me._exportReportPointTableMenuItem})
        Me._exportMenuItem.Name = "_exportMenuItem"
        Me._exportMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._exportMenuItem.Text = "Expor&t"
        '
        '_exportResultsToExcelMenuItem
        '
        Me._exportResultsToExcelMenuItem.Name = "_exportResultsToExcelMenuItem"
        Me._exportResultsToExcelMenuItem.Size = New System.Drawing.Size(172, 22)
        Me._exportResultsToExcelMenuItem.Text = "Results To &Excel..."
        '
        '_exportResultsToXMLMenuItem
        '
        Me._exportResultsToXMLMenuItem.Name = "_exportResultsToXMLMenuItem"
        Me._exportResultsToXMLMenuItem.Size = New System.Drawing.Size(172, 22)
        Me._exportResultsToXMLMenuItem.Text = "Results to &XML..."
        '
        '_exportReportPointTableMenuItem
        '
        Me._exportReportPointTableMenuItem.Name = "_exportReportPointTableMenuItem"
        Me._exportReportPointTableMenuItem.Size = New System.Drawing.Size(172, 22)
        Me._exportReportPointTableMenuItem.Text = "&Report Point Table"
        '
        '_separatorFile6
        '
        Me._separatorFile6.Name = "_separatorFile6"
        Me._separatorFile6.Size = New System.Drawing.Size(223, 6)
        '
        '_publishedProceduresMenuItem
        '
        Me._publishedProceduresMenuItem.Name = "_publishedProceduresMenuItem"
        Me._publishedProceduresMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._publishedProceduresMenuItem.Text = "Pu&blished Procedures..."
        '
        '_separatorAfterPublishedProceduresMenuItem
        '
        Me._separatorAfterPublishedProceduresMenuItem.Name = "_separatorAfterPublishedProceduresMenuItem"
        Me._separatorAfterPublishedProceduresMenuItem.Size = New System.Drawing.Size(223, 6)
        '
        '_recentFileList1MenuItem
        '
        Me._recentFileList1MenuItem.Name = "_recentFileList1MenuItem"
        Me._recentFileList1MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList1MenuItem.Text = "1"
        '
        '_recentFileList2MenuItem
        '
        Me._recentFileList2MenuItem.Name = "_recentFileList2MenuItem"
        Me._recentFileList2MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList2MenuItem.Text = "2"
        '
        '_recentFileList3MenuItem
        '
        Me._recentFileList3MenuItem.Name = "_recentFileList3MenuItem"
        Me._recentFileList3MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList3MenuItem.Text = "3"
        '
        '_recentFileList4MenuItem
        '
        Me._recentFileList4MenuItem.Name = "_recentFileList4MenuItem"
        Me._recentFileList4MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList4MenuItem.Text = "4"
        '
        '_recentFileList5MenuItem
        '
        Me._recentFileList5MenuItem.Name = "_recentFileList5MenuItem"
        Me._recentFileList5MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList5MenuItem.Text = "5"
        '
        '_recentFileList6MenuItem
        '
        Me._recentFileList6MenuItem.Name = "_recentFileList6MenuItem"
        Me._recentFileList6MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList6MenuItem.Text = "6"
        '
        '_recentFileList7MenuItem
        '
        Me._recentFileList7MenuItem.Name = "_recentFileList7MenuItem"
        Me._recentFileList7MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList7MenuItem.Text = "7"
        '
        '_recentFileList8MenuItem
        '
        Me._recentFileList8MenuItem.Name = "_recentFileList8MenuItem"
        Me._recentFileList8MenuItem.Size = New System.Drawing.Size(226, 22)
        Me._recentFileList8MenuItem.Text = "8"
        '
        '_exitMenuItem
        '
        Me._exitMenuItem.Name = "_exitMenuItem"
        Me._exitMenuItem.Size = New System.Drawing.Size(226, 22)
        Me._exitMenuItem.Text = "E&xit"
        '
        '_evaluationPopUpMenuItem
        '
        Me._evaluationPopUpMenuItem.Name = "_evaluationPopUpMenuItem"
        Me._evaluationPopUpMenuItem.Size = New System.Drawing.Size(74, 20)
        Me._evaluationPopUpMenuItem.Text = "&Evaluation"
        '
        '_toolsPopUpMenuItem
        '
        Me._toolsPopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._customReportPointsMenuItem, Me._keywordTableMenuItem, Me._modelsMenuItem, Me._separatorBeforeKineticsSummary, Me._kineticsSummaryMenuItem, Me._separatorBeforePreferencesMenuItem, Me._preferencesMenuItem})
        Me._toolsPopUpMenuItem.Name = "_toolsPopUpMenuItem"
        Me._toolsPopUpMenuItem.Size = New System.Drawing.Size(48, 20)
        Me._toolsPopUpMenuItem.Text = "&Tools"
        '
        '_customReportPointsMenuItem
        '
        Me._customReportPointsMenuItem.Name = "_customReportPointsMenuItem"
        Me._customReportPointsMenuItem.Size = New System.Drawing.Size(208, 22)
        Me._customReportPointsMenuItem.Text = "Custom Report Points..."
        '
        '_keywordTableMenuItem
        '
        Me._keywordTableMenuItem.Image = My.Resources.Resources.keywordTable
        Me._keywordTableMenuItem.Name = "_keywordTableMenuItem"
        Me._keywordTableMenuItem.Size = New System.Drawing.Size(208, 22)
        Me._keywordTableMenuItem.Text = "Keyword Table..."
        '
        '_modelsMenuItem
        '
        Me._modelsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._kineticsModelMenuItem, Me._affinityModelMenuItem})
        Me._modelsMenuItem.Name = "_modelsMenuItem"
        Me._modelsMenuItem.Size = New System.Drawing.Size(208, 22)
        Me._modelsMenuItem.Text = "Models"
        '
        '_kineticsModelMenuItem
        '
        Me._kineticsModelMenuItem.Name = "_kineticsModelMenuItem"
        Me._kineticsModelMenuItem.Size = New System.Drawing.Size(124, 22)
        Me._kineticsModelMenuItem.Text = "Kinetics..."
        '
        '_affinityModelMenuItem
        '
        Me._affinityModelMenuItem.Name = "_affinityModelMenuItem"
        Me._affinityModelMenuItem.Size = New System.Drawing.Size(124, 22)
        Me._affinityModelMenuItem.Text = "Affinity..."
        '
        '_separatorBeforeKineticsSummary
        '
        Me._separatorBeforeKineticsSummary.Name = "_separatorBeforeKineticsSummary"
        Me._separatorBeforeKineticsSummary.Size = New System.Drawing.Size(205, 6)
        '
        '_kineticsSummaryMenuItem
        '
        Me._kineticsSummaryMenuItem.Image = My.Resources.Resources.kineticsSummaryProduct
        Me._kineticsSummaryMenuItem.Name = "_kineticsSummaryMenuItem"
        Me._kineticsSummaryMenuItem.Size = New System.Drawing.Size(208, 22)
        Me._kineticsSummaryMenuItem.Text = "&Kinetics Summary"
        '
        '_separatorBeforePreferencesMenuItem
        '
        Me._separatorBeforePreferencesMenuItem.Name = "_separatorBeforePreferencesMenuItem"
        Me._separatorBeforePreferencesMenuItem.Size = New System.Drawing.Size(205, 6)
        '
        '_preferencesMenuItem
        '
        Me._preferencesMenuItem.Name = "_preferencesMenuItem"
        Me._preferencesMenuItem.Size = New System.Drawing.Size(208, 22)
        Me._preferencesMenuItem.Text = "&Preferences..."
        '
        '_windowPopUpMenuItem
        '
        Me._windowPopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._tileHorizontallyMenuItem, Me._tileVerticallyMenuItem, Me._cascadeMenuItem, Me._arrangeIconsMenuItem, Me._closeAllToolStripMenuItem})
        Me._windowPopUpMenuItem.Name = "_windowPopUpMenuItem"
        Me._windowPopUpMenuItem.Size = New System.Drawing.Size(63, 20)
        Me._windowPopUpMenuItem.Text = "&Window"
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
        Me._helpPopUpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._helpContentsMenuItem, Me._helpIndexMenuItem, Me._helpOnMenuItem, Me._separatorHelp, Me._aboutMenuItem})
        Me._helpPopUpMenuItem.Name = "_helpPopUpMenuItem"
        Me._helpPopUpMenuItem.Size = New System.Drawing.Size(44, 20)
        Me._helpPopUpMenuItem.Text = "&Help"
        '
        '_helpContentsMenuItem
        '
        Me._helpContentsMenuItem.Name = "_helpContentsMenuItem"
        Me._helpContentsMenuItem.Size = New System.Drawing.Size(186, 22)
        Me._helpContentsMenuItem.Text = "&Contents..."
        '
        '_helpIndexMenuItem
        '
        Me._helpIndexMenuItem.Name = "_helpIndexMenuItem"
        Me._helpIndexMenuItem.Size = New System.Drawing.Size(186, 22)
        Me._helpIndexMenuItem.Text = "&Index..."
        '
        '_helpOnMenuItem
        '
        Me._helpOnMenuItem.Name = "_helpOnMenuItem"
        Me._helpOnMenuItem.Size = New System.Drawing.Size(186, 22)
        Me._helpOnMenuItem.Text = "Help &on Current Item"
        '
        '_separatorHelp
        '
        Me._separatorHelp.Name = "_separatorHelp"
        Me._separatorHelp.Size = New System.Drawing.Size(183, 6)
        '
        '_aboutMenuItem
        '
        Me._aboutMenuItem.Name = "_aboutMenuItem"
        Me._aboutMenuItem.Size = New System.Drawing.Size(186, 22)
        Me._aboutMenuItem.Text = "&About..."
        '
        '_statusBar
        '
        Me._statusBar.Location = New System.Drawing.Point(0, 499)
        Me._statusBar.Name = "_statusBar"
        Me._statusBar.ShowPanels = True
        Me._statusBar.Size = New System.Drawing.Size(856, 22)
        Me._statusBar.TabIndex = 12
        '
        '_navigationPanel
        '
        Me._navigationPanel.BackColor = System.Drawing.SystemColors.Control
        Me._navigationPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._navigationPanel.Location = New System.Drawing.Point(37, 24)
        Me._navigationPanel.Name = "_navigationPanel"
        Me._navigationPanel.Size = New System.Drawing.Size(214, 475)
        Me._navigationPanel.TabIndex = 8
        '
        '_minimizedPanel
        '
        Me._minimizedPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._minimizedPanel.Location = New System.Drawing.Point(0, 24)
        Me._minimizedPanel.Name = "_minimizedPanel"
        Me._minimizedPanel.Size = New System.Drawing.Size(37, 475)
        Me._minimizedPanel.TabIndex = 14
        Me._minimizedPanel.Visible = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(856, 521)
        Me.Controls.Add(Me._navigationPanel)
        Me.Controls.Add(Me._minimizedPanel)
        Me.Controls.Add(Me._statusBar)
        Me.Controls.Add(Me._mainMenu)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me._mainMenu
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Solrato S200 Evaluation"
        Me._mainMenu.ResumeLayout(False)
        Me._mainMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _recentFileList5MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList6MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList7MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _recentFileList8MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _separatorBeforeKineticsSummary As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _kineticsSummaryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _closeAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _minimizedPanel As Solrato.S200.Evaluation.Main.MinimizedPanel

End Class
