Partial Class ThermodynamicsUserControl
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private WithEvents _containerPanel As Panel
    Private WithEvents _rightPanel As Panel
    Private WithEvents _leftBottomPanel As Panel
    Private WithEvents _verticalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _leftHorisontalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _rightBottomPanel As Panel
    Private WithEvents _rightHorisontalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _eyringAssPrameterPanel As Panel
    Private WithEvents _eyringAssociationRichTextBox As System.Windows.Forms.RichTextBox
    Private WithEvents _vantHoffParameterPanel As Panel
    Private WithEvents _eyringDisPrameterPanel As Panel
    Private WithEvents _eyringDissociationRichTextBox As System.Windows.Forms.RichTextBox
    Private WithEvents _vantHoffRichTextBox As System.Windows.Forms.RichTextBox

    'Chart member variables
    Private WithEvents _eyringAssPlotPanel As Panel
    Private WithEvents _eyringAssociationChart As AxBchartLib.AxBchart

    Private WithEvents _vantHoffPlotPanel As Panel
    Private WithEvents _vantHoffChart As AxBchartLib.AxBchart

    Private WithEvents _eyringDisPlotPanel As Panel
    Private WithEvents _eyringDisChart As AxBchartLib.AxBchart

    Private WithEvents _gridPanel As Panel
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents _temperaturePanel As System.Windows.Forms.Panel
    Private WithEvents _parameterGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
    Private WithEvents _messageEyringAssPlotLabel As System.Windows.Forms.Label
    Private WithEvents _messageEyringDissPlotLabel As System.Windows.Forms.Label
    Private WithEvents _messageVantHoffPloLabel As System.Windows.Forms.Label
    Private WithEvents _vantHoffLabel As System.Windows.Forms.Label
    Friend WithEvents _vantHoffFittingFunctionLabel As System.Windows.Forms.Label
    Friend WithEvents _eyringLabel As System.Windows.Forms.Label
    Friend WithEvents _eyringFittingFunctionLabel As System.Windows.Forms.Label
    Friend WithEvents _vantHoffFittingFunctionComboBox As System.Windows.Forms.ComboBox

