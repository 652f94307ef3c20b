Partial Class ResultsWindow

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents _curvesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _outsideTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _outsideGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _curvesPanel As System.Windows.Forms.Panel
    Friend WithEvents _chartPanel As System.Windows.Forms.Panel
    Friend WithEvents _curvesGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _chart As AxBchartLib.AxBchart
    Friend WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ResultsWindow))
        Me._tabControl = New System.Windows.Forms.TabControl()
        Me._curvesTabPage = New System.Windows.Forms.TabPage()
        Me._outsideTabPage = New System.Windows.Forms.TabPage()
        Me._outsideGrid = New Syncfusion.Windows.Forms.Grid.GridControl()
        Me._curvesPanel = New System.Windows.Forms.Panel()
        Me._chartPanel = New System.Windows.Forms.Panel()
        Me._chart = New AxBchartLib.AxBchart()
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter()
        Me._curvesGrid = New Syncfusion.Windows.Forms.Grid.GridControl()
        Me._tabControl.SuspendLayout()
        Me._outsideTabPage.SuspendLayout()
        CType(Me._outsideGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._curvesPanel.SuspendLayout()
        Me._chartPanel.SuspendLayout()
        CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._curvesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me._curvesTabPage)
        Me._tabControl.Controls.Add(Me._outsideTabPage)
        Me._tabControl.Location = New System.Drawing.Point(16, 8)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(608, 320)
        Me._tabControl.TabIndex = 0
        '
        '_curvesTabPage
        '
        Me._curvesTabPage.Location = New System.Drawing.Point(4, 22)
        Me._curvesTabPage.Name = "_curvesTabPage"
        Me._curvesTabPage.Size = New System.Drawing.Size(600, 294)
        Me._curvesTabPage.TabIndex = 0
        Me._curvesTabPage.Text = "Solvent correction curves"
        '
        '_outsideTabPage
        '
        Me._outsideTabPage.Controls.Add(Me._outsideGrid)
        Me._outsideTabPage.Location = New System.Drawing.Point(4, 22)
        Me._outsideTabPage.Name = "_outsideTabPage"
        Me._outsideTabPage.Size = New System.Drawing.Size(600, 294)
        Me._outsideTabPage.TabIndex = 1
        Me._outsideTabPage.Text = "Sensorgrams outside range"
        '
        '_outsideGrid
        '
        Me._outsideGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._outsideGrid.Location = New System.Drawing.Point(0, 0)
        Me._outsideGrid.Name = "_outsideGrid"
        Me._outsideGrid.Size = New System.Drawing.Size(600, 294)
        Me._outsideGrid.SmartSizeBox = False
        Me._outsideGrid.TabIndex = 0
        Me._outsideGrid.Text = "GridControl1"
        '
        '_curvesPanel
        '
        Me._curvesPanel.Controls.Add(Me._chartPanel)
        Me._curvesPanel.Controls.Add(Me._splitter)
        Me._curvesPanel.Controls.Add(Me._curvesGrid)
        Me._curvesPanel.Location = New System.Drawing.Point(8, 368)
        Me._curvesPanel.Name = "_curvesPanel"
        Me._curvesPanel.Size = New System.Drawing.Size(608, 360)
        Me._curvesPanel.TabIndex = 1
        '
        '_chartPanel
        '
        Me._chartPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._chartPanel.Controls.Add(Me._chart)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(214, 0)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(394, 360)
        Me._chartPanel.TabIndex = 0
        '
        '_chart
        '
        Me._chart.ContainingControl = Me
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.OcxState = CType(resources.GetObject("_chart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._chart.Size = New System.Drawing.Size(392, 358)
        Me._chart.TabIndex = 0
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.Raised
        Me._splitter.Location = New System.Drawing.Point(208, 0)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(6, 360)
        Me._splitter.TabIndex = 3
        Me._splitter.TabStop = False
        '
        '_curvesGrid
        '
        Me._curvesGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me._curvesGrid.Location = New System.Drawing.Point(0, 0)
        Me._curvesGrid.Name = "_curvesGrid"
        Me._curvesGrid.Size = New System.Drawing.Size(208, 360)
        Me._curvesGrid.SmartSizeBox = False
        Me._curvesGrid.TabIndex = 2
        Me._curvesGrid.Text = "GridControl1"
        '
        'ResultsWindow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 741)
        Me.Controls.Add(Me._curvesPanel)
        Me.Controls.Add(Me._tabControl)
        Me.Name = "ResultsWindow"
        Me._tabControl.ResumeLayout(False)
        Me._outsideTabPage.ResumeLayout(False)
        CType(Me._outsideGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._curvesPanel.ResumeLayout(False)
        Me._chartPanel.ResumeLayout(False)
        CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._curvesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
