Partial Class OverViewUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private WithEvents _containerPanel As System.Windows.Forms.Panel
    Private WithEvents _rightPanel As System.Windows.Forms.Panel
    Private WithEvents _leftBottomPanel As System.Windows.Forms.Panel
    Private WithEvents _verticalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _leftHorisontalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _rightBottomPanel As System.Windows.Forms.Panel
    Private WithEvents _rightHorisontalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _eyringAssPlotPanel As System.Windows.Forms.Panel
    Private WithEvents _vantHoffPlotPanel As System.Windows.Forms.Panel
    Private WithEvents _eyringDisPlotPanel As System.Windows.Forms.Panel
    Private WithEvents _gridPanel As System.Windows.Forms.Panel
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents _parameterGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
    Private WithEvents _kaChart As AxBchartLib.AxBchart
    Private WithEvents _kBigDChart As AxBchartLib.AxBchart
    Private WithEvents _kdChart As AxBchartLib.AxBchart
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OverViewUserControl))
        Me._containerPanel = New System.Windows.Forms.Panel()
        Me._gridPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me._parameterGrid = New Syncfusion.Windows.Forms.Grid.GridDataBoundGrid()
        Me._leftHorisontalSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter()
        Me._leftBottomPanel = New System.Windows.Forms.Panel()
        Me._eyringAssPlotPanel = New System.Windows.Forms.Panel()
        Me._kaChart = New AxBchartLib.AxBchart()
        Me._verticalSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter()
        Me._rightPanel = New System.Windows.Forms.Panel()
        Me._vantHoffPlotPanel = New System.Windows.Forms.Panel()
        Me._kBigDChart = New AxBchartLib.AxBchart()
        Me._rightHorisontalSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter()
        Me._rightBottomPanel = New System.Windows.Forms.Panel()
        Me._eyringDisPlotPanel = New System.Windows.Forms.Panel()
        Me._kdChart = New AxBchartLib.AxBchart()
        Me._containerPanel.SuspendLayout()
        Me._gridPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me._parameterGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._leftBottomPanel.SuspendLayout()
        Me._eyringAssPlotPanel.SuspendLayout()
        CType(Me._kaChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._rightPanel.SuspendLayout()
        Me._vantHoffPlotPanel.SuspendLayout()
        CType(Me._kBigDChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._rightBottomPanel.SuspendLayout()
        Me._eyringDisPlotPanel.SuspendLayout()
        CType(Me._kdChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_containerPanel
        '
        Me._containerPanel.Controls.Add(Me._gridPanel)
        Me._containerPanel.Controls.Add(Me._leftHorisontalSplitter)
        Me._containerPanel.Controls.Add(Me._leftBottomPanel)
        Me._containerPanel.Controls.Add(Me._verticalSplitter)
        Me._containerPanel.Controls.Add(Me._rightPanel)
        Me._containerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._containerPanel.Location = New System.Drawing.Point(0, 0)
        Me._containerPanel.Name = "_containerPanel"
        Me._containerPanel.Size = New System.Drawing.Size(792, 536)
        Me._containerPanel.TabIndex = 0
        '
        '_gridPanel
        '
        Me._gridPanel.Controls.Add(Me.GroupBox1)
        Me._gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gridPanel.Location = New System.Drawing.Point(0, 0)
        Me._gridPanel.Name = "_gridPanel"
        Me._gridPanel.Size = New System.Drawing.Size(378, 258)
        Me._gridPanel.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._parameterGrid)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(378, 258)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thermodynamic Overview"
        '
        '_parameterGrid
        '
        Me._parameterGrid.AllowDragSelectedCols = True
        Me._parameterGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parameterGrid.Location = New System.Drawing.Point(3, 16)
        Me._parameterGrid.Name = "_parameterGrid"
        Me._parameterGrid.OptimizeInsertRemoveCells = True
        Me._parameterGrid.ShowCurrentCellBorderBehavior = CType(4, Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder)
        Me._parameterGrid.Size = New System.Drawing.Size(372, 239)
        Me._parameterGrid.SmartSizeBox = False
        Me._parameterGrid.SortBehavior = Syncfusion.Windows.Forms.Grid.GridSortBehavior.DoubleClick
        Me._parameterGrid.TabIndex = 0
        Me._parameterGrid.Text = "GridDataBoundGrid1"
        Me._parameterGrid.UseListChangedEvent = True
        '
        '_leftHorisontalSplitter
        '
        Me._leftHorisontalSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._leftHorisontalSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._leftHorisontalSplitter.Location = New System.Drawing.Point(0, 258)
        Me._leftHorisontalSplitter.MinExtra = 200
        Me._leftHorisontalSplitter.MinSize = 200
        Me._leftHorisontalSplitter.Name = "_leftHorisontalSplitter"
        Me._leftHorisontalSplitter.Size = New System.Drawing.Size(378, 6)
        Me._leftHorisontalSplitter.TabIndex = 1
        Me._leftHorisontalSplitter.TabStop = False
        '
        '_leftBottomPanel
        '
        Me._leftBottomPanel.Controls.Add(Me._eyringAssPlotPanel)
        Me._leftBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._leftBottomPanel.Location = New System.Drawing.Point(0, 264)
        Me._leftBottomPanel.Name = "_leftBottomPanel"
        Me._leftBottomPanel.Size = New System.Drawing.Size(378, 272)
        Me._leftBottomPanel.TabIndex = 2
        '
        '_eyringAssPlotPanel
        '
        Me._eyringAssPlotPanel.Controls.Add(Me._kaChart)
        Me._eyringAssPlotPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringAssPlotPanel.Location = New System.Drawing.Point(0, 0)
        Me._eyringAssPlotPanel.Name = "_eyringAssPlotPanel"
        Me._eyringAssPlotPanel.Size = New System.Drawing.Size(378, 272)
        Me._eyringAssPlotPanel.TabIndex = 3
        '
        '_kaChart
        '
        Me._kaChart.ContainingControl = Me
        Me._kaChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._kaChart.Location = New System.Drawing.Point(0, 0)
        Me._kaChart.Name = "_kaChart"
        Me._kaChart.OcxState = CType(resources.GetObject("_kaChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._kaChart.Size = New System.Drawing.Size(378, 272)
        Me._kaChart.TabIndex = 0
        '
        '_verticalSplitter
        '
        Me._verticalSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._verticalSplitter.Dock = System.Windows.Forms.DockStyle.Right
        Me._verticalSplitter.Location = New System.Drawing.Point(378, 0)
        Me._verticalSplitter.MinExtra = 200
        Me._verticalSplitter.MinSize = 200
        Me._verticalSplitter.Name = "_verticalSplitter"
        Me._verticalSplitter.Size = New System.Drawing.Size(6, 536)
        Me._verticalSplitter.TabIndex = 0
        Me._verticalSplitter.TabStop = False
        '
        '_rightPanel
        '
        Me._rightPanel.Controls.Add(Me._vantHoffPlotPanel)
        Me._rightPanel.Controls.Add(Me._rightHorisontalSplitter)
        Me._rightPanel.Controls.Add(Me._rightBottomPanel)
        Me._rightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._rightPanel.Location = New System.Drawing.Point(384, 0)
        Me._rightPanel.Name = "_rightPanel"
        Me._rightPanel.Size = New System.Drawing.Size(408, 536)
        Me._rightPanel.TabIndex = 0
        '
        '_vantHoffPlotPanel
        '
        Me._vantHoffPlotPanel.Controls.Add(Me._kBigDChart)
        Me._vantHoffPlotPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._vantHoffPlotPanel.Location = New System.Drawing.Point(0, 0)
        Me._vantHoffPlotPanel.Name = "_vantHoffPlotPanel"
        Me._vantHoffPlotPanel.Size = New System.Drawing.Size(408, 258)
        Me._vantHoffPlotPanel.TabIndex = 5
        '
        '_kBigDChart
        '
        Me._kBigDChart.ContainingControl = Me
        Me._kBigDChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._kBigDChart.Location = New System.Drawing.Point(0, 0)
        Me._kBigDChart.Name = "_kBigDChart"
        Me._kBigDChart.OcxState = CType(resources.GetObject("_kBigDChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._kBigDChart.Size = New System.Drawing.Size(408, 258)
        Me._kBigDChart.TabIndex = 0
        '
        '_rightHorisontalSplitter
        '
        Me._rightHorisontalSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._rightHorisontalSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._rightHorisontalSplitter.Location = New System.Drawing.Point(0, 258)
        Me._rightHorisontalSplitter.MinExtra = 200
        Me._rightHorisontalSplitter.MinSize = 200
        Me._rightHorisontalSplitter.Name = "_rightHorisontalSplitter"
        Me._rightHorisontalSplitter.Size = New System.Drawing.Size(408, 6)
        Me._rightHorisontalSplitter.TabIndex = 0
        Me._rightHorisontalSplitter.TabStop = False
        '
        '_rightBottomPanel
        '
        Me._rightBottomPanel.Controls.Add(Me._eyringDisPlotPanel)
        Me._rightBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._rightBottomPanel.Location = New System.Drawing.Point(0, 264)
        Me._rightBottomPanel.Name = "_rightBottomPanel"
        Me._rightBottomPanel.Size = New System.Drawing.Size(408, 272)
        Me._rightBottomPanel.TabIndex = 0
        '
        '_eyringDisPlotPanel
        '
        Me._eyringDisPlotPanel.Controls.Add(Me._kdChart)
        Me._eyringDisPlotPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringDisPlotPanel.Location = New System.Drawing.Point(0, 0)
        Me._eyringDisPlotPanel.Name = "_eyringDisPlotPanel"
        Me._eyringDisPlotPanel.Size = New System.Drawing.Size(408, 272)
        Me._eyringDisPlotPanel.TabIndex = 3
        '
        '_kdChart
        '
        Me._kdChart.ContainingControl = Me
        Me._kdChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._kdChart.Location = New System.Drawing.Point(0, 0)
        Me._kdChart.Name = "_kdChart"
        Me._kdChart.OcxState = CType(resources.GetObject("_kdChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._kdChart.Size = New System.Drawing.Size(408, 272)
        Me._kdChart.TabIndex = 0
        '
        'OverViewUserControl
        '
        Me.Controls.Add(Me._containerPanel)
        Me.Name = "OverViewUserControl"
        Me.Size = New System.Drawing.Size(792, 536)
        Me._containerPanel.ResumeLayout(False)
        Me._gridPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me._parameterGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._leftBottomPanel.ResumeLayout(False)
        Me._eyringAssPlotPanel.ResumeLayout(False)
        CType(Me._kaChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._rightPanel.ResumeLayout(False)
        Me._vantHoffPlotPanel.ResumeLayout(False)
        CType(Me._kBigDChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._rightBottomPanel.ResumeLayout(False)
        Me._eyringDisPlotPanel.ResumeLayout(False)
        CType(Me._kdChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