#Region "Component Designer generated code"

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ThermodynamicsUserControl))
        Me._containerPanel = New System.Windows.Forms.Panel
        Me._gridPanel = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me._parameterGrid = New Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
        Me._temperaturePanel = New System.Windows.Forms.Panel
        Me._eyringFittingFunctionLabel = New System.Windows.Forms.Label
        Me._eyringLabel = New System.Windows.Forms.Label
        Me._vantHoffLabel = New System.Windows.Forms.Label
        Me._vantHoffFittingFunctionLabel = New System.Windows.Forms.Label
        Me._vantHoffFittingFunctionComboBox = New System.Windows.Forms.ComboBox
        Me._leftHorisontalSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._leftBottomPanel = New System.Windows.Forms.Panel
        Me._eyringAssPlotPanel = New System.Windows.Forms.Panel
        Me._eyringAssociationChart = New AxBchartLib.AxBchart
        Me._eyringAssPrameterPanel = New System.Windows.Forms.Panel
        Me._messageEyringAssPlotLabel = New System.Windows.Forms.Label
        Me._eyringAssociationRichTextBox = New System.Windows.Forms.RichTextBox
        Me._verticalSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._rightPanel = New System.Windows.Forms.Panel
        Me._vantHoffPlotPanel = New System.Windows.Forms.Panel
        Me._vantHoffChart = New AxBchartLib.AxBchart
        Me._vantHoffParameterPanel = New System.Windows.Forms.Panel
        Me._messageVantHoffPloLabel = New System.Windows.Forms.Label
        Me._vantHoffRichTextBox = New System.Windows.Forms.RichTextBox
        Me._rightHorisontalSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._rightBottomPanel = New System.Windows.Forms.Panel
        Me._eyringDisPlotPanel = New System.Windows.Forms.Panel
        Me._eyringDisChart = New AxBchartLib.AxBchart
        Me._eyringDisPrameterPanel = New System.Windows.Forms.Panel
        Me._messageEyringDissPlotLabel = New System.Windows.Forms.Label
        Me._eyringDissociationRichTextBox = New System.Windows.Forms.RichTextBox
        Me._containerPanel.SuspendLayout()
        Me._gridPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me._parameterGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._temperaturePanel.SuspendLayout()
        Me._leftBottomPanel.SuspendLayout()
        Me._eyringAssPlotPanel.SuspendLayout()
        CType(Me._eyringAssociationChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._eyringAssPrameterPanel.SuspendLayout()
        Me._rightPanel.SuspendLayout()
        Me._vantHoffPlotPanel.SuspendLayout()
        CType(Me._vantHoffChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._vantHoffParameterPanel.SuspendLayout()
        Me._rightBottomPanel.SuspendLayout()
        Me._eyringDisPlotPanel.SuspendLayout()
        CType(Me._eyringDisChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._eyringDisPrameterPanel.SuspendLayout()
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
        Me.GroupBox1.Controls.Add(Me._temperaturePanel)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(378, 258)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calculated Thermodynamic Parameters"
        '
        '_parameterGrid
        '
        Me._parameterGrid.AllowDragSelectedCols = True
        Me._parameterGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parameterGrid.Location = New System.Drawing.Point(3, 72)
        Me._parameterGrid.Name = "_parameterGrid"
        Me._parameterGrid.OptimizeInsertRemoveCells = True
        Me._parameterGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.HideAlways
        Me._parameterGrid.Size = New System.Drawing.Size(372, 183)
        Me._parameterGrid.SmartSizeBox = False
        Me._parameterGrid.SortBehavior = Syncfusion.Windows.Forms.Grid.GridSortBehavior.DoubleClick
        Me._parameterGrid.TabIndex = 1
        Me._parameterGrid.Text = "GridDataBoundGrid1"
        Me._parameterGrid.UseListChangedEvent = True
        '
        '_temperaturePanel
        '
        Me._temperaturePanel.Controls.Add(Me._eyringFittingFunctionLabel)
        Me._temperaturePanel.Controls.Add(Me._eyringLabel)
        Me._temperaturePanel.Controls.Add(Me._vantHoffLabel)
        Me._temperaturePanel.Controls.Add(Me._vantHoffFittingFunctionLabel)
        Me._temperaturePanel.Controls.Add(Me._vantHoffFittingFunctionComboBox)
        Me._temperaturePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._temperaturePanel.Location = New System.Drawing.Point(3, 16)
        Me._temperaturePanel.Name = "_temperaturePanel"
        Me._temperaturePanel.Size = New System.Drawing.Size(372, 56)
        Me._temperaturePanel.TabIndex = 0
        '
        '_eyringFittingFunctionLabel
        '
        Me._eyringFittingFunctionLabel.Location = New System.Drawing.Point(144, 32)
        Me._eyringFittingFunctionLabel.Name = "_eyringFittingFunctionLabel"
        Me._eyringFittingFunctionLabel.Size = New System.Drawing.Size(40, 16)
        Me._eyringFittingFunctionLabel.TabIndex = 18
        Me._eyringFittingFunctionLabel.Text = ThermodynamicsUserControl.FITTING_LINEAR
        '
        '_eyringLabel
        '
        Me._eyringLabel.Location = New System.Drawing.Point(5, 32)
        Me._eyringLabel.Name = "_eyringLabel"
        Me._eyringLabel.Size = New System.Drawing.Size(128, 16)
        Me._eyringLabel.TabIndex = 17
        Me._eyringLabel.Text = "Fitting function (Eyring):"
        '
        '_vantHoffLabel
        '
        Me._vantHoffLabel.Location = New System.Drawing.Point(5, 8)
        Me._vantHoffLabel.Name = "_vantHoffLabel"
        Me._vantHoffLabel.Size = New System.Drawing.Size(139, 16)
        Me._vantHoffLabel.TabIndex = 0
        Me._vantHoffLabel.Text = "Fitting function (van't Hoff):"
        '
        '_vantHoffFittingFunctionLabel
        '
        Me._vantHoffFittingFunctionLabel.Location = New System.Drawing.Point(144, 8)
        Me._vantHoffFittingFunctionLabel.Name = "_vantHoffFittingFunctionLabel"
        Me._vantHoffFittingFunctionLabel.Size = New System.Drawing.Size(100, 16)
        Me._vantHoffFittingFunctionLabel.TabIndex = 16
        '
        '_vantHoffFittingFunctionComboBox
        '
        Me._vantHoffFittingFunctionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._vantHoffFittingFunctionComboBox.Location = New System.Drawing.Point(144, 8)
        Me._vantHoffFittingFunctionComboBox.Name = "_vantHoffFittingFunctionComboBox"
        Me._vantHoffFittingFunctionComboBox.Size = New System.Drawing.Size(120, 21)
        Me._vantHoffFittingFunctionComboBox.TabIndex = 15
        '
        '_leftHorisontalSplitter
        '
        Me._leftHorisontalSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.SingleBorder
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
        Me._leftBottomPanel.Controls.Add(Me._eyringAssPrameterPanel)
        Me._leftBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._leftBottomPanel.Location = New System.Drawing.Point(0, 264)
        Me._leftBottomPanel.Name = "_leftBottomPanel"
        Me._leftBottomPanel.Size = New System.Drawing.Size(378, 272)
        Me._leftBottomPanel.TabIndex = 2
        '
        '_eyringAssPlotPanel
        '
        Me._eyringAssPlotPanel.Controls.Add(Me._eyringAssociationChart)
        Me._eyringAssPlotPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringAssPlotPanel.Location = New System.Drawing.Point(0, 0)
        Me._eyringAssPlotPanel.Name = "_eyringAssPlotPanel"
        Me._eyringAssPlotPanel.Size = New System.Drawing.Size(378, 232)
        Me._eyringAssPlotPanel.TabIndex = 3
        '
        '_eyringAssociationChart
        '
        Me._eyringAssociationChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringAssociationChart.Location = New System.Drawing.Point(0, 0)
        Me._eyringAssociationChart.Name = "_eyringAssociationChart"
        Me._eyringAssociationChart.OcxState = CType(resources.GetObject("_eyringAssociationChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._eyringAssociationChart.Size = New System.Drawing.Size(378, 232)
        Me._eyringAssociationChart.TabIndex = 0
        '
        '_eyringAssPrameterPanel
        '
        Me._eyringAssPrameterPanel.Controls.Add(Me._messageEyringAssPlotLabel)
        Me._eyringAssPrameterPanel.Controls.Add(Me._eyringAssociationRichTextBox)
        Me._eyringAssPrameterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._eyringAssPrameterPanel.Location = New System.Drawing.Point(0, 232)
        Me._eyringAssPrameterPanel.Name = "_eyringAssPrameterPanel"
        Me._eyringAssPrameterPanel.Size = New System.Drawing.Size(378, 40)
        Me._eyringAssPrameterPanel.TabIndex = 2
        '
        '_messageEyringAssPlotLabel
        '
        Me._messageEyringAssPlotLabel.BackColor = System.Drawing.Color.White
        Me._messageEyringAssPlotLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._messageEyringAssPlotLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._messageEyringAssPlotLabel.ForeColor = System.Drawing.Color.Red
        Me._messageEyringAssPlotLabel.Location = New System.Drawing.Point(0, 0)
        Me._messageEyringAssPlotLabel.Name = "_messageEyringAssPlotLabel"
        Me._messageEyringAssPlotLabel.Size = New System.Drawing.Size(378, 40)
        Me._messageEyringAssPlotLabel.TabIndex = 0
        Me._messageEyringAssPlotLabel.Text = "                Some of the imported evaluations do not have valid ka."
        Me._messageEyringAssPlotLabel.Visible = False
        '
        '_eyringAssociationRichTextBox
        '
        Me._eyringAssociationRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringAssociationRichTextBox.Location = New System.Drawing.Point(0, 0)
        Me._eyringAssociationRichTextBox.Name = "_eyringAssociationRichTextBox"
        Me._eyringAssociationRichTextBox.Size = New System.Drawing.Size(378, 40)
        Me._eyringAssociationRichTextBox.TabIndex = 4
        Me._eyringAssociationRichTextBox.Text = ""
        '
        '_verticalSplitter
        '
        Me._verticalSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.SingleBorder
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
        Me._rightPanel.Controls.Add(Me._vantHoffParameterPanel)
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
        Me._vantHoffPlotPanel.Controls.Add(Me._vantHoffChart)
        Me._vantHoffPlotPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._vantHoffPlotPanel.Location = New System.Drawing.Point(0, 0)
        Me._vantHoffPlotPanel.Name = "_vantHoffPlotPanel"
        Me._vantHoffPlotPanel.Size = New System.Drawing.Size(408, 218)
        Me._vantHoffPlotPanel.TabIndex = 5
        '
        '_vantHoffChart
        '
        Me._vantHoffChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._vantHoffChart.Location = New System.Drawing.Point(0, 0)
        Me._vantHoffChart.Name = "_vantHoffChart"
        Me._vantHoffChart.OcxState = CType(resources.GetObject("_vantHoffChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._vantHoffChart.Size = New System.Drawing.Size(408, 218)
        Me._vantHoffChart.TabIndex = 0
        '
        '_vantHoffParameterPanel
        '
        Me._vantHoffParameterPanel.Controls.Add(Me._messageVantHoffPloLabel)
        Me._vantHoffParameterPanel.Controls.Add(Me._vantHoffRichTextBox)
        Me._vantHoffParameterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._vantHoffParameterPanel.Location = New System.Drawing.Point(0, 218)
        Me._vantHoffParameterPanel.Name = "_vantHoffParameterPanel"
        Me._vantHoffParameterPanel.Size = New System.Drawing.Size(408, 40)
        Me._vantHoffParameterPanel.TabIndex = 4
        '
        '_messageVantHoffPloLabel
        '
        Me._messageVantHoffPloLabel.BackColor = System.Drawing.Color.White
        Me._messageVantHoffPloLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._messageVantHoffPloLabel.ForeColor = System.Drawing.Color.Red
        Me._messageVantHoffPloLabel.Location = New System.Drawing.Point(0, 0)
        Me._messageVantHoffPloLabel.Name = "_messageVantHoffPloLabel"
        Me._messageVantHoffPloLabel.Size = New System.Drawing.Size(408, 40)
        Me._messageVantHoffPloLabel.TabIndex = 0
        Me._messageVantHoffPloLabel.Text = "             Some of the imported evaluations do not have valid KDs."
        Me._messageVantHoffPloLabel.Visible = False
        '
        '_vantHoffRichTextBox
        '
        Me._vantHoffRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._vantHoffRichTextBox.Location = New System.Drawing.Point(0, 0)
        Me._vantHoffRichTextBox.Name = "_vantHoffRichTextBox"
        Me._vantHoffRichTextBox.Size = New System.Drawing.Size(408, 40)
        Me._vantHoffRichTextBox.TabIndex = 3
        Me._vantHoffRichTextBox.Text = ""
        '
        '_rightHorisontalSplitter
        '
        Me._rightHorisontalSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.SingleBorder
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
        Me._rightBottomPanel.Controls.Add(Me._eyringDisPrameterPanel)
        Me._rightBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._rightBottomPanel.Location = New System.Drawing.Point(0, 264)
        Me._rightBottomPanel.Name = "_rightBottomPanel"
        Me._rightBottomPanel.Size = New System.Drawing.Size(408, 272)
        Me._rightBottomPanel.TabIndex = 0
        '
        '_eyringDisPlotPanel
        '
        Me._eyringDisPlotPanel.Controls.Add(Me._eyringDisChart)
        Me._eyringDisPlotPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringDisPlotPanel.Location = New System.Drawing.Point(0, 0)
        Me._eyringDisPlotPanel.Name = "_eyringDisPlotPanel"
        Me._eyringDisPlotPanel.Size = New System.Drawing.Size(408, 232)
        Me._eyringDisPlotPanel.TabIndex = 3
        '
        '_eyringDisChart
        '
        Me._eyringDisChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringDisChart.Location = New System.Drawing.Point(0, 0)
        Me._eyringDisChart.Name = "_eyringDisChart"
        Me._eyringDisChart.OcxState = CType(resources.GetObject("_eyringDisChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._eyringDisChart.Size = New System.Drawing.Size(408, 232)
        Me._eyringDisChart.TabIndex = 0
        '
        '_eyringDisPrameterPanel
        '
        Me._eyringDisPrameterPanel.Controls.Add(Me._messageEyringDissPlotLabel)
        Me._eyringDisPrameterPanel.Controls.Add(Me._eyringDissociationRichTextBox)
        Me._eyringDisPrameterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._eyringDisPrameterPanel.Location = New System.Drawing.Point(0, 232)
        Me._eyringDisPrameterPanel.Name = "_eyringDisPrameterPanel"
        Me._eyringDisPrameterPanel.Size = New System.Drawing.Size(408, 40)
        Me._eyringDisPrameterPanel.TabIndex = 2
        '
        '_messageEyringDissPlotLabel
        '
        Me._messageEyringDissPlotLabel.BackColor = System.Drawing.Color.White
        Me._messageEyringDissPlotLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._messageEyringDissPlotLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._messageEyringDissPlotLabel.ForeColor = System.Drawing.Color.Red
        Me._messageEyringDissPlotLabel.Location = New System.Drawing.Point(0, 0)
        Me._messageEyringDissPlotLabel.Name = "_messageEyringDissPlotLabel"
        Me._messageEyringDissPlotLabel.Size = New System.Drawing.Size(408, 40)
        Me._messageEyringDissPlotLabel.TabIndex = 0
        Me._messageEyringDissPlotLabel.Text = "             Some of the imported evaluations do not have valid kd."
        Me._messageEyringDissPlotLabel.Visible = False
        '
        '_eyringDissociationRichTextBox
        '
        Me._eyringDissociationRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._eyringDissociationRichTextBox.Location = New System.Drawing.Point(0, 0)
        Me._eyringDissociationRichTextBox.Name = "_eyringDissociationRichTextBox"
        Me._eyringDissociationRichTextBox.Size = New System.Drawing.Size(408, 40)
        Me._eyringDissociationRichTextBox.TabIndex = 5
        Me._eyringDissociationRichTextBox.Text = ""
        '
        'ThermodynamicsUserControl
        '
        Me.Controls.Add(Me._containerPanel)
        Me.Name = "ThermodynamicsUserControl"
        Me.Size = New System.Drawing.Size(792, 536)
        Me._containerPanel.ResumeLayout(False)
        Me._gridPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me._parameterGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._temperaturePanel.ResumeLayout(False)
        Me._leftBottomPanel.ResumeLayout(False)
        Me._eyringAssPlotPanel.ResumeLayout(False)
        CType(Me._eyringAssociationChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._eyringAssPrameterPanel.ResumeLayout(False)
        Me._rightPanel.ResumeLayout(False)
        Me._vantHoffPlotPanel.ResumeLayout(False)
        CType(Me._vantHoffChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._vantHoffParameterPanel.ResumeLayout(False)
        Me._rightBottomPanel.ResumeLayout(False)
        Me._eyringDisPlotPanel.ResumeLayout(False)
        CType(Me._eyringDisChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._eyringDisPrameterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region 'Component Designer generated code

End Class
