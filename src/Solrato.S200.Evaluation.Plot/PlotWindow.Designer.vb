Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Imports AxBchartLib
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.X100.SharedModules.Splitter
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms.Grid

Partial Class PlotWindow
	Inherits MDIChildBaseForm

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	<DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(PlotWindow))
		Dim GridBaseStyle1 As New GridBaseStyle()
		Dim GridBaseStyle2 As New GridBaseStyle()
		Dim GridBaseStyle3 As New GridBaseStyle()
		Dim GridBaseStyle4 As New GridBaseStyle()
		Dim GridBaseStyle5 As New GridBaseStyle()
		Dim GridBaseStyle6 As New GridBaseStyle()
		Dim GridBaseStyle7 As New GridBaseStyle()
		Dim GridBaseStyle8 As New GridBaseStyle()
		Dim GridBaseStyle9 As New GridBaseStyle()
		Dim GridBaseStyle10 As New GridBaseStyle()
		Dim GridBaseStyle11 As New GridBaseStyle()
		Dim GridBaseStyle12 As New GridBaseStyle()
		Me._itemPreviousNextPanel = New Panel()
		Me._toolMenuButton = New MenuButton()
		Me._variableValuesItemPreviousNext = New ItemPreviousNext()
		Me._cycleTypesItemPreviousNext = New ItemPreviousNext()
		Me._curveNamesItemPreviousNext = New ItemPreviousNext()
		Me._mainPanel = New Panel()
		Me._leftPanel = New Panel()
		Me._chartPanel = New Panel()
		Me._zoomLockCheckBox = New CheckBox()
		Me._bchart = New AxBchartLib.AxBchart()
		Me._horizontalSplitter = New SolratoSplitter()
		Me._bottomPanel = New Panel()
		Me._settingsTabControl = New TabControl()
		Me._reportPointAdjTabPage = New TabPage()
		Me.Panel1 = New Panel()
		Me._adjustmentInfoLabel = New Label()
		Me._mfAdjustmentPictureBox = New PictureBox()
		Me._afcAdjustmentPictureBox = New PictureBox()
		Me._captureAdjustmentPictureBox = New PictureBox()
		Me._mwAdjustmentPictureBox = New PictureBox()
		Me._blankSubtractionPictureBox = New PictureBox()
		Me._captureAdjustmentButton = New Button()
		Me._mwAdjustmentButton = New Button()
		Me._medianFilteringButton = New Button()
		Me._adjustmentForControlsButton = New Button()
		Me._blankSubtractionButton = New Button()
		Me._fitTabPage = New TabPage()
		Me._parametersPanel = New Panel()
		Me._parameterGridControl = New GridControl()
		Me._curveFitOptionsPanel = New Panel()
		Me._FitByColorCb = New CheckBox()
		Me._displayCurveParametersCb = New CheckBox()
		Me._fourParameterCb = New CheckBox()
		Me._linearCurveFitCb = New CheckBox()
		Me._turnOffCurveFitCb = New CheckBox()
		Me._rankingCutOffTabPage = New TabPage()
		Me._cutOffListControl = New CutOffListControl()
		Me._cutOffPanel = New Panel()
		Me._cutOffLevelLabel = New Label()
		Me._editCutOffButton = New Button()
		Me._cutOffResponseLabel = New Label()
		Me._autoCutOffPanel = New Panel()
		Me.Label2 = New Label()
		Me._noStDevLabel = New Label()
		Me.Label1 = New Label()
		Me._cutOffControlSamplesComboBox = New ComboBox()
		Me._manualCutOffRadioButton = New RadioButton()
		Me._autoCutOffRadioButton = New RadioButton()
		Me._rankingPanel = New Panel()
		Me._rankingGridPanel = New Panel()
		Me._rankingGridControl = New GridControl()
		Me._createDefaultRankingButton = New Button()
		Me._deleteRankingButton = New Button()
		Me._editRankingButton = New Button()
		Me._newRankingButton = New Button()
		Me._rankingModeGroupBox = New GroupBox()
		Me._cutOffRadioButton = New RadioButton()
		Me._rankingRadioButton = New RadioButton()
		Me._noneRadioButton = New RadioButton()
		Me._verticalSplitter = New SolratoSplitter()
		Me._valueGridPanel = New Panel()
		Me._valueGridControl = New GridControl()
		Me._footerPanel = New Panel()
		Me.modalFormFooter = New ModalFormFooterControl()
		Me._itemPreviousNextPanel.SuspendLayout()
		Me._mainPanel.SuspendLayout()
		Me._leftPanel.SuspendLayout()
		Me._chartPanel.SuspendLayout()
		CType(Me._bchart, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._bottomPanel.SuspendLayout()
		Me._settingsTabControl.SuspendLayout()
		Me._reportPointAdjTabPage.SuspendLayout()
		Me.Panel1.SuspendLayout()
		CType(Me._mfAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._afcAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._captureAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._mwAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._blankSubtractionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._fitTabPage.SuspendLayout()
		Me._parametersPanel.SuspendLayout()
		CType(Me._parameterGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._curveFitOptionsPanel.SuspendLayout()
		Me._rankingCutOffTabPage.SuspendLayout()
		Me._cutOffPanel.SuspendLayout()
		Me._autoCutOffPanel.SuspendLayout()
		Me._rankingPanel.SuspendLayout()
		Me._rankingGridPanel.SuspendLayout()
		CType(Me._rankingGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._rankingModeGroupBox.SuspendLayout()
		Me._valueGridPanel.SuspendLayout()
		CType(Me._valueGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._footerPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'_itemPreviousNextPanel
		'
		Me._itemPreviousNextPanel.Controls.Add(Me._toolMenuButton)
		Me._itemPreviousNextPanel.Controls.Add(Me._variableValuesItemPreviousNext)
		Me._itemPreviousNextPanel.Controls.Add(Me._cycleTypesItemPreviousNext)
		Me._itemPreviousNextPanel.Controls.Add(Me._curveNamesItemPreviousNext)
		Me._itemPreviousNextPanel.Dock = DockStyle.Top
		Me._itemPreviousNextPanel.Location = New Point(0, 0)
		Me._itemPreviousNextPanel.Name = "_itemPreviousNextPanel"
		Me._itemPreviousNextPanel.Size = New Size(1084, 24)
		Me._itemPreviousNextPanel.TabIndex = 3
		'
		'_toolMenuButton
		'
		Me._toolMenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._toolMenuButton.Caption = "Too&ls"
		Me._toolMenuButton.Location = New Point(1023, 0)
		Me._toolMenuButton.Menu = Nothing
		Me._toolMenuButton.Name = "_toolMenuButton"
		Me._toolMenuButton.Size = New Size(60, 23)
		Me._toolMenuButton.TabIndex = 16
		'
		'_variableValuesItemPreviousNext
		'
		Me._variableValuesItemPreviousNext.Location = New Point(432, 0)
		Me._variableValuesItemPreviousNext.Name = "_variableValuesItemPreviousNext"
		Me._variableValuesItemPreviousNext.Size = New Size(208, 24)
		Me._variableValuesItemPreviousNext.TabIndex = 15
		'
		'_cycleTypesItemPreviousNext
		'
		Me._cycleTypesItemPreviousNext.Location = New Point(216, 0)
		Me._cycleTypesItemPreviousNext.Name = "_cycleTypesItemPreviousNext"
		Me._cycleTypesItemPreviousNext.Size = New Size(216, 24)
		Me._cycleTypesItemPreviousNext.TabIndex = 4
		'
		'_curveNamesItemPreviousNext
		'
		Me._curveNamesItemPreviousNext.Location = New Point(0, 0)
		Me._curveNamesItemPreviousNext.Name = "_curveNamesItemPreviousNext"
		Me._curveNamesItemPreviousNext.Size = New Size(216, 24)
		Me._curveNamesItemPreviousNext.TabIndex = 3
		'
		'_mainPanel
		'
		Me._mainPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or (System.Windows.Forms.AnchorStyles.Bottom Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right))), System.Windows.Forms.AnchorStyles)
		Me._mainPanel.Controls.Add(Me._leftPanel)
		Me._mainPanel.Controls.Add(Me._verticalSplitter)
		Me._mainPanel.Controls.Add(Me._valueGridPanel)
		Me._mainPanel.Location = New Point(0, 24)
		Me._mainPanel.Name = "_mainPanel"
		Me._mainPanel.Size = New Size(1079, 599)
		Me._mainPanel.TabIndex = 18
		'
		'_leftPanel
		'
		Me._leftPanel.BorderStyle = BorderStyle.FixedSingle
		Me._leftPanel.Controls.Add(Me._chartPanel)
		Me._leftPanel.Controls.Add(Me._horizontalSplitter)
		Me._leftPanel.Controls.Add(Me._bottomPanel)
		Me._leftPanel.Dock = DockStyle.Fill
		Me._leftPanel.Location = New Point(0, 0)
		Me._leftPanel.Name = "_leftPanel"
		Me._leftPanel.Size = New Size(863, 599)
		Me._leftPanel.TabIndex = 20
		'
		'_chartPanel
		'
		Me._chartPanel.Controls.Add(Me._zoomLockCheckBox)
		Me._chartPanel.Controls.Add(Me._bchart)
		Me._chartPanel.Dock = DockStyle.Fill
		Me._chartPanel.Location = New Point(0, 0)
		Me._chartPanel.MinimumSize = New Size(400, 0)
		Me._chartPanel.Name = "_chartPanel"
		Me._chartPanel.Size = New Size(861, 391)
		Me._chartPanel.TabIndex = 17
		'
		'_zoomLockCheckBox
		'
		Me._zoomLockCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._zoomLockCheckBox.BackColor = SystemColors.Window
		Me._zoomLockCheckBox.Location = New Point(774, 1)
		Me._zoomLockCheckBox.Name = "_zoomLockCheckBox"
		Me._zoomLockCheckBox.Size = New Size(88, 16)
		Me._zoomLockCheckBox.TabIndex = 5
		Me._zoomLockCheckBox.Text = "&Zoom Lock"
		Me._zoomLockCheckBox.UseVisualStyleBackColor = False
		'
		'_bchart
		'
		Me._bchart.Dock = DockStyle.Fill
		Me._bchart.Location = New Point(0, 0)
		Me._bchart.MinimumSize = New Size(400, 100)
		Me._bchart.Name = "_bchart"
		Me._bchart.OcxState = CType(resources.GetObject("_bchart.OcxState"), System.Windows.Forms.AxHost.State)
		Me._bchart.Size = New Size(861, 391)
		Me._bchart.TabIndex = 0
		'
		'_horizontalSplitter
		'
		Me._horizontalSplitter.BorderStyle = SolratoSplitter.Border.Transparent
		Me._horizontalSplitter.Dock = DockStyle.Bottom
		Me._horizontalSplitter.Location = New Point(0, 391)
		Me._horizontalSplitter.Name = "_horizontalSplitter"
		Me._horizontalSplitter.Size = New Size(861, 6)
		Me._horizontalSplitter.TabIndex = 1
		Me._horizontalSplitter.TabStop = False
		'
		'_bottomPanel
		'
		Me._bottomPanel.Controls.Add(Me._settingsTabControl)
		Me._bottomPanel.Controls.Add(Me._cutOffListControl)
		Me._bottomPanel.Dock = DockStyle.Bottom
		Me._bottomPanel.Location = New Point(0, 397)
		Me._bottomPanel.Name = "_bottomPanel"
		Me._bottomPanel.Size = New Size(861, 200)
		Me._bottomPanel.TabIndex = 18
		'
		'_settingsTabControl
		'
		Me._settingsTabControl.Controls.Add(Me._reportPointAdjTabPage)
		Me._settingsTabControl.Controls.Add(Me._rankingCutOffTabPage)
		Me._settingsTabControl.Controls.Add(Me._fitTabPage)
		Me._settingsTabControl.Dock = DockStyle.Fill
		Me._settingsTabControl.Location = New Point(0, 63)
		Me._settingsTabControl.Name = "_settingsTabControl"
		Me._settingsTabControl.SelectedIndex = 0
		Me._settingsTabControl.Size = New Size(861, 137)
		Me._settingsTabControl.TabIndex = 0
		'
		'_reportPointAdjTabPage
		'
		Me._reportPointAdjTabPage.AutoScroll = True
		Me._reportPointAdjTabPage.Controls.Add(Me.Panel1)
		Me._reportPointAdjTabPage.Controls.Add(Me._mfAdjustmentPictureBox)
		Me._reportPointAdjTabPage.Controls.Add(Me._afcAdjustmentPictureBox)
		Me._reportPointAdjTabPage.Controls.Add(Me._captureAdjustmentPictureBox)
		Me._reportPointAdjTabPage.Controls.Add(Me._mwAdjustmentPictureBox)
		Me._reportPointAdjTabPage.Controls.Add(Me._blankSubtractionPictureBox)
		Me._reportPointAdjTabPage.Controls.Add(Me._captureAdjustmentButton)
		Me._reportPointAdjTabPage.Controls.Add(Me._mwAdjustmentButton)
		Me._reportPointAdjTabPage.Controls.Add(Me._medianFilteringButton)
		Me._reportPointAdjTabPage.Controls.Add(Me._adjustmentForControlsButton)
		Me._reportPointAdjTabPage.Controls.Add(Me._blankSubtractionButton)
		Me._reportPointAdjTabPage.Location = New Point(4, 23)
		Me._reportPointAdjTabPage.Name = "_reportPointAdjTabPage"
		Me._reportPointAdjTabPage.Padding = New Padding(3)
		Me._reportPointAdjTabPage.Size = New Size(853, 129)
		Me._reportPointAdjTabPage.TabIndex = 0
		Me._reportPointAdjTabPage.Text = "Report Point Adjustment"
		Me._reportPointAdjTabPage.UseVisualStyleBackColor = True
		'
		'Panel1
		'
		Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Panel1.Controls.Add(Me._adjustmentInfoLabel)
		Me.Panel1.Location = New Point(553, 3)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New Size(283, 160)
		Me.Panel1.TabIndex = 14
		'
		'_adjustmentInfoLabel
		'
		Me._adjustmentInfoLabel.AutoSize = True
		Me._adjustmentInfoLabel.Location = New Point(8, 7)
		Me._adjustmentInfoLabel.Name = "_adjustmentInfoLabel"
		Me._adjustmentInfoLabel.Size = New Size(112, 13)
		Me._adjustmentInfoLabel.TabIndex = 0
		Me._adjustmentInfoLabel.Text = "No active adjustments"
		'
		'_mfAdjustmentPictureBox
		'
		Me._mfAdjustmentPictureBox.Image = CType(resources.GetObject("_mfAdjustmentPictureBox.Image"), System.Drawing.Image)
		Me._mfAdjustmentPictureBox.Location = New Point(174, 142)
		Me._mfAdjustmentPictureBox.Name = "_mfAdjustmentPictureBox"
		Me._mfAdjustmentPictureBox.Size = New Size(16, 16)
		Me._mfAdjustmentPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
		Me._mfAdjustmentPictureBox.TabIndex = 10
		Me._mfAdjustmentPictureBox.TabStop = False
		'
		'_afcAdjustmentPictureBox
		'
		Me._afcAdjustmentPictureBox.Image = CType(resources.GetObject("_afcAdjustmentPictureBox.Image"), System.Drawing.Image)
		Me._afcAdjustmentPictureBox.Location = New Point(174, 109)
		Me._afcAdjustmentPictureBox.Name = "_afcAdjustmentPictureBox"
		Me._afcAdjustmentPictureBox.Size = New Size(16, 16)
		Me._afcAdjustmentPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
		Me._afcAdjustmentPictureBox.TabIndex = 9
		Me._afcAdjustmentPictureBox.TabStop = False
		'
		'_captureAdjustmentPictureBox
		'
		Me._captureAdjustmentPictureBox.Image = CType(resources.GetObject("_captureAdjustmentPictureBox.Image"), System.Drawing.Image)
		Me._captureAdjustmentPictureBox.Location = New Point(174, 76)
		Me._captureAdjustmentPictureBox.Name = "_captureAdjustmentPictureBox"
		Me._captureAdjustmentPictureBox.Size = New Size(16, 16)
		Me._captureAdjustmentPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
		Me._captureAdjustmentPictureBox.TabIndex = 8
		Me._captureAdjustmentPictureBox.TabStop = False
		'
		'_mwAdjustmentPictureBox
		'
		Me._mwAdjustmentPictureBox.Image = CType(resources.GetObject("_mwAdjustmentPictureBox.Image"), System.Drawing.Image)
		Me._mwAdjustmentPictureBox.Location = New Point(174, 46)
		Me._mwAdjustmentPictureBox.Name = "_mwAdjustmentPictureBox"
		Me._mwAdjustmentPictureBox.Size = New Size(16, 16)
		Me._mwAdjustmentPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
		Me._mwAdjustmentPictureBox.TabIndex = 7
		Me._mwAdjustmentPictureBox.TabStop = False
		'
		'_blankSubtractionPictureBox
		'
		Me._blankSubtractionPictureBox.Image = CType(resources.GetObject("_blankSubtractionPictureBox.Image"), System.Drawing.Image)
		Me._blankSubtractionPictureBox.Location = New Point(174, 13)
		Me._blankSubtractionPictureBox.Name = "_blankSubtractionPictureBox"
		Me._blankSubtractionPictureBox.Size = New Size(16, 16)
		Me._blankSubtractionPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
		Me._blankSubtractionPictureBox.TabIndex = 6
		Me._blankSubtractionPictureBox.TabStop = False
		'
		'_captureAdjustmentButton
		'
		Me._captureAdjustmentButton.Location = New Point(7, 73)
		Me._captureAdjustmentButton.Name = "_captureAdjustmentButton"
		Me._captureAdjustmentButton.Size = New Size(161, 27)
		Me._captureAdjustmentButton.TabIndex = 3
		Me._captureAdjustmentButton.Text = "Capture Adjustment"
		Me._captureAdjustmentButton.UseVisualStyleBackColor = True
		'
		'_mwAdjustmentButton
		'
		Me._mwAdjustmentButton.Location = New Point(7, 43)
		Me._mwAdjustmentButton.Name = "_mwAdjustmentButton"
		Me._mwAdjustmentButton.Size = New Size(161, 27)
		Me._mwAdjustmentButton.TabIndex = 2
		Me._mwAdjustmentButton.Text = "Molecular Weight Adjustment"
		Me._mwAdjustmentButton.UseVisualStyleBackColor = True
		'
		'_medianFilteringButton
		'
		Me._medianFilteringButton.Location = New Point(7, 139)
		Me._medianFilteringButton.Name = "_medianFilteringButton"
		Me._medianFilteringButton.Size = New Size(161, 27)
		Me._medianFilteringButton.TabIndex = 5
		Me._medianFilteringButton.Text = "Median Filtering"
		Me._medianFilteringButton.UseVisualStyleBackColor = True
		'
		'_adjustmentForControlsButton
		'
		Me._adjustmentForControlsButton.Location = New Point(7, 106)
		Me._adjustmentForControlsButton.Name = "_adjustmentForControlsButton"
		Me._adjustmentForControlsButton.Size = New Size(161, 27)
		Me._adjustmentForControlsButton.TabIndex = 4
		Me._adjustmentForControlsButton.Text = "Adjustment For Controls..."
		Me._adjustmentForControlsButton.UseVisualStyleBackColor = True
		'
		'_blankSubtractionButton
		'
		Me._blankSubtractionButton.Location = New Point(7, 10)
		Me._blankSubtractionButton.Name = "_blankSubtractionButton"
		Me._blankSubtractionButton.Size = New Size(161, 27)
		Me._blankSubtractionButton.TabIndex = 1
		Me._blankSubtractionButton.Text = "Blank Subtraction..."
		Me._blankSubtractionButton.UseVisualStyleBackColor = True
		'
		'_fitTabPage
		'
		Me._fitTabPage.AutoScroll = True
		Me._fitTabPage.AutoScrollMinSize = New Size(700, 165)
		Me._fitTabPage.Controls.Add(Me._parametersPanel)
		Me._fitTabPage.Controls.Add(Me._curveFitOptionsPanel)
		Me._fitTabPage.Location = New Point(4, 23)
		Me._fitTabPage.Name = "_fitTabPage"
		Me._fitTabPage.Size = New Size(853, 174)
		Me._fitTabPage.TabIndex = 2
		Me._fitTabPage.Text = "Curve fitting"
		Me._fitTabPage.UseVisualStyleBackColor = True
		'
		'_parametersPanel
		'
		Me._parametersPanel.Controls.Add(Me._parameterGridControl)
		Me._parametersPanel.Dock = DockStyle.Fill
		Me._parametersPanel.Location = New Point(178, 0)
		Me._parametersPanel.Name = "_parametersPanel"
		Me._parametersPanel.Size = New Size(675, 174)
		Me._parametersPanel.TabIndex = 17
		'
		'_parameterGridControl
		'
		GridBaseStyle1.Name = "Header"
		GridBaseStyle1.StyleInfo.Borders.Bottom = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle1.StyleInfo.Borders.Left = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle1.StyleInfo.Borders.Right = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle1.StyleInfo.Borders.Top = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle1.StyleInfo.CellType = "Header"
		GridBaseStyle1.StyleInfo.Font.Bold = True
		GridBaseStyle1.StyleInfo.Interior = New BrushInfo(GradientStyle.Vertical, Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
		GridBaseStyle1.StyleInfo.VerticalAlignment = GridVerticalAlignment.Middle
		GridBaseStyle2.Name = "Standard"
		GridBaseStyle2.StyleInfo.Font.Facename = "Tahoma"
		GridBaseStyle2.StyleInfo.Interior = New BrushInfo(SystemColors.Window)
		GridBaseStyle3.Name = "Column Header"
		GridBaseStyle3.StyleInfo.BaseStyle = "Header"
		GridBaseStyle3.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Center
		GridBaseStyle4.Name = "Row Header"
		GridBaseStyle4.StyleInfo.BaseStyle = "Header"
		GridBaseStyle4.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Left
		GridBaseStyle4.StyleInfo.Interior = New BrushInfo(GradientStyle.Horizontal, Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
		Me._parameterGridControl.BaseStylesMap.AddRange(New GridBaseStyle() {GridBaseStyle1, GridBaseStyle2, GridBaseStyle3, GridBaseStyle4})
		Me._parameterGridControl.ColWidthEntries.AddRange(New GridColWidth() {New GridColWidth(0, 35)})
		Me._parameterGridControl.Dock = DockStyle.Fill
		Me._parameterGridControl.Location = New Point(0, 0)
		Me._parameterGridControl.Name = "_parameterGridControl"
		Me._parameterGridControl.RowHeightEntries.AddRange(New GridRowHeight() {New GridRowHeight(0, 21)})
		Me._parameterGridControl.Size = New Size(675, 174)
		Me._parameterGridControl.SmartSizeBox = False
		Me._parameterGridControl.TabIndex = 15
		Me._parameterGridControl.Text = "GridControl1"
		'
		'_curveFitOptionsPanel
		'
		Me._curveFitOptionsPanel.Controls.Add(Me._FitByColorCb)
		Me._curveFitOptionsPanel.Controls.Add(Me._displayCurveParametersCb)
		Me._curveFitOptionsPanel.Controls.Add(Me._fourParameterCb)
		Me._curveFitOptionsPanel.Controls.Add(Me._linearCurveFitCb)
		Me._curveFitOptionsPanel.Controls.Add(Me._turnOffCurveFitCb)
		Me._curveFitOptionsPanel.Dock = DockStyle.Left
		Me._curveFitOptionsPanel.Location = New Point(0, 0)
		Me._curveFitOptionsPanel.Name = "_curveFitOptionsPanel"
		Me._curveFitOptionsPanel.Size = New Size(178, 174)
		Me._curveFitOptionsPanel.TabIndex = 16
		'
		'_FitByColorCb
		'
		Me._FitByColorCb.AutoSize = True
		Me._FitByColorCb.Location = New Point(28, 149)
		Me._FitByColorCb.Name = "_FitByColorCb"
		Me._FitByColorCb.Size = New Size(79, 17)
		Me._FitByColorCb.TabIndex = 4
		Me._FitByColorCb.Text = "Fit by Color"
		Me._FitByColorCb.UseVisualStyleBackColor = True
		'
		'_displayCurveParametersCb
		'
		Me._displayCurveParametersCb.AutoSize = True
		Me._displayCurveParametersCb.Location = New Point(28, 125)
		Me._displayCurveParametersCb.Name = "_displayCurveParametersCb"
		Me._displayCurveParametersCb.Size = New Size(147, 17)
		Me._displayCurveParametersCb.TabIndex = 3
		Me._displayCurveParametersCb.Text = "Display Curve Parameters"
		Me._displayCurveParametersCb.UseVisualStyleBackColor = True
		'
		'_fourParameterCb
		'
		Me._fourParameterCb.AutoSize = True
		Me._fourParameterCb.Location = New Point(28, 69)
		Me._fourParameterCb.Name = "_fourParameterCb"
		Me._fourParameterCb.Size = New Size(82, 17)
		Me._fourParameterCb.TabIndex = 2
		Me._fourParameterCb.Text = "4 parameter"
		Me._fourParameterCb.UseVisualStyleBackColor = True
		'
		'_linearCurveFitCb
		'
		Me._linearCurveFitCb.AutoSize = True
		Me._linearCurveFitCb.Location = New Point(28, 45)
		Me._linearCurveFitCb.Name = "_linearCurveFitCb"
		Me._linearCurveFitCb.Size = New Size(55, 17)
		Me._linearCurveFitCb.TabIndex = 1
		Me._linearCurveFitCb.Text = "Linear"
		Me._linearCurveFitCb.UseVisualStyleBackColor = True
		'
		'_turnOffCurveFitCb
		'
		Me._turnOffCurveFitCb.AutoSize = True
		Me._turnOffCurveFitCb.Location = New Point(28, 21)
		Me._turnOffCurveFitCb.Name = "_turnOffCurveFitCb"
		Me._turnOffCurveFitCb.Size = New Size(40, 17)
		Me._turnOffCurveFitCb.TabIndex = 0
		Me._turnOffCurveFitCb.Text = "Off"
		Me._turnOffCurveFitCb.UseVisualStyleBackColor = True
		'
		'_rankingCutOffTabPage
		'
		Me._rankingCutOffTabPage.AutoScroll = True
		Me._rankingCutOffTabPage.AutoScrollMinSize = New Size(700, 150)
		Me._rankingCutOffTabPage.Controls.Add(Me._cutOffPanel)
		Me._rankingCutOffTabPage.Controls.Add(Me._rankingPanel)
		Me._rankingCutOffTabPage.Controls.Add(Me._rankingModeGroupBox)
		Me._rankingCutOffTabPage.Location = New Point(4, 23)
		Me._rankingCutOffTabPage.Name = "_rankingCutOffTabPage"
		Me._rankingCutOffTabPage.Padding = New Padding(3)
		Me._rankingCutOffTabPage.Size = New Size(853, 111)
		Me._rankingCutOffTabPage.TabIndex = 1
		Me._rankingCutOffTabPage.Text = "Ranking/Cut-off"
		Me._rankingCutOffTabPage.UseVisualStyleBackColor = True
		'
		'_cutOffListControl
		'
		Me._cutOffListControl.CheckedCurveName = "Fc=X-X corr"
		Me._cutOffListControl.Dock = DockStyle.Top
		Me._cutOffListControl.Location = New Point(0, 0)
		Me._cutOffListControl.Name = "_cutOffListControl"
		Me._cutOffListControl.Size = New Size(861, 63)
		Me._cutOffListControl.TabIndex = 4
		Me._cutOffListControl.Visible = False
		'
		'_cutOffPanel
		'
		Me._cutOffPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cutOffPanel.Controls.Add(Me._cutOffLevelLabel)
		Me._cutOffPanel.Controls.Add(Me._editCutOffButton)
		Me._cutOffPanel.Controls.Add(Me._cutOffResponseLabel)
		Me._cutOffPanel.Controls.Add(Me._autoCutOffPanel)
		Me._cutOffPanel.Controls.Add(Me._manualCutOffRadioButton)
		Me._cutOffPanel.Controls.Add(Me._autoCutOffRadioButton)
		Me._cutOffPanel.Location = New Point(92, 6)
		Me._cutOffPanel.Name = "_cutOffPanel"
		Me._cutOffPanel.Size = New Size(687, 927)
		Me._cutOffPanel.TabIndex = 3
		'
		'_cutOffLevelLabel
		'
		Me._cutOffLevelLabel.AutoSize = True
		Me._cutOffLevelLabel.Location = New Point(148, 73)
		Me._cutOffLevelLabel.Name = "_cutOffLevelLabel"
		Me._cutOffLevelLabel.Size = New Size(33, 13)
		Me._cutOffLevelLabel.TabIndex = 32
		Me._cutOffLevelLabel.Text = "Level"
		'
		'_editCutOffButton
		'
		Me._editCutOffButton.Location = New Point(8, 96)
		Me._editCutOffButton.Name = "_editCutOffButton"
		Me._editCutOffButton.Size = New Size(109, 23)
		Me._editCutOffButton.TabIndex = 2
		Me._editCutOffButton.Text = "Edit Settings..."
		Me._editCutOffButton.UseVisualStyleBackColor = True
		'
		'_cutOffResponseLabel
		'
		Me._cutOffResponseLabel.AutoSize = True
		Me._cutOffResponseLabel.Location = New Point(93, 73)
		Me._cutOffResponseLabel.Name = "_cutOffResponseLabel"
		Me._cutOffResponseLabel.Size = New Size(55, 13)
		Me._cutOffResponseLabel.TabIndex = 29
		Me._cutOffResponseLabel.Text = "Response"
		'
		'_autoCutOffPanel
		'
		Me._autoCutOffPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._autoCutOffPanel.Controls.Add(Me.Label2)
		Me._autoCutOffPanel.Controls.Add(Me._noStDevLabel)
		Me._autoCutOffPanel.Controls.Add(Me.Label1)
		Me._autoCutOffPanel.Controls.Add(Me._cutOffControlSamplesComboBox)
		Me._autoCutOffPanel.Location = New Point(90, 1)
		Me._autoCutOffPanel.Name = "_autoCutOffPanel"
		Me._autoCutOffPanel.Size = New Size(749, 57)
		Me._autoCutOffPanel.TabIndex = 24
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New Point(3, 34)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New Size(57, 13)
		Me.Label2.TabIndex = 26
		Me.Label2.Text = "No. of SD "
		'
		'_noStDevLabel
		'
		Me._noStDevLabel.AutoSize = True
		Me._noStDevLabel.Location = New Point(58, 34)
		Me._noStDevLabel.Name = "_noStDevLabel"
		Me._noStDevLabel.Size = New Size(51, 13)
		Me._noStDevLabel.TabIndex = 31
		Me._noStDevLabel.Text = "NoStDev"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New Point(3, 10)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New Size(105, 13)
		Me.Label1.TabIndex = 25
		Me.Label1.Text = "Control sample name"
		'
		'_cutOffControlSamplesComboBox
		'
		Me._cutOffControlSamplesComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cutOffControlSamplesComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		Me._cutOffControlSamplesComboBox.FormattingEnabled = True
		Me._cutOffControlSamplesComboBox.Location = New Point(115, 6)
		Me._cutOffControlSamplesComboBox.MaximumSize = New Size(400, 0)
		Me._cutOffControlSamplesComboBox.Name = "_cutOffControlSamplesComboBox"
		Me._cutOffControlSamplesComboBox.Size = New Size(349, 21)
		Me._cutOffControlSamplesComboBox.TabIndex = 0
		'
		'_manualCutOffRadioButton
		'
		Me._manualCutOffRadioButton.AutoSize = True
		Me._manualCutOffRadioButton.Location = New Point(8, 46)
		Me._manualCutOffRadioButton.Name = "_manualCutOffRadioButton"
		Me._manualCutOffRadioButton.Size = New Size(60, 17)
		Me._manualCutOffRadioButton.TabIndex = 1
		Me._manualCutOffRadioButton.Text = "Manual"
		Me._manualCutOffRadioButton.UseVisualStyleBackColor = True
		'
		'_autoCutOffRadioButton
		'
		Me._autoCutOffRadioButton.AutoSize = True
		Me._autoCutOffRadioButton.Checked = True
		Me._autoCutOffRadioButton.Location = New Point(8, 19)
		Me._autoCutOffRadioButton.Name = "_autoCutOffRadioButton"
		Me._autoCutOffRadioButton.Size = New Size(72, 17)
		Me._autoCutOffRadioButton.TabIndex = 0
		Me._autoCutOffRadioButton.TabStop = True
		Me._autoCutOffRadioButton.Text = "Automatic"
		Me._autoCutOffRadioButton.UseVisualStyleBackColor = True
		'
		'_rankingPanel
		'
		Me._rankingPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._rankingPanel.Controls.Add(Me._rankingGridPanel)
		Me._rankingPanel.Controls.Add(Me._createDefaultRankingButton)
		Me._rankingPanel.Controls.Add(Me._deleteRankingButton)
		Me._rankingPanel.Controls.Add(Me._editRankingButton)
		Me._rankingPanel.Controls.Add(Me._newRankingButton)
		Me._rankingPanel.Location = New Point(92, 9)
		Me._rankingPanel.Name = "_rankingPanel"
		Me._rankingPanel.Size = New Size(687, 939)
		Me._rankingPanel.TabIndex = 2
		'
		'_rankingGridPanel
		'
		Me._rankingGridPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._rankingGridPanel.Controls.Add(Me._rankingGridControl)
		Me._rankingGridPanel.ForeColor = Color.Transparent
		Me._rankingGridPanel.Location = New Point(123, 13)
		Me._rankingGridPanel.Name = "_rankingGridPanel"
		Me._rankingGridPanel.Padding = New Padding(3)
		Me._rankingGridPanel.Size = New Size(726, 900)
		Me._rankingGridPanel.TabIndex = 20
		'
		'_rankingGridControl
		'
		GridBaseStyle5.Name = "Header"
		GridBaseStyle5.StyleInfo.Borders.Bottom = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle5.StyleInfo.Borders.Left = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle5.StyleInfo.Borders.Right = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle5.StyleInfo.Borders.Top = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle5.StyleInfo.CellType = "Header"
		GridBaseStyle5.StyleInfo.Font.Bold = True
		GridBaseStyle5.StyleInfo.Interior = New BrushInfo(GradientStyle.Vertical, Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
		GridBaseStyle5.StyleInfo.VerticalAlignment = GridVerticalAlignment.Middle
		GridBaseStyle6.Name = "Standard"
		GridBaseStyle6.StyleInfo.Font.Facename = "Tahoma"
		GridBaseStyle6.StyleInfo.Interior = New BrushInfo(SystemColors.Window)
		GridBaseStyle7.Name = "Column Header"
		GridBaseStyle7.StyleInfo.BaseStyle = "Header"
		GridBaseStyle7.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Center
		GridBaseStyle8.Name = "Row Header"
		GridBaseStyle8.StyleInfo.BaseStyle = "Header"
		GridBaseStyle8.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Left
		GridBaseStyle8.StyleInfo.Interior = New BrushInfo(GradientStyle.Horizontal, Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
		Me._rankingGridControl.BaseStylesMap.AddRange(New GridBaseStyle() {GridBaseStyle5, GridBaseStyle6, GridBaseStyle7, GridBaseStyle8})
		Me._rankingGridControl.ColWidthEntries.AddRange(New GridColWidth() {New GridColWidth(0, 35)})
		Me._rankingGridControl.Dock = DockStyle.Fill
		Me._rankingGridControl.Location = New Point(3, 3)
		Me._rankingGridControl.Name = "_rankingGridControl"
		Me._rankingGridControl.Padding = New Padding(0, 0, 0, 10)
		Me._rankingGridControl.RowHeightEntries.AddRange(New GridRowHeight() {New GridRowHeight(0, 21)})
		Me._rankingGridControl.Size = New Size(720, 894)
		Me._rankingGridControl.SmartSizeBox = False
		Me._rankingGridControl.TabIndex = 19
		Me._rankingGridControl.Text = "GridControl1"
		'
		'_createDefaultRankingButton
		'
		Me._createDefaultRankingButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._createDefaultRankingButton.Enabled = False
		Me._createDefaultRankingButton.Location = New Point(8, 100)
		Me._createDefaultRankingButton.Name = "_createDefaultRankingButton"
		Me._createDefaultRankingButton.Size = New Size(89, 23)
		Me._createDefaultRankingButton.TabIndex = 3
		Me._createDefaultRankingButton.Text = "Add Default"
		Me._createDefaultRankingButton.UseVisualStyleBackColor = True
		'
		'_deleteRankingButton
		'
		Me._deleteRankingButton.Enabled = False
		Me._deleteRankingButton.Location = New Point(8, 71)
		Me._deleteRankingButton.Name = "_deleteRankingButton"
		Me._deleteRankingButton.Size = New Size(75, 23)
		Me._deleteRankingButton.TabIndex = 2
		Me._deleteRankingButton.Text = "Delete"
		Me._deleteRankingButton.UseVisualStyleBackColor = True
		'
		'_editRankingButton
		'
		Me._editRankingButton.Enabled = False
		Me._editRankingButton.Location = New Point(8, 42)
		Me._editRankingButton.Name = "_editRankingButton"
		Me._editRankingButton.Size = New Size(75, 23)
		Me._editRankingButton.TabIndex = 1
		Me._editRankingButton.Text = "Edit..."
		Me._editRankingButton.UseVisualStyleBackColor = True
		'
		'_newRankingButton
		'
		Me._newRankingButton.Location = New Point(8, 13)
		Me._newRankingButton.Name = "_newRankingButton"
		Me._newRankingButton.Size = New Size(75, 23)
		Me._newRankingButton.TabIndex = 0
		Me._newRankingButton.Text = "New..."
		Me._newRankingButton.UseVisualStyleBackColor = True
		'
		'_rankingModeGroupBox
		'
		Me._rankingModeGroupBox.Controls.Add(Me._cutOffRadioButton)
		Me._rankingModeGroupBox.Controls.Add(Me._rankingRadioButton)
		Me._rankingModeGroupBox.Controls.Add(Me._noneRadioButton)
		Me._rankingModeGroupBox.Location = New Point(6, 6)
		Me._rankingModeGroupBox.Name = "_rankingModeGroupBox"
		Me._rankingModeGroupBox.Size = New Size(76, 118)
		Me._rankingModeGroupBox.TabIndex = 0
		Me._rankingModeGroupBox.TabStop = False
		Me._rankingModeGroupBox.Text = "Mode"
		'
		'_cutOffRadioButton
		'
		Me._cutOffRadioButton.AutoSize = True
		Me._cutOffRadioButton.Location = New Point(6, 72)
		Me._cutOffRadioButton.Name = "_cutOffRadioButton"
		Me._cutOffRadioButton.Size = New Size(56, 17)
		Me._cutOffRadioButton.TabIndex = 0
		Me._cutOffRadioButton.Text = "Cut-off"
		Me._cutOffRadioButton.UseVisualStyleBackColor = True
		'
		'_rankingRadioButton
		'
		Me._rankingRadioButton.AutoSize = True
		Me._rankingRadioButton.Location = New Point(6, 47)
		Me._rankingRadioButton.Name = "_rankingRadioButton"
		Me._rankingRadioButton.Size = New Size(65, 17)
		Me._rankingRadioButton.TabIndex = 2
		Me._rankingRadioButton.Text = "Ranking"
		Me._rankingRadioButton.UseVisualStyleBackColor = True
		'
		'_noneRadioButton
		'
		Me._noneRadioButton.AutoSize = True
		Me._noneRadioButton.Checked = True
		Me._noneRadioButton.Location = New Point(6, 19)
		Me._noneRadioButton.Name = "_noneRadioButton"
		Me._noneRadioButton.Size = New Size(51, 17)
		Me._noneRadioButton.TabIndex = 1
		Me._noneRadioButton.TabStop = True
		Me._noneRadioButton.Text = "None"
		Me._noneRadioButton.UseVisualStyleBackColor = True
		'
		'_verticalSplitter
		'
		Me._verticalSplitter.BorderStyle = SolratoSplitter.Border.Transparent
		Me._verticalSplitter.Dock = DockStyle.Right
		Me._verticalSplitter.Location = New Point(863, 0)
		Me._verticalSplitter.Name = "_verticalSplitter"
		Me._verticalSplitter.Size = New Size(6, 599)
		Me._verticalSplitter.TabIndex = 23
		Me._verticalSplitter.TabStop = False
		'
		'_valueGridPanel
		'
		Me._valueGridPanel.Controls.Add(Me._valueGridControl)
		Me._valueGridPanel.Dock = DockStyle.Right
		Me._valueGridPanel.Location = New Point(869, 0)
		Me._valueGridPanel.Name = "_valueGridPanel"
		Me._valueGridPanel.Size = New Size(210, 599)
		Me._valueGridPanel.TabIndex = 21
		'
		'_valueGridControl
		'
		GridBaseStyle9.Name = "Header"
		GridBaseStyle9.StyleInfo.Borders.Bottom = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle9.StyleInfo.Borders.Left = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle9.StyleInfo.Borders.Right = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle9.StyleInfo.Borders.Top = New GridBorder(GridBorderStyle.Solid)
		GridBaseStyle9.StyleInfo.CellType = "Header"
		GridBaseStyle9.StyleInfo.Font.Bold = True
		GridBaseStyle9.StyleInfo.Interior = New BrushInfo(GradientStyle.Vertical, Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
		GridBaseStyle9.StyleInfo.VerticalAlignment = GridVerticalAlignment.Middle
		GridBaseStyle10.Name = "Standard"
		GridBaseStyle10.StyleInfo.Font.Facename = "Tahoma"
		GridBaseStyle10.StyleInfo.Interior = New BrushInfo(SystemColors.Window)
		GridBaseStyle11.Name = "Column Header"
		GridBaseStyle11.StyleInfo.BaseStyle = "Header"
		GridBaseStyle11.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Center
		GridBaseStyle12.Name = "Row Header"
		GridBaseStyle12.StyleInfo.BaseStyle = "Header"
		GridBaseStyle12.StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Left
		GridBaseStyle12.StyleInfo.Interior = New BrushInfo(GradientStyle.Horizontal, Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
		Me._valueGridControl.BaseStylesMap.AddRange(New GridBaseStyle() {GridBaseStyle9, GridBaseStyle10, GridBaseStyle11, GridBaseStyle12})
		Me._valueGridControl.ColWidthEntries.AddRange(New GridColWidth() {New GridColWidth(0, 35)})
		Me._valueGridControl.Dock = DockStyle.Fill
		Me._valueGridControl.Location = New Point(0, 0)
		Me._valueGridControl.Name = "_valueGridControl"
		Me._valueGridControl.RowHeightEntries.AddRange(New GridRowHeight() {New GridRowHeight(0, 21)})
		Me._valueGridControl.Size = New Size(210, 599)
		Me._valueGridControl.SmartSizeBox = False
		Me._valueGridControl.TabIndex = 18
		Me._valueGridControl.Text = "GridControl1"
		'
		'_footerPanel
		'
		Me._footerPanel.Controls.Add(Me.modalFormFooter)
		Me._footerPanel.Dock = DockStyle.Bottom
		Me._footerPanel.Location = New Point(0, 629)
		Me._footerPanel.Name = "_footerPanel"
		Me._footerPanel.Size = New Size(1084, 33)
		Me._footerPanel.TabIndex = 19
		'
		'modalFormFooter
		'
		Me.modalFormFooter.CancelIsEnabled = True
		Me.modalFormFooter.Dock = DockStyle.Fill
		Me.modalFormFooter.Location = New Point(0, 0)
		Me.modalFormFooter.MinimumSize = New Size(0, 30)
		Me.modalFormFooter.Name = "modalFormFooter"
		Me.modalFormFooter.OkButtonText = "&OK"
		Me.modalFormFooter.OkIsEnabled = True
		Me.modalFormFooter.Size = New Size(1084, 33)
		Me.modalFormFooter.TabIndex = 0
		'
		'PlotWindow
		'
		Me.AutoScaleBaseSize = New Size(5, 13)
		Me.ClientSize = New Size(1084, 662)
		Me.Controls.Add(Me._footerPanel)
		Me.Controls.Add(Me._mainPanel)
		Me.Controls.Add(Me._itemPreviousNextPanel)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "PlotWindow"
		Me.ShowInTaskbar = False
		Me.StartPosition = FormStartPosition.Manual
		Me._itemPreviousNextPanel.ResumeLayout(False)
		Me._mainPanel.ResumeLayout(False)
		Me._leftPanel.ResumeLayout(False)
		Me._chartPanel.ResumeLayout(False)
		CType(Me._bchart, System.ComponentModel.ISupportInitialize).EndInit()
		Me._bottomPanel.ResumeLayout(False)
		Me._settingsTabControl.ResumeLayout(False)
		Me._reportPointAdjTabPage.ResumeLayout(False)
		Me._reportPointAdjTabPage.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		CType(Me._mfAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._afcAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._captureAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._mwAdjustmentPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._blankSubtractionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me._fitTabPage.ResumeLayout(False)
		Me._parametersPanel.ResumeLayout(False)
		CType(Me._parameterGridControl, System.ComponentModel.ISupportInitialize).EndInit()
		Me._curveFitOptionsPanel.ResumeLayout(False)
		Me._curveFitOptionsPanel.PerformLayout()
		Me._rankingCutOffTabPage.ResumeLayout(False)
		Me._cutOffPanel.ResumeLayout(False)
		Me._cutOffPanel.PerformLayout()
		Me._autoCutOffPanel.ResumeLayout(False)
		Me._autoCutOffPanel.PerformLayout()
		Me._rankingPanel.ResumeLayout(False)
		Me._rankingGridPanel.ResumeLayout(False)
		CType(Me._rankingGridControl, System.ComponentModel.ISupportInitialize).EndInit()
		Me._rankingModeGroupBox.ResumeLayout(False)
		Me._rankingModeGroupBox.PerformLayout()
		Me._valueGridPanel.ResumeLayout(False)
		CType(Me._valueGridControl, System.ComponentModel.ISupportInitialize).EndInit()
		Me._footerPanel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
