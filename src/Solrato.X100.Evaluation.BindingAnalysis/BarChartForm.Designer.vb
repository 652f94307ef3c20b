Partial Class BarChartForm
    Inherits Solrato.X100.Evaluation.EvaluationManagement.MDIChildBaseForm


    Friend WithEvents _chartPanel As System.Windows.Forms.Panel
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _leftPanel As System.Windows.Forms.Panel
    Friend WithEvents _curvePanel As System.Windows.Forms.Panel
    Friend WithEvents _toolMenuButton As Solrato.X100.SharedModules.MenuButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim GridBaseStyle1 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle2 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle3 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle4 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle5 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle6 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle7 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle8 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle9 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle10 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle11 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle12 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle13 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle14 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle15 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle16 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Me._chartPanel = New System.Windows.Forms.Panel
        Me._barChart = New Syncfusion.Windows.Forms.Chart.ChartControl
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._leftPanel = New System.Windows.Forms.Panel
        Me._cyclePanel = New System.Windows.Forms.Panel
        Me._cycleGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._curvePanel = New System.Windows.Forms.Panel
        Me._curveGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me.Panel2 = New System.Windows.Forms.Panel
        Me._toolMenuButton = New Solrato.X100.SharedModules.MenuButton
        Me._rightPanel = New System.Windows.Forms.Panel
        Me._reportPointGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me._responseTypeLabel = New System.Windows.Forms.Label
        Me._responseTypeComboBox = New System.Windows.Forms.ComboBox
        Me.Splitter1 = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._tabControl = New System.Windows.Forms.TabControl
        Me._tabPage1 = New System.Windows.Forms.TabPage
        Me._tabPage2 = New System.Windows.Forms.TabPage
        Me._resultGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._chartPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._leftPanel.SuspendLayout()
        Me._cyclePanel.SuspendLayout()
        CType(Me._cycleGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._curvePanel.SuspendLayout()
        CType(Me._curveGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me._rightPanel.SuspendLayout()
        CType(Me._reportPointGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me._tabControl.SuspendLayout()
        Me._tabPage1.SuspendLayout()
        Me._tabPage2.SuspendLayout()
        CType(Me._resultGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_chartPanel
        '
        Me._chartPanel.Controls.Add(Me._tabControl)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(0, 0)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(719, 365)
        Me._chartPanel.TabIndex = 0
        '
        '_barChart
        '
        Me._barChart.ChartArea.ChartAreaMargins = New Syncfusion.Windows.Forms.Chart.ChartMargins(10, 10, 20, 10)
        Me._barChart.ChartArea.XAxesLayoutMode = Syncfusion.Windows.Forms.Chart.ChartAxesLayoutMode.Stacking
        Me._barChart.ChartArea.YAxesLayoutMode = Syncfusion.Windows.Forms.Chart.ChartAxesLayoutMode.Stacking
        Me._barChart.ChartAreaMargins = New Syncfusion.Windows.Forms.Chart.ChartMargins(10, 10, 20, 10)
        Me._barChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._barChart.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._barChart.Legend.BackColor = System.Drawing.Color.Transparent
        Me._barChart.Legend.Font = New System.Drawing.Font("Verdana", 10.0!)
        Me._barChart.Legend.Location = New System.Drawing.Point(607, 167)
        Me._barChart.Legend.Name = ""
        Me._barChart.Legend.RepresentationType = Syncfusion.Windows.Forms.Chart.ChartLegendRepresentationType.None
        Me._barChart.Legend.TabIndex = 1
        Me._barChart.Location = New System.Drawing.Point(3, 3)
        Me._barChart.Name = "_barChart"
        Me._barChart.PrimaryXAxis.Orientation = Syncfusion.Windows.Forms.Chart.ChartOrientation.Horizontal
        Me._barChart.ShowLegend = False
        Me._barChart.Size = New System.Drawing.Size(705, 333)
        Me._barChart.TabIndex = 0
        Me._barChart.Text = "ChartControl1"
        Me._barChart.ToolBar.Location = New System.Drawing.Point(0, 0)
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._leftPanel)
        Me._bottomPanel.Controls.Add(Me._rightPanel)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 371)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(719, 231)
        Me._bottomPanel.TabIndex = 3
        '
        '_leftPanel
        '
        Me._leftPanel.Controls.Add(Me._cyclePanel)
        Me._leftPanel.Controls.Add(Me._curvePanel)
        Me._leftPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._leftPanel.Location = New System.Drawing.Point(0, 0)
        Me._leftPanel.Name = "_leftPanel"
        Me._leftPanel.Size = New System.Drawing.Size(529, 231)
        Me._leftPanel.TabIndex = 1
        '
        '_cyclePanel
        '
        Me._cyclePanel.Controls.Add(Me._cycleGrid)
        Me._cyclePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._cyclePanel.Location = New System.Drawing.Point(143, 0)
        Me._cyclePanel.Name = "_cyclePanel"
        Me._cyclePanel.Padding = New System.Windows.Forms.Padding(3)
        Me._cyclePanel.Size = New System.Drawing.Size(386, 231)
        Me._cyclePanel.TabIndex = 1
        '
        '_cycleGrid
        '
        GridBaseStyle1.Name = "Row Header"
        GridBaseStyle1.StyleInfo.BaseStyle = "Header"
        GridBaseStyle1.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle1.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle2.Name = "Column Header"
        GridBaseStyle2.StyleInfo.BaseStyle = "Header"
        GridBaseStyle2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
        GridBaseStyle3.Name = "Standard"
        GridBaseStyle3.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle3.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle4.Name = "Header"
        GridBaseStyle4.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle4.StyleInfo.CellType = "Header"
        GridBaseStyle4.StyleInfo.Font.Bold = True
        GridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle4.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._cycleGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle1, GridBaseStyle2, GridBaseStyle3, GridBaseStyle4})
        Me._cycleGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._cycleGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._cycleGrid.Location = New System.Drawing.Point(3, 3)
        Me._cycleGrid.Name = "_cycleGrid"
        Me._cycleGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._cycleGrid.Size = New System.Drawing.Size(380, 225)
        Me._cycleGrid.SmartSizeBox = False
        Me._cycleGrid.TabIndex = 6
        Me._cycleGrid.Text = "GridControl2"
        '
        '_curvePanel
        '
        Me._curvePanel.Controls.Add(Me._curveGrid)
        Me._curvePanel.Controls.Add(Me.Panel2)
        Me._curvePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._curvePanel.Location = New System.Drawing.Point(0, 0)
        Me._curvePanel.Name = "_curvePanel"
        Me._curvePanel.Padding = New System.Windows.Forms.Padding(3)
        Me._curvePanel.Size = New System.Drawing.Size(143, 231)
        Me._curvePanel.TabIndex = 0
        '
        '_curveGrid
        '
        GridBaseStyle5.Name = "Row Header"
        GridBaseStyle5.StyleInfo.BaseStyle = "Header"
        GridBaseStyle5.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle5.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle6.Name = "Column Header"
        GridBaseStyle6.StyleInfo.BaseStyle = "Header"
        GridBaseStyle6.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
        GridBaseStyle7.Name = "Standard"
        GridBaseStyle7.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle7.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle8.Name = "Header"
        GridBaseStyle8.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle8.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle8.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle8.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle8.StyleInfo.CellType = "Header"
        GridBaseStyle8.StyleInfo.Font.Bold = True
        GridBaseStyle8.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle8.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._curveGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle5, GridBaseStyle6, GridBaseStyle7, GridBaseStyle8})
        Me._curveGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._curveGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._curveGrid.Location = New System.Drawing.Point(3, 3)
        Me._curveGrid.Name = "_curveGrid"
        Me._curveGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._curveGrid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeIntoCode
        Me._curveGrid.Size = New System.Drawing.Size(137, 195)
        Me._curveGrid.SmartSizeBox = False
        Me._curveGrid.TabIndex = 10
        Me._curveGrid.Text = "GridControl1"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._toolMenuButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(3, 198)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(137, 30)
        Me.Panel2.TabIndex = 18
        '
        '_toolMenuButton
        '
        Me._toolMenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._toolMenuButton.Caption = "Too&ls"
        Me._toolMenuButton.Location = New System.Drawing.Point(3, 3)
        Me._toolMenuButton.Menu = Nothing
        Me._toolMenuButton.Name = "_toolMenuButton"
        Me._toolMenuButton.Size = New System.Drawing.Size(66, 23)
        Me._toolMenuButton.TabIndex = 17
        '
        '_rightPanel
        '
        Me._rightPanel.Controls.Add(Me._reportPointGrid)
        Me._rightPanel.Controls.Add(Me.Panel1)
        Me._rightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._rightPanel.Location = New System.Drawing.Point(529, 0)
        Me._rightPanel.Name = "_rightPanel"
        Me._rightPanel.Padding = New System.Windows.Forms.Padding(3)
        Me._rightPanel.Size = New System.Drawing.Size(190, 231)
        Me._rightPanel.TabIndex = 0
        '
        '_reportPointGrid
        '
        GridBaseStyle9.Name = "Row Header"
        GridBaseStyle9.StyleInfo.BaseStyle = "Header"
        GridBaseStyle9.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle9.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle10.Name = "Column Header"
        GridBaseStyle10.StyleInfo.BaseStyle = "Header"
        GridBaseStyle10.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
        GridBaseStyle11.Name = "Standard"
        GridBaseStyle11.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle11.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle12.Name = "Header"
        GridBaseStyle12.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle12.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle12.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle12.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle12.StyleInfo.CellType = "Header"
        GridBaseStyle12.StyleInfo.Font.Bold = True
        GridBaseStyle12.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle12.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._reportPointGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle9, GridBaseStyle10, GridBaseStyle11, GridBaseStyle12})
        Me._reportPointGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._reportPointGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reportPointGrid.Location = New System.Drawing.Point(3, 3)
        Me._reportPointGrid.Name = "_reportPointGrid"
        Me._reportPointGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._reportPointGrid.Size = New System.Drawing.Size(184, 182)
        Me._reportPointGrid.SmartSizeBox = False
        Me._reportPointGrid.TabIndex = 7
        Me._reportPointGrid.Text = "GridControl1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._responseTypeLabel)
        Me.Panel1.Controls.Add(Me._responseTypeComboBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 185)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(184, 43)
        Me.Panel1.TabIndex = 13
        '
        '_responseTypeLabel
        '
        Me._responseTypeLabel.Location = New System.Drawing.Point(0, 3)
        Me._responseTypeLabel.Name = "_responseTypeLabel"
        Me._responseTypeLabel.Size = New System.Drawing.Size(81, 15)
        Me._responseTypeLabel.TabIndex = 1
        Me._responseTypeLabel.Text = "Response Type:"
        '
        '_responseTypeComboBox
        '
        Me._responseTypeComboBox.AllowDrop = True
        Me._responseTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._responseTypeComboBox.Location = New System.Drawing.Point(3, 18)
        Me._responseTypeComboBox.Name = "_responseTypeComboBox"
        Me._responseTypeComboBox.Size = New System.Drawing.Size(152, 21)
        Me._responseTypeComboBox.TabIndex = 3
        '
        'Splitter1
        '
        Me.Splitter1.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 365)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(719, 6)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me._tabPage1)
        Me._tabControl.Controls.Add(Me._tabPage2)
        Me._tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tabControl.Location = New System.Drawing.Point(0, 0)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(719, 365)
        Me._tabControl.TabIndex = 1
        '
        '_tabPage1
        '
        Me._tabPage1.Controls.Add(Me._barChart)
        Me._tabPage1.Location = New System.Drawing.Point(4, 22)
        Me._tabPage1.Name = "_tabPage1"
        Me._tabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me._tabPage1.Size = New System.Drawing.Size(711, 339)
        Me._tabPage1.TabIndex = 0
        Me._tabPage1.Text = "Bar Chart"
        Me._tabPage1.UseVisualStyleBackColor = True
        '
        '_tabPage2
        '
        Me._tabPage2.Controls.Add(Me._resultGrid)
        Me._tabPage2.Location = New System.Drawing.Point(4, 22)
        Me._tabPage2.Name = "_tabPage2"
        Me._tabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me._tabPage2.Size = New System.Drawing.Size(711, 339)
        Me._tabPage2.TabIndex = 1
        Me._tabPage2.Text = "Table"
        Me._tabPage2.UseVisualStyleBackColor = True
        '
        '_resultGrid
        '
        GridBaseStyle13.Name = "Row Header"
        GridBaseStyle13.StyleInfo.BaseStyle = "Header"
        GridBaseStyle13.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle13.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle14.Name = "Column Header"
        GridBaseStyle14.StyleInfo.BaseStyle = "Header"
        GridBaseStyle14.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
        GridBaseStyle15.Name = "Standard"
        GridBaseStyle15.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle15.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle16.Name = "Header"
        GridBaseStyle16.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle16.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle16.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle16.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle16.StyleInfo.CellType = "Header"
        GridBaseStyle16.StyleInfo.Font.Bold = True
        GridBaseStyle16.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle16.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._resultGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle13, GridBaseStyle14, GridBaseStyle15, GridBaseStyle16})
        Me._resultGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._resultGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._resultGrid.Location = New System.Drawing.Point(3, 3)
        Me._resultGrid.Name = "_resultGrid"
        Me._resultGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._resultGrid.Size = New System.Drawing.Size(705, 333)
        Me._resultGrid.SmartSizeBox = False
        Me._resultGrid.TabIndex = 7
        Me._resultGrid.Text = "GridControl2"
        '
        'BarChartForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(719, 602)
        Me.Controls.Add(Me._chartPanel)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me._bottomPanel)
        Me.Name = "BarChartForm"
        Me.Text = "barChartForm"
        Me._chartPanel.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._leftPanel.ResumeLayout(False)
        Me._cyclePanel.ResumeLayout(False)
        CType(Me._cycleGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._curvePanel.ResumeLayout(False)
        CType(Me._curveGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me._rightPanel.ResumeLayout(False)
        CType(Me._reportPointGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me._tabControl.ResumeLayout(False)
        Me._tabPage1.ResumeLayout(False)
        Me._tabPage2.ResumeLayout(False)
        CType(Me._resultGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _curveGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _rightPanel As System.Windows.Forms.Panel
    Friend WithEvents _responseTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _responseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _reportPointGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents Splitter1 As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _cyclePanel As System.Windows.Forms.Panel
    Friend WithEvents _cycleGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _barChart As Syncfusion.Windows.Forms.Chart.ChartControl
    Private WithEvents _tabControl As System.Windows.Forms.TabControl
    Private WithEvents _tabPage1 As System.Windows.Forms.TabPage
    Private WithEvents _tabPage2 As System.Windows.Forms.TabPage
    Private WithEvents _resultGrid As Syncfusion.Windows.Forms.Grid.GridControl
End Class
