Partial Friend Class AffinityStepUserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AffinityStepUserControl))
        Me._topPanel = New System.Windows.Forms.Panel
        Me._concBValueLabel = New System.Windows.Forms.Label
        Me._concBLabel = New System.Windows.Forms.Label
        Me._sampleNameLabel = New System.Windows.Forms.Label
        Me._sampleLabel = New System.Windows.Forms.Label
        Me._padPanel2 = New System.Windows.Forms.Panel
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._chartGroupBox = New System.Windows.Forms.GroupBox
        Me._chartPanel = New System.Windows.Forms.Panel
        Me._chart = New AxBchartLib.AxBchart
        Me._affinitySplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._sampleInfoGroupBox = New System.Windows.Forms.GroupBox
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._padPanel = New System.Windows.Forms.Panel
        Me._parameterRichTextBox = New System.Windows.Forms.RichTextBox
        Me._topPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._chartGroupBox.SuspendLayout()
        Me._chartPanel.SuspendLayout()
        CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._sampleInfoGroupBox.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._concBValueLabel)
        Me._topPanel.Controls.Add(Me._concBLabel)
        Me._topPanel.Controls.Add(Me._sampleNameLabel)
        Me._topPanel.Controls.Add(Me._sampleLabel)
        Me._topPanel.Controls.Add(Me._padPanel2)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(704, 32)
        Me._topPanel.TabIndex = 0
        '
        '_concBValueLabel
        '
        Me._concBValueLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._concBValueLabel.Location = New System.Drawing.Point(442, 0)
        Me._concBValueLabel.Name = "_concBValueLabel"
        Me._concBValueLabel.Size = New System.Drawing.Size(262, 32)
        Me._concBValueLabel.TabIndex = 4
        Me._concBValueLabel.Text = "_concBValueLabel"
        Me._concBValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_concBLabel
        '
        Me._concBLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._concBLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._concBLabel.Location = New System.Drawing.Point(284, 0)
        Me._concBLabel.Name = "_concBLabel"
        Me._concBLabel.Size = New System.Drawing.Size(158, 32)
        Me._concBLabel.TabIndex = 1
        Me._concBLabel.Text = "Constant concentration B:"
        Me._concBLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_sampleNameLabel
        '
        Me._sampleNameLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._sampleNameLabel.Location = New System.Drawing.Point(62, 0)
        Me._sampleNameLabel.Name = "_sampleNameLabel"
        Me._sampleNameLabel.Size = New System.Drawing.Size(222, 32)
        Me._sampleNameLabel.TabIndex = 3
        Me._sampleNameLabel.Text = "_sampleNameLabel"
        Me._sampleNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_sampleLabel
        '
        Me._sampleLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._sampleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sampleLabel.Location = New System.Drawing.Point(10, 0)
        Me._sampleLabel.Name = "_sampleLabel"
        Me._sampleLabel.Size = New System.Drawing.Size(52, 32)
        Me._sampleLabel.TabIndex = 0
        Me._sampleLabel.Text = "Sample:"
        Me._sampleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_padPanel2
        '
        Me._padPanel2.Dock = System.Windows.Forms.DockStyle.Left
        Me._padPanel2.Location = New System.Drawing.Point(0, 0)
        Me._padPanel2.Name = "_padPanel2"
        Me._padPanel2.Size = New System.Drawing.Size(10, 32)
        Me._padPanel2.TabIndex = 2
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._chartGroupBox)
        Me._bottomPanel.Controls.Add(Me._affinitySplitter)
        Me._bottomPanel.Controls.Add(Me._sampleInfoGroupBox)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bottomPanel.Location = New System.Drawing.Point(0, 32)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(704, 432)
        Me._bottomPanel.TabIndex = 4
        '
        '_chartGroupBox
        '
        Me._chartGroupBox.Controls.Add(Me._chartPanel)
        Me._chartGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._chartGroupBox.Location = New System.Drawing.Point(291, 0)
        Me._chartGroupBox.Name = "_chartGroupBox"
        Me._chartGroupBox.Size = New System.Drawing.Size(413, 432)
        Me._chartGroupBox.TabIndex = 4
        Me._chartGroupBox.TabStop = False
        Me._chartGroupBox.Text = "C&oncentration curve"
        '
        '_chartPanel
        '
        Me._chartPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._chartPanel.Controls.Add(Me._chart)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(3, 17)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(407, 412)
        Me._chartPanel.TabIndex = 1
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.OcxState = CType(resources.GetObject("_chart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._chart.Size = New System.Drawing.Size(405, 410)
        Me._chart.TabIndex = 1
        '
        '_affinitySplitter
        '
        Me._affinitySplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._affinitySplitter.Location = New System.Drawing.Point(285, 0)
        Me._affinitySplitter.Name = "_affinitySplitter"
        Me._affinitySplitter.Size = New System.Drawing.Size(6, 432)
        Me._affinitySplitter.TabIndex = 6
        Me._affinitySplitter.TabStop = False
        '
        '_sampleInfoGroupBox
        '
        Me._sampleInfoGroupBox.Controls.Add(Me._grid)
        Me._sampleInfoGroupBox.Controls.Add(Me._padPanel)
        Me._sampleInfoGroupBox.Controls.Add(Me._parameterRichTextBox)
        Me._sampleInfoGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._sampleInfoGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._sampleInfoGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._sampleInfoGroupBox.Name = "_sampleInfoGroupBox"
        Me._sampleInfoGroupBox.Size = New System.Drawing.Size(285, 432)
        Me._sampleInfoGroupBox.TabIndex = 5
        Me._sampleInfoGroupBox.TabStop = False
        Me._sampleInfoGroupBox.Text = "&Sample table"
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(3, 17)
        Me._grid.Name = "_grid"
        Me._grid.Size = New System.Drawing.Size(279, 317)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 2
        Me._grid.Text = "GridControl1"
        '
        '_padPanel
        '
        Me._padPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._padPanel.Location = New System.Drawing.Point(3, 334)
        Me._padPanel.Name = "_padPanel"
        Me._padPanel.Size = New System.Drawing.Size(279, 5)
        Me._padPanel.TabIndex = 4
        '
        '_parameterRichTextBox
        '
        Me._parameterRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._parameterRichTextBox.DetectUrls = False
        Me._parameterRichTextBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._parameterRichTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._parameterRichTextBox.Location = New System.Drawing.Point(3, 339)
        Me._parameterRichTextBox.Name = "_parameterRichTextBox"
        Me._parameterRichTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me._parameterRichTextBox.Size = New System.Drawing.Size(279, 90)
        Me._parameterRichTextBox.TabIndex = 3
        Me._parameterRichTextBox.Text = ""
        '
        'AffinityStepUserControl
        '
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._topPanel)
        Me.Name = "AffinityStepUserControl"
        Me.Size = New System.Drawing.Size(704, 464)
        Me._topPanel.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._chartGroupBox.ResumeLayout(False)
        Me._chartPanel.ResumeLayout(False)
        CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._sampleInfoGroupBox.ResumeLayout(False)
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _chartGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _chartPanel As System.Windows.Forms.Panel
    Friend WithEvents _chart As AxBchartLib.AxBchart
    Friend WithEvents _sampleInfoGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _parameterRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _affinitySplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _padPanel As System.Windows.Forms.Panel
    Friend WithEvents _sampleLabel As System.Windows.Forms.Label
    Friend WithEvents _padPanel2 As System.Windows.Forms.Panel
    Friend WithEvents _concBLabel As System.Windows.Forms.Label
    Friend WithEvents _sampleNameLabel As System.Windows.Forms.Label
    Friend WithEvents _concBValueLabel As System.Windows.Forms.Label

End Class
