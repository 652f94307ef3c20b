<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultAndParametersControl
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
        Dim GridBaseStyle1 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle5 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle2 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle3 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle6 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle7 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle8 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle4 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Me._tabControl = New System.Windows.Forms.TabControl
        Me._qcTabPage = New System.Windows.Forms.TabPage
        Me._reportTabPage = New System.Windows.Forms.TabPage
        Me._reportGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._residualsTabPage = New System.Windows.Forms.TabPage
        Me._parametersTabPage = New System.Windows.Forms.TabPage
        Me._parametersGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._exportDataPage = New System.Windows.Forms.TabPage
        Me._qcResultControl4 = New Solrato.S200.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl3 = New Solrato.S200.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl2 = New Solrato.S200.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl1 = New Solrato.S200.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl0 = New Solrato.S200.Evaluation.KineticsAffinity.QCResultControl
        Me._residualsChart = New Solrato.S200.Evaluation.KineticsAffinity.KinChartControl
        Me._exportDataGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._tabControl.SuspendLayout()
        Me._qcTabPage.SuspendLayout()
        Me._reportTabPage.SuspendLayout()
        CType(Me._reportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._residualsTabPage.SuspendLayout()
        Me._parametersTabPage.SuspendLayout()
        CType(Me._parametersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._exportDataPage.SuspendLayout()
        Me.SuspendLayout()
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me._qcTabPage)
        Me._tabControl.Controls.Add(Me._reportTabPage)
        Me._tabControl.Controls.Add(Me._residualsTabPage)
        Me._tabControl.Controls.Add(Me._parametersTabPage)
        Me._tabControl.Controls.Add(Me._exportDataPage)
        Me._tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tabControl.Location = New System.Drawing.Point(0, 0)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(582, 181)
        Me._tabControl.TabIndex = 3
        '
        '_qcTabPage
        '
        Me._qcTabPage.AutoScroll = True
        Me._qcTabPage.Controls.Add(Me._qcResultControl4)
        Me._qcTabPage.Controls.Add(Me._qcResultControl3)
        Me._qcTabPage.Controls.Add(Me._qcResultControl2)
        Me._qcTabPage.Controls.Add(Me._qcResultControl1)
        Me._qcTabPage.Controls.Add(Me._qcResultControl0)
        Me._qcTabPage.Location = New System.Drawing.Point(4, 22)
        Me._qcTabPage.Name = "_qcTabPage"
        Me._qcTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._qcTabPage.Size = New System.Drawing.Size(574, 155)
        Me._qcTabPage.TabIndex = 0
        Me._qcTabPage.Text = "Quality Control"
        Me._qcTabPage.UseVisualStyleBackColor = True
        '
        '_reportTabPage
        '
        Me._reportTabPage.Controls.Add(Me._reportGrid)
        Me._reportTabPage.Location = New System.Drawing.Point(4, 22)
        Me._reportTabPage.Name = "_reportTabPage"
        Me._reportTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._reportTabPage.Size = New System.Drawing.Size(574, 155)
        Me._reportTabPage.TabIndex = 1
        Me._reportTabPage.Text = "Report"
        Me._reportTabPage.UseVisualStyleBackColor = True
        '
        '_reportGrid
        '
        GridBaseStyle1.Name = "Header"
        GridBaseStyle1.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle1.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle1.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle1.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle1.StyleInfo.CellType = "Header"
        GridBaseStyle1.StyleInfo.Font.Bold = True
        GridBaseStyle1.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle1.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        GridBaseStyle5.Name = "Standard"
        GridBaseStyle5.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle5.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle2.Name = "Column Header"
        GridBaseStyle2.StyleInfo.BaseStyle = "Header"
        GridBaseStyle2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        GridBaseStyle3.Name = "Row Header"
        GridBaseStyle3.StyleInfo.BaseStyle = "Header"
        GridBaseStyle3.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle3.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        Me._reportGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle1, GridBaseStyle5, GridBaseStyle2, GridBaseStyle3})
        Me._reportGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._reportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reportGrid.Location = New System.Drawing.Point(3, 3)
        Me._reportGrid.Name = "_reportGrid"
        Me._reportGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._reportGrid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeAsRangeStylesIntoCode
        Me._reportGrid.Size = New System.Drawing.Size(568, 149)
        Me._reportGrid.SmartSizeBox = False
        Me._reportGrid.TabIndex = 0
        Me._reportGrid.Text = "GridControl1"
        '
        '_residualsTabPage
        '
        Me._residualsTabPage.Controls.Add(Me._residualsChart)
        Me._residualsTabPage.Location = New System.Drawing.Point(4, 22)
        Me._residualsTabPage.Name = "_residualsTabPage"
        Me._residualsTabPage.Size = New System.Drawing.Size(574, 155)
        Me._residualsTabPage.TabIndex = 2
        Me._residualsTabPage.Text = "Residuals"
        Me._residualsTabPage.UseVisualStyleBackColor = True
        '
        '_parametersTabPage
        '
        Me._parametersTabPage.Controls.Add(Me._parametersGrid)
        Me._parametersTabPage.Location = New System.Drawing.Point(4, 22)
        Me._parametersTabPage.Name = "_parametersTabPage"
        Me._parametersTabPage.Size = New System.Drawing.Size(574, 155)
        Me._parametersTabPage.TabIndex = 3
        Me._parametersTabPage.Text = "Parameters"
        Me._parametersTabPage.UseVisualStyleBackColor = True
        '
        '_parametersGrid
        '
        GridBaseStyle6.Name = "Header"
        GridBaseStyle6.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.CellType = "Header"
        GridBaseStyle6.StyleInfo.Font.Bold = True
        GridBaseStyle6.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle6.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        GridBaseStyle7.Name = "Standard"
        GridBaseStyle7.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle7.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle8.Name = "Column Header"
        GridBaseStyle8.StyleInfo.BaseStyle = "Header"
        GridBaseStyle8.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        GridBaseStyle4.Name = "Row Header"
        GridBaseStyle4.StyleInfo.BaseStyle = "Header"
        GridBaseStyle4.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        Me._parametersGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle6, GridBaseStyle7, GridBaseStyle8, GridBaseStyle4})
        Me._parametersGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._parametersGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parametersGrid.Location = New System.Drawing.Point(0, 0)
        Me._parametersGrid.Name = "_parametersGrid"
        Me._parametersGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._parametersGrid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeAsRangeStylesIntoCode
        Me._parametersGrid.Size = New System.Drawing.Size(574, 155)
        Me._parametersGrid.SmartSizeBox = False
        Me._parametersGrid.TabIndex = 0
        Me._parametersGrid.Text = "GridControl2"
        '
        '_exportDataPage
        '
        Me._exportDataPage.Controls.Add(Me._exportDataGrid)
        Me._exportDataPage.Location = New System.Drawing.Point(4, 22)
        Me._exportDataPage.Name = "_exportDataTab"
        Me._exportDataPage.Padding = New System.Windows.Forms.Padding(3)
        Me._exportDataPage.Size = New System.Drawing.Size(574, 155)
        Me._exportDataPage.TabIndex = 4
        Me._exportDataPage.Text = "Data for Export"
        Me._exportDataPage.UseVisualStyleBackColor = True
        '
        '_qcResultControl4
        '
        Me._qcResultControl4.BottomLine = True
        Me._qcResultControl4.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl4.Location = New System.Drawing.Point(3, 123)
        Me._qcResultControl4.Name = "_qcResultControl4"
        Me._qcResultControl4.Size = New System.Drawing.Size(551, 30)
        Me._qcResultControl4.TabIndex = 4
        '
        '_qcResultControl3
        '
        Me._qcResultControl3.BottomLine = False
        Me._qcResultControl3.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl3.Location = New System.Drawing.Point(3, 93)
        Me._qcResultControl3.Name = "_qcResultControl3"
        Me._qcResultControl3.Size = New System.Drawing.Size(551, 30)
        Me._qcResultControl3.TabIndex = 3
        '
        '_qcResultControl2
        '
        Me._qcResultControl2.BottomLine = False
        Me._qcResultControl2.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl2.Location = New System.Drawing.Point(3, 63)
        Me._qcResultControl2.Name = "_qcResultControl2"
        Me._qcResultControl2.Size = New System.Drawing.Size(551, 30)
        Me._qcResultControl2.TabIndex = 2
        '
        '_qcResultControl1
        '
        Me._qcResultControl1.BottomLine = False
        Me._qcResultControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl1.Location = New System.Drawing.Point(3, 33)
        Me._qcResultControl1.Name = "_qcResultControl1"
        Me._qcResultControl1.Size = New System.Drawing.Size(551, 30)
        Me._qcResultControl1.TabIndex = 1
        '
        '_qcResultControl0
        '
        Me._qcResultControl0.BottomLine = False
        Me._qcResultControl0.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl0.Location = New System.Drawing.Point(3, 3)
        Me._qcResultControl0.Name = "_qcResultControl0"
        Me._qcResultControl0.Size = New System.Drawing.Size(551, 30)
        Me._qcResultControl0.TabIndex = 0
        '
        '_residualsChart
        '
        Me._residualsChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._residualsChart.Location = New System.Drawing.Point(0, 0)
        Me._residualsChart.Name = "_residualsChart"
        Me._residualsChart.Size = New System.Drawing.Size(574, 155)
        Me._residualsChart.TabIndex = 0
        '
        '_exportDataGrid
        '
        GridBaseStyle6.Name = "Header"
        GridBaseStyle6.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        GridBaseStyle6.StyleInfo.CellType = "Header"
        GridBaseStyle6.StyleInfo.Font.Bold = True
        GridBaseStyle6.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle6.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        GridBaseStyle7.Name = "Standard"
        GridBaseStyle7.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle7.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle8.Name = "Column Header"
        GridBaseStyle8.StyleInfo.BaseStyle = "Header"
        GridBaseStyle8.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        GridBaseStyle4.Name = "Row Header"
        GridBaseStyle4.StyleInfo.BaseStyle = "Header"
        GridBaseStyle4.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        Me._exportDataGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle6, GridBaseStyle7, GridBaseStyle8, GridBaseStyle4})
        Me._exportDataGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._exportDataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._exportDataGrid.Location = New System.Drawing.Point(0, 0)
        Me._exportDataGrid.Name = "_exportDataGrid"
        Me._exportDataGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._exportDataGrid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeAsRangeStylesIntoCode
        Me._exportDataGrid.Size = New System.Drawing.Size(574, 155)
        Me._exportDataGrid.SmartSizeBox = False
        Me._exportDataGrid.TabIndex = 0
        Me._exportDataGrid.Text = "GridControl2"
        '
        'ResultAndParametersControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._tabControl)
        Me.Name = "ResultAndParametersControl"
        Me.Size = New System.Drawing.Size(582, 181)
        Me._tabControl.ResumeLayout(False)
        Me._qcTabPage.ResumeLayout(False)
        Me._reportTabPage.ResumeLayout(False)
        CType(Me._reportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._residualsTabPage.ResumeLayout(False)
        Me._parametersTabPage.ResumeLayout(False)
        CType(Me._parametersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._exportDataPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents _qcTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _reportTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _residualsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _parametersTabPage As System.Windows.Forms.TabPage
    Private WithEvents _residualsChart As KinChartControl
    Private WithEvents _parametersGrid As Syncfusion.Windows.Forms.Grid.GridControl

    Private WithEvents _qcResultControl4 As QCResultControl
    Private WithEvents _qcResultControl3 As QCResultControl
    Private WithEvents _qcResultControl2 As QCResultControl
    Private WithEvents _qcResultControl1 As QCResultControl
    Private WithEvents _qcResultControl0 As QCResultControl

    Private WithEvents _reportGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _exportDataPage As System.Windows.Forms.TabPage
    Friend WithEvents _exportDataGrid As Syncfusion.Windows.Forms.Grid.GridControl

End Class
