<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NavigationPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NavigationPanel))
        Me._editRemoveButtonToolStrip = New System.Windows.Forms.ToolStrip
        Me._removeToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._removeDisabledToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._editToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._editDisabledToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._popUpBaseMenu = New System.Windows.Forms.ContextMenuStrip
        Me._treeviewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._treeview = New System.Windows.Forms.TreeView
        Me._rightPanel = New System.Windows.Forms.Panel
        Me._toolStripsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._dataPanel = New System.Windows.Forms.Panel
        Me._solventCorrectionButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._keywordTableButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._openButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._appendButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._dataHeader = New Global.Solrato.S200.Evaluation.Main.CollapsableHeader
        Me._inspectionPanel = New System.Windows.Forms.Panel
        Me._inspectionHeader = New Global.Solrato.S200.Evaluation.Main.CollapsableHeader
        Me._reportPointTableButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._qcPlotButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._sensorgramButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._evaluationPanel = New System.Windows.Forms.Panel
        Me._evaluationHeader = New Global.Solrato.S200.Evaluation.Main.CollapsableHeader
        Me._thermodynamicsButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._bindingLevelScreenButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._cleanScreenButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._affinityInSolutionButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._affinityButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._kineticsButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._resultPlotButton = New Global.Solrato.S200.Evaluation.Main.ToolsButton
        Me._explorerPanel = New System.Windows.Forms.Panel
        Me._explorerHeader = New Global.Solrato.S200.Evaluation.Main.CollapsableHeader
        Me._pinToolStrip = New Global.Solrato.S200.Evaluation.Main.ExtendedToolStrip
        Me._minimizeButton = New System.Windows.Forms.ToolStripButton
        Me._collapseAllButton = New System.Windows.Forms.ToolStripButton
        Me._saveButton = New System.Windows.Forms.ToolStripButton
        Me._printButton = New System.Windows.Forms.ToolStripButton
        Me._transparentPanel = New Global.Solrato.S200.Evaluation.Main.TransparentPanel
        Me._editRemoveButtonToolStrip.SuspendLayout()
        Me._dataPanel.SuspendLayout()
        Me._inspectionPanel.SuspendLayout()
        Me._evaluationPanel.SuspendLayout()
        Me._explorerPanel.SuspendLayout()
        Me._pinToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_editRemoveButtonToolStrip
        '
        Me._editRemoveButtonToolStrip.AutoSize = False
        Me._editRemoveButtonToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._editRemoveButtonToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._removeToolStripButton, Me._removeDisabledToolStripButton, Me._editToolStripButton, Me._editDisabledToolStripButton})
        Me._editRemoveButtonToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me._editRemoveButtonToolStrip.Location = New System.Drawing.Point(0, 32)
        Me._editRemoveButtonToolStrip.Name = "_editRemoveButtonToolStrip"
        Me._editRemoveButtonToolStrip.Size = New System.Drawing.Size(213, 30)
        Me._editRemoveButtonToolStrip.TabIndex = 1
        Me._editRemoveButtonToolStrip.Text = "ToolStrip2"
        '
        '_removeToolStripButton
        '
        Me._removeToolStripButton.Image = CType(resources.GetObject("_removeToolStripButton.Image"), System.Drawing.Image)
        Me._removeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._removeToolStripButton.Margin = New System.Windows.Forms.Padding(0, 4, 0, 2)
        Me._removeToolStripButton.Name = "_removeToolStripButton"
        Me._removeToolStripButton.Size = New System.Drawing.Size(70, 24)
        Me._removeToolStripButton.Text = "Remove"
        '
        '_removeDisabledToolStripButton
        '
        Me._removeDisabledToolStripButton.Image = CType(resources.GetObject("_removeDisabledToolStripButton.Image"), System.Drawing.Image)
        Me._removeDisabledToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._removeDisabledToolStripButton.Margin = New System.Windows.Forms.Padding(0, 4, 0, 2)
        Me._removeDisabledToolStripButton.Name = "_removeDisabledToolStripButton"
        Me._removeDisabledToolStripButton.Size = New System.Drawing.Size(70, 24)
        Me._removeDisabledToolStripButton.Text = "Remove"
        '
        '_editToolStripButton
        '
        Me._editToolStripButton.Image = CType(resources.GetObject("_editToolStripButton.Image"), System.Drawing.Image)
        Me._editToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._editToolStripButton.Margin = New System.Windows.Forms.Padding(0, 4, 0, 2)
        Me._editToolStripButton.Name = "_editToolStripButton"
        Me._editToolStripButton.Size = New System.Drawing.Size(47, 24)
        Me._editToolStripButton.Text = "Edit"
        '
        '_editDisabledToolStripButton
        '
        Me._editDisabledToolStripButton.Image = CType(resources.GetObject("_editDisabledToolStripButton.Image"), System.Drawing.Image)
        Me._editDisabledToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._editDisabledToolStripButton.Margin = New System.Windows.Forms.Padding(0, 4, 0, 2)
        Me._editDisabledToolStripButton.Name = "_editDisabledToolStripButton"
        Me._editDisabledToolStripButton.Size = New System.Drawing.Size(47, 20)
        Me._editDisabledToolStripButton.Text = "Edit"
        '
        '_treeviewImageList
        '
        Me._treeviewImageList.ImageStream = CType(resources.GetObject("_treeviewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._treeviewImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._treeviewImageList.Images.SetKeyName(0, "")
        Me._treeviewImageList.Images.SetKeyName(1, "")
        '
        '_treeview
        '
        Me._treeview.BackColor = System.Drawing.SystemColors.Window
        Me._treeview.ContextMenuStrip = Me._popUpBaseMenu
        Me._treeview.Dock = System.Windows.Forms.DockStyle.Fill
        Me._treeview.HideSelection = False
        Me._treeview.ImageIndex = 0
        Me._treeview.ImageList = Me._treeviewImageList
        Me._treeview.LabelEdit = True
        Me._treeview.Location = New System.Drawing.Point(0, 62)
        Me._treeview.Name = "_treeview"
        Me._treeview.SelectedImageIndex = 0
        Me._treeview.ShowRootLines = False
        Me._treeview.Size = New System.Drawing.Size(213, 322)
        Me._treeview.TabIndex = 2
        '
        '_rightPanel
        '
        Me._rightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._rightPanel.Location = New System.Drawing.Point(213, 0)
        Me._rightPanel.Name = "_rightPanel"
        Me._rightPanel.Size = New System.Drawing.Size(5, 1245)
        Me._rightPanel.TabIndex = 4
        '
        '_toolStripsImageList
        '
        Me._toolStripsImageList.ImageStream = CType(resources.GetObject("_toolStripsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._toolStripsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._toolStripsImageList.Images.SetKeyName(0, "Explorer.ico")
        '
        '_dataPanel
        '
        Me._dataPanel.BackColor = System.Drawing.SystemColors.Control
        Me._dataPanel.Controls.Add(Me._solventCorrectionButton)
        Me._dataPanel.Controls.Add(Me._keywordTableButton)
        Me._dataPanel.Controls.Add(Me._openButton)
        Me._dataPanel.Controls.Add(Me._appendButton)
        Me._dataPanel.Controls.Add(Me._dataHeader)
        Me._dataPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._dataPanel.Location = New System.Drawing.Point(0, 26)
        Me._dataPanel.Name = "_dataPanel"
        Me._dataPanel.Size = New System.Drawing.Size(213, 246)
        Me._dataPanel.TabIndex = 1
        '
        '_solventCorrectionButton
        '
        Me._solventCorrectionButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._solventCorrectionButton.ButtonText = "Solvent Correction"
        Me._solventCorrectionButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._solventCorrectionButton.Location = New System.Drawing.Point(9, 185)
        Me._solventCorrectionButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._solventCorrectionButton.Name = "_solventCorrectionButton"
        Me._solventCorrectionButton.Size = New System.Drawing.Size(200, 43)
        Me._solventCorrectionButton.TabIndex = 4
        '
        '_keywordTableButton
        '
        Me._keywordTableButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._keywordTableButton.ButtonText = "Keyword Table"
        Me._keywordTableButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._keywordTableButton.Location = New System.Drawing.Point(9, 136)
        Me._keywordTableButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._keywordTableButton.Name = "_keywordTableButton"
        Me._keywordTableButton.Size = New System.Drawing.Size(200, 43)
        Me._keywordTableButton.TabIndex = 3
        '
        '_openButton
        '
        Me._openButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._openButton.ButtonImage = My.Resources.Resources.open
        Me._openButton.ButtonText = "Open..."
        Me._openButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._openButton.Location = New System.Drawing.Point(9, 38)
        Me._openButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._openButton.Name = "_openButton"
        Me._openButton.Size = New System.Drawing.Size(200, 43)
        Me._openButton.TabIndex = 1
        '
        '_appendButton
        '
        Me._appendButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._appendButton.ButtonImage = My.Resources.Resources.open
        Me._appendButton.ButtonText = "Append..."
        Me._appendButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._appendButton.Location = New System.Drawing.Point(9, 87)
        Me._appendButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._appendButton.Name = "_appendButton"
        Me._appendButton.Size = New System.Drawing.Size(200, 43)
        Me._appendButton.TabIndex = 2
        '
        '_dataHeader
        '
        Me._dataHeader.BackColor = System.Drawing.Color.Moccasin
        Me._dataHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me._dataHeader.Expanded = True
        Me._dataHeader.Fill = False
        Me._dataHeader.Location = New System.Drawing.Point(0, 0)
        Me._dataHeader.Name = "_dataHeader"
        Me._dataHeader.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me._dataHeader.Size = New System.Drawing.Size(213, 32)
        Me._dataHeader.TabIndex = 0
        Me._dataHeader.Title = "Data"
        '
        '_inspectionPanel
        '
        Me._inspectionPanel.BackColor = System.Drawing.SystemColors.Control
        Me._inspectionPanel.Controls.Add(Me._inspectionHeader)
        Me._inspectionPanel.Controls.Add(Me._reportPointTableButton)
        Me._inspectionPanel.Controls.Add(Me._qcPlotButton)
        Me._inspectionPanel.Controls.Add(Me._sensorgramButton)
        Me._inspectionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._inspectionPanel.Location = New System.Drawing.Point(0, 272)
        Me._inspectionPanel.Name = "_inspectionPanel"
        Me._inspectionPanel.Size = New System.Drawing.Size(213, 197)
        Me._inspectionPanel.TabIndex = 2
        '
        '_inspectionHeader
        '
        Me._inspectionHeader.BackColor = System.Drawing.Color.Moccasin
        Me._inspectionHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me._inspectionHeader.Expanded = False
        Me._inspectionHeader.Fill = False
        Me._inspectionHeader.Location = New System.Drawing.Point(0, 0)
        Me._inspectionHeader.Name = "_inspectionHeader"
        Me._inspectionHeader.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me._inspectionHeader.Size = New System.Drawing.Size(213, 32)
        Me._inspectionHeader.TabIndex = 0
        Me._inspectionHeader.Title = "Inspection"
        '
        '_reportPointTableButton
        '
        Me._reportPointTableButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._reportPointTableButton.ButtonText = "Report Point Table"
        Me._reportPointTableButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reportPointTableButton.Location = New System.Drawing.Point(9, 136)
        Me._reportPointTableButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._reportPointTableButton.Name = "_reportPointTableButton"
        Me._reportPointTableButton.Size = New System.Drawing.Size(200, 43)
        Me._reportPointTableButton.TabIndex = 3
        '
        '_qcPlotButton
        '
        Me._qcPlotButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._qcPlotButton.ButtonText = "QC Plot"
        Me._qcPlotButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._qcPlotButton.Location = New System.Drawing.Point(9, 87)
        Me._qcPlotButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._qcPlotButton.Name = "_qcPlotButton"
        Me._qcPlotButton.Size = New System.Drawing.Size(200, 43)
        Me._qcPlotButton.TabIndex = 2
        '
        '_sensorgramButton
        '
        Me._sensorgramButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._sensorgramButton.ButtonText = "Sensorgram"
        Me._sensorgramButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensorgramButton.Location = New System.Drawing.Point(9, 38)
        Me._sensorgramButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._sensorgramButton.Name = "_sensorgramButton"
        Me._sensorgramButton.Size = New System.Drawing.Size(200, 43)
        Me._sensorgramButton.TabIndex = 1
        '
        '_evaluationPanel
        '
        Me._evaluationPanel.BackColor = System.Drawing.SystemColors.Control
        Me._evaluationPanel.Controls.Add(Me._evaluationHeader)
        Me._evaluationPanel.Controls.Add(Me._thermodynamicsButton)
        Me._evaluationPanel.Controls.Add(Me._bindingLevelScreenButton)
        Me._evaluationPanel.Controls.Add(Me._cleanScreenButton)
        Me._evaluationPanel.Controls.Add(Me._affinityInSolutionButton)
        Me._evaluationPanel.Controls.Add(Me._affinityButton)
        Me._evaluationPanel.Controls.Add(Me._kineticsButton)
        Me._evaluationPanel.Controls.Add(Me._resultPlotButton)
        Me._evaluationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._evaluationPanel.Location = New System.Drawing.Point(0, 469)
        Me._evaluationPanel.Name = "_evaluationPanel"
        Me._evaluationPanel.Size = New System.Drawing.Size(213, 392)
        Me._evaluationPanel.TabIndex = 3
        '
        '_evaluationHeader
        '
        Me._evaluationHeader.BackColor = System.Drawing.Color.Moccasin
        Me._evaluationHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me._evaluationHeader.Expanded = False
        Me._evaluationHeader.Fill = False
        Me._evaluationHeader.Location = New System.Drawing.Point(0, 0)
        Me._evaluationHeader.Name = "_evaluationHeader"
        Me._evaluationHeader.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me._evaluationHeader.Size = New System.Drawing.Size(213, 32)
        Me._evaluationHeader.TabIndex = 0
        Me._evaluationHeader.Title = "Evaluation"
        '
        '_thermodynamicsButton
        '
        Me._thermodynamicsButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._thermodynamicsButton.ButtonText = "Thermodynamics"
        Me._thermodynamicsButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._thermodynamicsButton.Location = New System.Drawing.Point(9, 332)
        Me._thermodynamicsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._thermodynamicsButton.Name = "_thermodynamicsButton"
        Me._thermodynamicsButton.Size = New System.Drawing.Size(200, 43)
        Me._thermodynamicsButton.TabIndex = 7
        '
        '_bindingLevelScreenButton
        '
        Me._bindingLevelScreenButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._bindingLevelScreenButton.ButtonText = "Binding Level Screen"
        Me._bindingLevelScreenButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._bindingLevelScreenButton.Location = New System.Drawing.Point(9, 283)
        Me._bindingLevelScreenButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._bindingLevelScreenButton.Name = "_bindingLevelScreenButton"
        Me._bindingLevelScreenButton.Size = New System.Drawing.Size(200, 43)
        Me._bindingLevelScreenButton.TabIndex = 6
        '
        '_cleanScreenButton
        '
        Me._cleanScreenButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._cleanScreenButton.ButtonText = "Clean Screen"
        Me._cleanScreenButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cleanScreenButton.Location = New System.Drawing.Point(9, 234)
        Me._cleanScreenButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._cleanScreenButton.Name = "_cleanScreenButton"
        Me._cleanScreenButton.Size = New System.Drawing.Size(200, 43)
        Me._cleanScreenButton.TabIndex = 5
        '
        '_affinityInSolutionButton
        '
        Me._affinityInSolutionButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._affinityInSolutionButton.ButtonText = "Affinity In Solution"
        Me._affinityInSolutionButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._affinityInSolutionButton.Location = New System.Drawing.Point(9, 185)
        Me._affinityInSolutionButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._affinityInSolutionButton.Name = "_affinityInSolutionButton"
        Me._affinityInSolutionButton.Size = New System.Drawing.Size(200, 43)
        Me._affinityInSolutionButton.TabIndex = 4
        '
        '_affinityButton
        '
        Me._affinityButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._affinityButton.ButtonText = "Affinity"
        Me._affinityButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._affinityButton.Location = New System.Drawing.Point(9, 136)
        Me._affinityButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._affinityButton.Name = "_affinityButton"
        Me._affinityButton.Size = New System.Drawing.Size(200, 43)
        Me._affinityButton.TabIndex = 3
        '
        '_kineticsButton
        '
        Me._kineticsButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._kineticsButton.ButtonText = "Kinetics"
        Me._kineticsButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._kineticsButton.Location = New System.Drawing.Point(9, 87)
        Me._kineticsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._kineticsButton.Name = "_kineticsButton"
        Me._kineticsButton.Size = New System.Drawing.Size(200, 43)
        Me._kineticsButton.TabIndex = 2
        '
        '_resultPlotButton
        '
        Me._resultPlotButton.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me._resultPlotButton.ButtonText = "Result Plot"
        Me._resultPlotButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._resultPlotButton.Location = New System.Drawing.Point(9, 38)
        Me._resultPlotButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._resultPlotButton.Name = "_resultPlotButton"
        Me._resultPlotButton.Size = New System.Drawing.Size(200, 43)
        Me._resultPlotButton.TabIndex = 1
        '
        '_explorerPanel
        '
        Me._explorerPanel.BackColor = System.Drawing.SystemColors.Control
        Me._explorerPanel.Controls.Add(Me._treeview)
        Me._explorerPanel.Controls.Add(Me._editRemoveButtonToolStrip)
        Me._explorerPanel.Controls.Add(Me._explorerHeader)
        Me._explorerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._explorerPanel.Location = New System.Drawing.Point(0, 861)
        Me._explorerPanel.Name = "_explorerPanel"
        Me._explorerPanel.Size = New System.Drawing.Size(213, 384)
        Me._explorerPanel.TabIndex = 8
        '
        '_explorerHeader
        '
        Me._explorerHeader.BackColor = System.Drawing.Color.Moccasin
        Me._explorerHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me._explorerHeader.Expanded = True
        Me._explorerHeader.Fill = True
        Me._explorerHeader.Location = New System.Drawing.Point(0, 0)
        Me._explorerHeader.Name = "_explorerHeader"
        Me._explorerHeader.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me._explorerHeader.Size = New System.Drawing.Size(213, 32)
        Me._explorerHeader.TabIndex = 0
        Me._explorerHeader.Title = "Evaluation Explorer"
        '
        '_pinToolStrip
        '
        Me._pinToolStrip.BackColor = System.Drawing.SystemColors.Control
        Me._pinToolStrip.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pinToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._pinToolStrip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._pinToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._minimizeButton, Me._collapseAllButton, Me._saveButton, Me._printButton})
        Me._pinToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me._pinToolStrip.Location = New System.Drawing.Point(0, 0)
        Me._pinToolStrip.Name = "_pinToolStrip"
        Me._pinToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me._pinToolStrip.Size = New System.Drawing.Size(213, 26)
        Me._pinToolStrip.TabIndex = 0
        Me._pinToolStrip.Text = "ToolStrip1"
        '
        '_minimizeButton
        '
        Me._minimizeButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._minimizeButton.AutoSize = False
        Me._minimizeButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._minimizeButton.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._minimizeButton.Image = CType(resources.GetObject("_minimizeButton.Image"), System.Drawing.Image)
        Me._minimizeButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._minimizeButton.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me._minimizeButton.Name = "_minimizeButton"
        Me._minimizeButton.Size = New System.Drawing.Size(24, 24)
        Me._minimizeButton.Text = "<"
        Me._minimizeButton.ToolTipText = "Minimize the Navigation Panel"
        '
        '_collapseAllButton
        '
        Me._collapseAllButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._collapseAllButton.AutoToolTip = False
        Me._collapseAllButton.Image = My.Resources.Resources.Collapse_black
        Me._collapseAllButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._collapseAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._collapseAllButton.Margin = New System.Windows.Forms.Padding(0, 1, 8, 2)
        Me._collapseAllButton.Name = "_collapseAllButton"
        Me._collapseAllButton.Size = New System.Drawing.Size(89, 23)
        Me._collapseAllButton.Text = "Collapse All"
        Me._collapseAllButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._collapseAllButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        '_saveButton
        '
        Me._saveButton.AutoSize = False
        Me._saveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._saveButton.Image = CType(resources.GetObject("_saveButton.Image"), System.Drawing.Image)
        Me._saveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveButton.Margin = New System.Windows.Forms.Padding(5, 1, 0, 2)
        Me._saveButton.Name = "_saveButton"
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
        Me._printButton.Margin = New System.Windows.Forms.Padding(4, 1, 0, 2)
        Me._printButton.Name = "_printButton"
        Me._printButton.Size = New System.Drawing.Size(25, 22)
        Me._printButton.Tag = "PrintButton"
        Me._printButton.ToolTipText = "Print"
        '
        '_transparentPanel
        '
        Me._transparentPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._transparentPanel.Location = New System.Drawing.Point(3, 753)
        Me._transparentPanel.Name = "_transparentPanel"
        Me._transparentPanel.Size = New System.Drawing.Size(95, 471)
        Me._transparentPanel.TabIndex = 5
        '
        'NavigationPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me._explorerPanel)
        Me.Controls.Add(Me._evaluationPanel)
        Me.Controls.Add(Me._inspectionPanel)
        Me.Controls.Add(Me._dataPanel)
        Me.Controls.Add(Me._pinToolStrip)
        Me.Controls.Add(Me._transparentPanel)
        Me.Controls.Add(Me._rightPanel)
        Me.Name = "NavigationPanel"
        Me.Size = New System.Drawing.Size(218, 1245)
        Me._editRemoveButtonToolStrip.ResumeLayout(False)
        Me._editRemoveButtonToolStrip.PerformLayout()
        Me._dataPanel.ResumeLayout(False)
        Me._inspectionPanel.ResumeLayout(False)
        Me._evaluationPanel.ResumeLayout(False)
        Me._explorerPanel.ResumeLayout(False)
        Me._pinToolStrip.ResumeLayout(False)
        Me._pinToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _editRemoveButtonToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _removeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _editToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _removeDisabledToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _editDisabledToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _popUpBaseMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents _treeviewImageList As System.Windows.Forms.ImageList
    Private WithEvents _treeview As System.Windows.Forms.TreeView
    Friend WithEvents _rightPanel As System.Windows.Forms.Panel
    Friend WithEvents _toolStripsImageList As System.Windows.Forms.ImageList
    Private WithEvents _transparentPanel As Solrato.S200.Evaluation.Main.TransparentPanel
    Private WithEvents _dataPanel As System.Windows.Forms.Panel
    Private WithEvents _dataHeader As CollapsableHeader
    Private WithEvents _inspectionPanel As System.Windows.Forms.Panel
    Private WithEvents _inspectionHeader As CollapsableHeader
    Private WithEvents _evaluationPanel As System.Windows.Forms.Panel
    Private WithEvents _evaluationHeader As CollapsableHeader
    Private WithEvents _explorerPanel As System.Windows.Forms.Panel
    Private WithEvents _explorerHeader As CollapsableHeader
    Private WithEvents _sensorgramButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _solventCorrectionButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _keywordTableButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _appendButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _qcPlotButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _reportPointTableButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _openButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _thermodynamicsButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _bindingLevelScreenButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _cleanScreenButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _affinityInSolutionButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _affinityButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _kineticsButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _resultPlotButton As Solrato.S200.Evaluation.Main.ToolsButton
    Private WithEvents _minimizeButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _collapseAllButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _pinToolStrip As Solrato.S200.Evaluation.Main.ExtendedToolStrip
    Private WithEvents _saveButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _printButton As System.Windows.Forms.ToolStripButton
End Class
