Imports Syncfusion.Windows.Forms.Grid
Imports AxBchartlib

Partial Class ConcentrationStepUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents _curveSettingsPanel As System.Windows.Forms.Panel
    Private WithEvents _graphPanel As System.Windows.Forms.Panel
    Private WithEvents _curveSettingsGroup As System.Windows.Forms.GroupBox
    Private WithEvents _sensorgramLabel As System.Windows.Forms.Label
    Private WithEvents _sensorgramComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _reportPointLabel As System.Windows.Forms.Label
    Private WithEvents _reportPointComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _responseTypeLabel As System.Windows.Forms.Label
    Private WithEvents _fittingFunctionComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _responseTypeComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _fittingFunctionLabel As System.Windows.Forms.Label
    Private WithEvents _sampleSelctionGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _calibrationCurveLabel As System.Windows.Forms.Label
    Private WithEvents _calibrationCurveComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _graphGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _calibrationChart As AxBchart
    Private WithEvents _fittingParameterPanel As System.Windows.Forms.Panel
    Private WithEvents _curveSeriesSelectionPanel As System.Windows.Forms.Panel
    Private WithEvents _sampleSeriesComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _sampleSeriesLabel As System.Windows.Forms.Label
    Private WithEvents _concentrationSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _calibrationInfoGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _parameterRichTextBox As System.Windows.Forms.RichTextBox
    Private WithEvents _curveTableInformationPanel As System.Windows.Forms.Panel
    Private WithEvents _curveTablePanel As System.Windows.Forms.Panel
    Private WithEvents _calibrationGrid As GridControl
    Private WithEvents _settingsPanel As System.Windows.Forms.Panel
    Private WithEvents _curveSelectionPanel As System.Windows.Forms.Panel
    Private WithEvents _calibrationCurveSettingsLabel As System.Windows.Forms.Label
    Private WithEvents _sampleSeriesSettingsLabel As System.Windows.Forms.Label
    Private WithEvents _sensorgramResultLabel As System.Windows.Forms.Label
    Private WithEvents _reportPointResultLabel As System.Windows.Forms.Label
    Private WithEvents _responseTypeResultLabel As System.Windows.Forms.Label
    Private WithEvents _fittingFunctionResultLabel As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConcentrationStepUserControl))
        Me._curveSettingsPanel = New System.Windows.Forms.Panel
        Me._curveSettingsGroup = New System.Windows.Forms.GroupBox
        Me._responseTypeComboBox = New System.Windows.Forms.ComboBox
        Me._fittingFunctionComboBox = New System.Windows.Forms.ComboBox
        Me._reportPointComboBox = New System.Windows.Forms.ComboBox
        Me._sensorgramComboBox = New System.Windows.Forms.ComboBox
        Me._fittingFunctionResultLabel = New System.Windows.Forms.Label
        Me._responseTypeResultLabel = New System.Windows.Forms.Label
        Me._reportPointResultLabel = New System.Windows.Forms.Label
        Me._sensorgramResultLabel = New System.Windows.Forms.Label
        Me._responseTypeLabel = New System.Windows.Forms.Label
        Me._reportPointLabel = New System.Windows.Forms.Label
        Me._sensorgramLabel = New System.Windows.Forms.Label
        Me._fittingFunctionLabel = New System.Windows.Forms.Label
        Me._settingsPanel = New System.Windows.Forms.Panel
        Me._curveSeriesSelectionPanel = New System.Windows.Forms.Panel
        Me._sampleSelctionGroupBox = New System.Windows.Forms.GroupBox
        Me._sampleSeriesComboBox = New System.Windows.Forms.ComboBox
        Me._calibrationCurveComboBox = New System.Windows.Forms.ComboBox
        Me._sampleSeriesSettingsLabel = New System.Windows.Forms.Label
        Me._calibrationCurveSettingsLabel = New System.Windows.Forms.Label
        Me._sampleSeriesLabel = New System.Windows.Forms.Label
        Me._calibrationCurveLabel = New System.Windows.Forms.Label
        Me._curveSelectionPanel = New System.Windows.Forms.Panel
        Me._curveTableInformationPanel = New System.Windows.Forms.Panel
        Me._calibrationInfoGroupBox = New System.Windows.Forms.GroupBox
        Me._curveTablePanel = New System.Windows.Forms.Panel
        Me._calibrationGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._fittingParameterPanel = New System.Windows.Forms.Panel
        Me._parameterRichTextBox = New System.Windows.Forms.RichTextBox
        Me._concentrationSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._graphPanel = New System.Windows.Forms.Panel
        Me._graphGroupBox = New System.Windows.Forms.GroupBox
        Me._calibrationChart = New AxBchartLib.AxBchart
        Me._curveSettingsPanel.SuspendLayout()
        Me._curveSettingsGroup.SuspendLayout()
        Me._curveSeriesSelectionPanel.SuspendLayout()
        Me._sampleSelctionGroupBox.SuspendLayout()
        Me._curveTableInformationPanel.SuspendLayout()
        Me._calibrationInfoGroupBox.SuspendLayout()
        Me._curveTablePanel.SuspendLayout()
        CType(Me._calibrationGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._fittingParameterPanel.SuspendLayout()
        Me._graphPanel.SuspendLayout()
        Me._graphGroupBox.SuspendLayout()
        CType(Me._calibrationChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_curveSettingsPanel
        '
        Me._curveSettingsPanel.Controls.Add(Me._curveSettingsGroup)
        Me._curveSettingsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._curveSettingsPanel.Location = New System.Drawing.Point(0, 0)
        Me._curveSettingsPanel.Name = "_curveSettingsPanel"
        Me._curveSettingsPanel.Size = New System.Drawing.Size(780, 64)
        Me._curveSettingsPanel.TabIndex = 0
        '
        '_curveSettingsGroup
        '
        Me._curveSettingsGroup.Controls.Add(Me._responseTypeComboBox)
        Me._curveSettingsGroup.Controls.Add(Me._fittingFunctionComboBox)
        Me._curveSettingsGroup.Controls.Add(Me._reportPointComboBox)
        Me._curveSettingsGroup.Controls.Add(Me._sensorgramComboBox)
        Me._curveSettingsGroup.Controls.Add(Me._fittingFunctionResultLabel)
        Me._curveSettingsGroup.Controls.Add(Me._responseTypeResultLabel)
        Me._curveSettingsGroup.Controls.Add(Me._reportPointResultLabel)
        Me._curveSettingsGroup.Controls.Add(Me._sensorgramResultLabel)
        Me._curveSettingsGroup.Controls.Add(Me._responseTypeLabel)
        Me._curveSettingsGroup.Controls.Add(Me._reportPointLabel)
        Me._curveSettingsGroup.Controls.Add(Me._sensorgramLabel)
        Me._curveSettingsGroup.Controls.Add(Me._fittingFunctionLabel)
        Me._curveSettingsGroup.Controls.Add(Me._settingsPanel)
        Me._curveSettingsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me._curveSettingsGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._curveSettingsGroup.Location = New System.Drawing.Point(0, 0)
        Me._curveSettingsGroup.Name = "_curveSettingsGroup"
        Me._curveSettingsGroup.Size = New System.Drawing.Size(780, 60)
        Me._curveSettingsGroup.TabIndex = 0
        Me._curveSettingsGroup.TabStop = False
        Me._curveSettingsGroup.Text = "Calibration curve settings"
        '
        '_responseTypeComboBox
        '
        Me._responseTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._responseTypeComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._responseTypeComboBox.Location = New System.Drawing.Point(488, 21)
        Me._responseTypeComboBox.Name = "_responseTypeComboBox"
        Me._responseTypeComboBox.Size = New System.Drawing.Size(110, 21)
        Me._responseTypeComboBox.TabIndex = 7
        '
        '_fittingFunctionComboBox
        '
        Me._fittingFunctionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._fittingFunctionComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fittingFunctionComboBox.Location = New System.Drawing.Point(682, 21)
        Me._fittingFunctionComboBox.Name = "_fittingFunctionComboBox"
        Me._fittingFunctionComboBox.Size = New System.Drawing.Size(85, 21)
        Me._fittingFunctionComboBox.TabIndex = 10
        '
        '_reportPointComboBox
        '
        Me._reportPointComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._reportPointComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reportPointComboBox.Location = New System.Drawing.Point(259, 21)
        Me._reportPointComboBox.Name = "_reportPointComboBox"
        Me._reportPointComboBox.Size = New System.Drawing.Size(141, 21)
        Me._reportPointComboBox.TabIndex = 4
        '
        '_sensorgramComboBox
        '
        Me._sensorgramComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._sensorgramComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensorgramComboBox.Location = New System.Drawing.Point(72, 21)
        Me._sensorgramComboBox.Name = "_sensorgramComboBox"
        Me._sensorgramComboBox.Size = New System.Drawing.Size(115, 21)
        Me._sensorgramComboBox.TabIndex = 1
        '
        '_fittingFunctionResultLabel
        '
        Me._fittingFunctionResultLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fittingFunctionResultLabel.Location = New System.Drawing.Point(698, 25)
        Me._fittingFunctionResultLabel.Name = "_fittingFunctionResultLabel"
        Me._fittingFunctionResultLabel.Size = New System.Drawing.Size(72, 17)
        Me._fittingFunctionResultLabel.TabIndex = 11
        Me._fittingFunctionResultLabel.Text = "4 parameter"
        Me._fittingFunctionResultLabel.Visible = False
        '
        '_responseTypeResultLabel
        '
        Me._responseTypeResultLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._responseTypeResultLabel.Location = New System.Drawing.Point(502, 25)
        Me._responseTypeResultLabel.Name = "_responseTypeResultLabel"
        Me._responseTypeResultLabel.Size = New System.Drawing.Size(104, 17)
        Me._responseTypeResultLabel.TabIndex = 8
        Me._responseTypeResultLabel.Text = "Relative response"
        Me._responseTypeResultLabel.Visible = False
        '
        '_reportPointResultLabel
        '
        Me._reportPointResultLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reportPointResultLabel.Location = New System.Drawing.Point(273, 25)
        Me._reportPointResultLabel.Name = "_reportPointResultLabel"
        Me._reportPointResultLabel.Size = New System.Drawing.Size(132, 17)
        Me._reportPointResultLabel.TabIndex = 5
        Me._reportPointResultLabel.Text = "Baseline"
        Me._reportPointResultLabel.Visible = False
        '
        '_sensorgramResultLabel
        '
        Me._sensorgramResultLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensorgramResultLabel.Location = New System.Drawing.Point(86, 25)
        Me._sensorgramResultLabel.Name = "_sensorgramResultLabel"
        Me._sensorgramResultLabel.Size = New System.Drawing.Size(104, 17)
        Me._sensorgramResultLabel.TabIndex = 2
        Me._sensorgramResultLabel.Text = "FC=1 Spot=2-1 corr"
        Me._sensorgramResultLabel.Visible = False
        '
        '_responseTypeLabel
        '
        Me._responseTypeLabel.AutoSize = True
        Me._responseTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._responseTypeLabel.Location = New System.Drawing.Point(408, 25)
        Me._responseTypeLabel.Name = "_responseTypeLabel"
        Me._responseTypeLabel.Size = New System.Drawing.Size(81, 13)
        Me._responseTypeLabel.TabIndex = 6
        Me._responseTypeLabel.Text = "Response &type:"
        '
        '_reportPointLabel
        '
        Me._reportPointLabel.AutoSize = True
        Me._reportPointLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reportPointLabel.Location = New System.Drawing.Point(192, 25)
        Me._reportPointLabel.Name = "_reportPointLabel"
        Me._reportPointLabel.Size = New System.Drawing.Size(68, 13)
        Me._reportPointLabel.TabIndex = 3
        Me._reportPointLabel.Text = "Report &point:"
        '
        '_sensorgramLabel
        '
        Me._sensorgramLabel.AutoSize = True
        Me._sensorgramLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensorgramLabel.Location = New System.Drawing.Point(8, 25)
        Me._sensorgramLabel.Name = "_sensorgramLabel"
        Me._sensorgramLabel.Size = New System.Drawing.Size(66, 13)
        Me._sensorgramLabel.TabIndex = 0
        Me._sensorgramLabel.Text = "Sensor&gram:"
        '
        '_fittingFunctionLabel
        '
        Me._fittingFunctionLabel.AutoSize = True
        Me._fittingFunctionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fittingFunctionLabel.Location = New System.Drawing.Point(605, 25)
        Me._fittingFunctionLabel.Name = "_fittingFunctionLabel"
        Me._fittingFunctionLabel.Size = New System.Drawing.Size(79, 13)
        Me._fittingFunctionLabel.TabIndex = 9
        Me._fittingFunctionLabel.Text = "Fitting f&unction:"
        '
        '_settingsPanel
        '
        Me._settingsPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._settingsPanel.Location = New System.Drawing.Point(8, 16)
        Me._settingsPanel.Name = "_settingsPanel"
        Me._settingsPanel.Size = New System.Drawing.Size(760, 32)
        Me._settingsPanel.TabIndex = 8
        Me._settingsPanel.Visible = False
        '
        '_curveSeriesSelectionPanel
        '
        Me._curveSeriesSelectionPanel.Controls.Add(Me._sampleSelctionGroupBox)
        Me._curveSeriesSelectionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._curveSeriesSelectionPanel.Location = New System.Drawing.Point(0, 64)
        Me._curveSeriesSelectionPanel.Name = "_curveSeriesSelectionPanel"
        Me._curveSeriesSelectionPanel.Size = New System.Drawing.Size(780, 64)
        Me._curveSeriesSelectionPanel.TabIndex = 1
        '
        '_sampleSelctionGroupBox
        '
        Me._sampleSelctionGroupBox.Controls.Add(Me._sampleSeriesComboBox)
        Me._sampleSelctionGroupBox.Controls.Add(Me._calibrationCurveComboBox)
        Me._sampleSelctionGroupBox.Controls.Add(Me._sampleSeriesSettingsLabel)
        Me._sampleSelctionGroupBox.Controls.Add(Me._calibrationCurveSettingsLabel)
        Me._sampleSelctionGroupBox.Controls.Add(Me._sampleSeriesLabel)
        Me._sampleSelctionGroupBox.Controls.Add(Me._calibrationCurveLabel)
        Me._sampleSelctionGroupBox.Controls.Add(Me._curveSelectionPanel)
        Me._sampleSelctionGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._sampleSelctionGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._sampleSelctionGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._sampleSelctionGroupBox.Name = "_sampleSelctionGroupBox"
        Me._sampleSelctionGroupBox.Size = New System.Drawing.Size(780, 60)
        Me._sampleSelctionGroupBox.TabIndex = 0
        Me._sampleSelctionGroupBox.TabStop = False
        Me._sampleSelctionGroupBox.Text = "Calibration curve and sample selection"
        '
        '_sampleSeriesComboBox
        '
        Me._sampleSeriesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._sampleSeriesComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sampleSeriesComboBox.Location = New System.Drawing.Point(51, 21)
        Me._sampleSeriesComboBox.Name = "_sampleSeriesComboBox"
        Me._sampleSeriesComboBox.Size = New System.Drawing.Size(279, 21)
        Me._sampleSeriesComboBox.TabIndex = 1
        '
        '_calibrationCurveComboBox
        '
        Me._calibrationCurveComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._calibrationCurveComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._calibrationCurveComboBox.Location = New System.Drawing.Point(436, 21)
        Me._calibrationCurveComboBox.Name = "_calibrationCurveComboBox"
        Me._calibrationCurveComboBox.Size = New System.Drawing.Size(192, 21)
        Me._calibrationCurveComboBox.TabIndex = 4
        '
        '_sampleSeriesSettingsLabel
        '
        Me._sampleSeriesSettingsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sampleSeriesSettingsLabel.Location = New System.Drawing.Point(60, 25)
        Me._sampleSeriesSettingsLabel.Name = "_sampleSeriesSettingsLabel"
        Me._sampleSeriesSettingsLabel.Size = New System.Drawing.Size(268, 17)
        Me._sampleSeriesSettingsLabel.TabIndex = 2
        Me._sampleSeriesSettingsLabel.Visible = False
        '
        '_calibrationCurveSettingsLabel
        '
        Me._calibrationCurveSettingsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._calibrationCurveSettingsLabel.Location = New System.Drawing.Point(452, 25)
        Me._calibrationCurveSettingsLabel.Name = "_calibrationCurveSettingsLabel"
        Me._calibrationCurveSettingsLabel.Size = New System.Drawing.Size(192, 17)
        Me._calibrationCurveSettingsLabel.TabIndex = 5
        Me._calibrationCurveSettingsLabel.Visible = False
        '
        '_sampleSeriesLabel
        '
        Me._sampleSeriesLabel.AutoSize = True
        Me._sampleSeriesLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sampleSeriesLabel.Location = New System.Drawing.Point(8, 25)
        Me._sampleSeriesLabel.Name = "_sampleSeriesLabel"
        Me._sampleSeriesLabel.Size = New System.Drawing.Size(45, 13)
        Me._sampleSeriesLabel.TabIndex = 0
        Me._sampleSeriesLabel.Text = "&Sample:"
        '
        '_calibrationCurveLabel
        '
        Me._calibrationCurveLabel.AutoSize = True
        Me._calibrationCurveLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._calibrationCurveLabel.Location = New System.Drawing.Point(344, 25)
        Me._calibrationCurveLabel.Name = "_calibrationCurveLabel"
        Me._calibrationCurveLabel.Size = New System.Drawing.Size(89, 13)
        Me._calibrationCurveLabel.TabIndex = 3
        Me._calibrationCurveLabel.Text = "Cali&bration curve:"
        '
        '_curveSelectionPanel
        '
        Me._curveSelectionPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._curveSelectionPanel.Location = New System.Drawing.Point(8, 16)
        Me._curveSelectionPanel.Name = "_curveSelectionPanel"
        Me._curveSelectionPanel.Size = New System.Drawing.Size(760, 32)
        Me._curveSelectionPanel.TabIndex = 4
        Me._curveSelectionPanel.Visible = False
        '
        '_curveTableInformationPanel
        '
        Me._curveTableInformationPanel.Controls.Add(Me._calibrationInfoGroupBox)
        Me._curveTableInformationPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._curveTableInformationPanel.Location = New System.Drawing.Point(0, 128)
        Me._curveTableInformationPanel.Name = "_curveTableInformationPanel"
        Me._curveTableInformationPanel.Size = New System.Drawing.Size(330, 392)
        Me._curveTableInformationPanel.TabIndex = 2
        '
        '_calibrationInfoGroupBox
        '
        Me._calibrationInfoGroupBox.Controls.Add(Me._curveTablePanel)
        Me._calibrationInfoGroupBox.Controls.Add(Me._fittingParameterPanel)
        Me._calibrationInfoGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._calibrationInfoGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._calibrationInfoGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._calibrationInfoGroupBox.Name = "_calibrationInfoGroupBox"
        Me._calibrationInfoGroupBox.Size = New System.Drawing.Size(330, 392)
        Me._calibrationInfoGroupBox.TabIndex = 0
        Me._calibrationInfoGroupBox.TabStop = False
        Me._calibrationInfoGroupBox.Text = "C&alibration table"
        '
        '_curveTablePanel
        '
        Me._curveTablePanel.Controls.Add(Me._calibrationGrid)
        Me._curveTablePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._curveTablePanel.Location = New System.Drawing.Point(3, 17)
        Me._curveTablePanel.Name = "_curveTablePanel"
        Me._curveTablePanel.Size = New System.Drawing.Size(324, 282)
        Me._curveTablePanel.TabIndex = 1
        '
        '_calibrationGrid
        '
        Me._calibrationGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._calibrationGrid.Location = New System.Drawing.Point(0, 0)
        Me._calibrationGrid.Name = "_calibrationGrid"
        Me._calibrationGrid.RowCount = 50
        Me._calibrationGrid.Size = New System.Drawing.Size(324, 282)
        Me._calibrationGrid.SmartSizeBox = False
        Me._calibrationGrid.TabIndex = 0
        '
        '_fittingParameterPanel
        '
        Me._fittingParameterPanel.Controls.Add(Me._parameterRichTextBox)
        Me._fittingParameterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._fittingParameterPanel.Location = New System.Drawing.Point(3, 299)
        Me._fittingParameterPanel.Name = "_fittingParameterPanel"
        Me._fittingParameterPanel.Size = New System.Drawing.Size(324, 90)
        Me._fittingParameterPanel.TabIndex = 2
        '
        '_parameterRichTextBox
        '
        Me._parameterRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parameterRichTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._parameterRichTextBox.Location = New System.Drawing.Point(0, 0)
        Me._parameterRichTextBox.Name = "_parameterRichTextBox"
        Me._parameterRichTextBox.Size = New System.Drawing.Size(324, 90)
        Me._parameterRichTextBox.TabIndex = 0
        Me._parameterRichTextBox.Text = ""
        '
        '_concentrationSplitter
        '
        Me._concentrationSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.NoBorder
        Me._concentrationSplitter.Location = New System.Drawing.Point(330, 128)
        Me._concentrationSplitter.Name = "_concentrationSplitter"
        Me._concentrationSplitter.Size = New System.Drawing.Size(6, 392)
        Me._concentrationSplitter.TabIndex = 0
        Me._concentrationSplitter.TabStop = False
        '
        '_graphPanel
        '
        Me._graphPanel.Controls.Add(Me._graphGroupBox)
        Me._graphPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._graphPanel.Location = New System.Drawing.Point(336, 128)
        Me._graphPanel.Name = "_graphPanel"
        Me._graphPanel.Size = New System.Drawing.Size(444, 392)
        Me._graphPanel.TabIndex = 4
        '
        '_graphGroupBox
        '
        Me._graphGroupBox.Controls.Add(Me._calibrationChart)
        Me._graphGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._graphGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._graphGroupBox.Name = "_graphGroupBox"
        Me._graphGroupBox.Size = New System.Drawing.Size(444, 392)
        Me._graphGroupBox.TabIndex = 0
        Me._graphGroupBox.TabStop = False
        Me._graphGroupBox.Text = "Calibration curve"
        '
        '_calibrationChart
        '
        Me._calibrationChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._calibrationChart.Location = New System.Drawing.Point(3, 16)
        Me._calibrationChart.Name = "_calibrationChart"
        Me._calibrationChart.OcxState = CType(resources.GetObject("_calibrationChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._calibrationChart.Size = New System.Drawing.Size(438, 373)
        Me._calibrationChart.TabIndex = 0
        '
        'ConcentrationStepUserControl
        '
        Me.Controls.Add(Me._graphPanel)
        Me.Controls.Add(Me._concentrationSplitter)
        Me.Controls.Add(Me._curveTableInformationPanel)
        Me.Controls.Add(Me._curveSeriesSelectionPanel)
        Me.Controls.Add(Me._curveSettingsPanel)
        Me.Name = "ConcentrationStepUserControl"
        Me.Size = New System.Drawing.Size(780, 520)
        Me._curveSettingsPanel.ResumeLayout(False)
        Me._curveSettingsGroup.ResumeLayout(False)
        Me._curveSettingsGroup.PerformLayout()
        Me._curveSeriesSelectionPanel.ResumeLayout(False)
        Me._sampleSelctionGroupBox.ResumeLayout(False)
        Me._sampleSelctionGroupBox.PerformLayout()
        Me._curveTableInformationPanel.ResumeLayout(False)
        Me._calibrationInfoGroupBox.ResumeLayout(False)
        Me._curveTablePanel.ResumeLayout(False)
        CType(Me._calibrationGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._fittingParameterPanel.ResumeLayout(False)
        Me._graphPanel.ResumeLayout(False)
        Me._graphGroupBox.ResumeLayout(False)
        CType(Me._calibrationChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
