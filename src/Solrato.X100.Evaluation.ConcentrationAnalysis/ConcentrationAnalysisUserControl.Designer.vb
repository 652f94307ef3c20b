Partial Class ConcentrationAnalysisUserControl
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents _calibrationTabPage As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents _calibCurveSettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _fittingFunctionLabel As System.Windows.Forms.Label
    Friend WithEvents _responseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _reportPointLabel As System.Windows.Forms.Label
    Friend WithEvents _controlSamplesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _samplesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _calibrationTableGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Splitter1 As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _calibrationCurveGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents _sampleGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _calibrationGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _sampleGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _fittingFunctionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _reportPointComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _calibrationChart As AxBchartLib.AxBchart
    Public WithEvents _calibrationSpinSelector As Solrato.X100.Evaluation.Shared.ItemPreviousNext
    Friend WithEvents _flowCellComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _flowCellLabel As System.Windows.Forms.Label
    Friend WithEvents _responseTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _settingsPanel As System.Windows.Forms.Panel
    Friend WithEvents _flowCellTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _reportPointTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _responseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _fittingFunctionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _parameterRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents _controlSampleGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _controlSampleGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _controlSampleGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents SolratoSplitter1 As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _sampleGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SolratoSplitter2 As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _finishButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _sampleChart As AxBchartLib.AxBchart
    Friend WithEvents _controlSampleChart As AxBchartLib.AxBchart
    Friend WithEvents _printChart As AxBchartLib.AxBchart

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConcentrationAnalysisUserControl))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me._calibrationTabPage = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me._calibrationCurveGroupBox = New System.Windows.Forms.GroupBox
        Me._calibrationChart = New AxBchartLib.AxBchart
        Me._calibrationSpinSelector = New Solrato.X100.Evaluation.Shared.ItemPreviousNext
        Me.Splitter1 = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._calibrationTableGroupBox = New System.Windows.Forms.GroupBox
        Me._parameterRichTextBox = New System.Windows.Forms.RichTextBox
        Me._calibrationGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me._calibCurveSettingsGroupBox = New System.Windows.Forms.GroupBox
        Me._fittingFunctionTextBox = New System.Windows.Forms.TextBox
        Me._fittingFunctionComboBox = New System.Windows.Forms.ComboBox
        Me._reportPointTextBox = New System.Windows.Forms.TextBox
        Me._flowCellComboBox = New System.Windows.Forms.ComboBox
        Me._flowCellLabel = New System.Windows.Forms.Label
        Me._responseTypeComboBox = New System.Windows.Forms.ComboBox
        Me._reportPointComboBox = New System.Windows.Forms.ComboBox
        Me._fittingFunctionLabel = New System.Windows.Forms.Label
        Me._responseTypeLabel = New System.Windows.Forms.Label
        Me._reportPointLabel = New System.Windows.Forms.Label
        Me._settingsPanel = New System.Windows.Forms.Panel
        Me._flowCellTextBox = New System.Windows.Forms.TextBox
        Me._responseTypeTextBox = New System.Windows.Forms.TextBox
        Me._controlSamplesTabPage = New System.Windows.Forms.TabPage
        Me.Panel3 = New System.Windows.Forms.Panel
        Me._controlSampleGroupBox2 = New System.Windows.Forms.GroupBox
        Me.SolratoSplitter1 = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._controlSampleGroupBox = New System.Windows.Forms.GroupBox
        Me._controlSampleGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._samplesTabPage = New System.Windows.Forms.TabPage
        Me.Panel4 = New System.Windows.Forms.Panel
        Me._sampleGroupBox2 = New System.Windows.Forms.GroupBox
        Me.SolratoSplitter2 = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._sampleGroupBox = New System.Windows.Forms.GroupBox
        Me._sampleGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._printChart = New AxBchartLib.AxBchart
        Me._controlSampleChart = New AxBchartLib.AxBchart
        Me._sampleChart = New AxBchartLib.AxBchart
        Me._cancelButton = New System.Windows.Forms.Button
        Me._finishButton = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me._calibrationTabPage.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me._calibrationCurveGroupBox.SuspendLayout()
        CType(Me._calibrationChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._calibrationTableGroupBox.SuspendLayout()
        CType(Me._calibrationGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me._calibCurveSettingsGroupBox.SuspendLayout()
        Me._settingsPanel.SuspendLayout()
        Me._controlSamplesTabPage.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me._controlSampleGroupBox.SuspendLayout()
        CType(Me._controlSampleGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._samplesTabPage.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me._sampleGroupBox.SuspendLayout()
        CType(Me._sampleGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._buttonPanel.SuspendLayout()
        CType(Me._printChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._controlSampleChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._sampleChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me._calibrationTabPage)
        Me.TabControl1.Controls.Add(Me._controlSamplesTabPage)
        Me.TabControl1.Controls.Add(Me._samplesTabPage)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(816, 547)
        Me.TabControl1.TabIndex = 0
        '
        '_calibrationTabPage
        '
        Me._calibrationTabPage.Controls.Add(Me.Panel2)
        Me._calibrationTabPage.Controls.Add(Me.Panel1)
        Me._calibrationTabPage.Location = New System.Drawing.Point(4, 22)
        Me._calibrationTabPage.Name = "_calibrationTabPage"
        Me._calibrationTabPage.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me._calibrationTabPage.Size = New System.Drawing.Size(808, 521)
        Me._calibrationTabPage.TabIndex = 0
        Me._calibrationTabPage.Text = "Calibration"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._calibrationCurveGroupBox)
        Me.Panel2.Controls.Add(Me.Splitter1)
        Me.Panel2.Controls.Add(Me._calibrationTableGroupBox)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 70)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(808, 451)
        Me.Panel2.TabIndex = 6
        '
        '_calibrationCurveGroupBox
        '
        Me._calibrationCurveGroupBox.Controls.Add(Me._calibrationChart)
        Me._calibrationCurveGroupBox.Controls.Add(Me._calibrationSpinSelector)
        Me._calibrationCurveGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._calibrationCurveGroupBox.Location = New System.Drawing.Point(386, 0)
        Me._calibrationCurveGroupBox.Name = "_calibrationCurveGroupBox"
        Me._calibrationCurveGroupBox.Size = New System.Drawing.Size(422, 451)
        Me._calibrationCurveGroupBox.TabIndex = 1
        Me._calibrationCurveGroupBox.TabStop = False
        Me._calibrationCurveGroupBox.Text = "Cali&bration Curve"
        '
        '_calibrationChart
        '
        Me._calibrationChart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._calibrationChart.Location = New System.Drawing.Point(3, 40)
        Me._calibrationChart.Name = "_calibrationChart"
        Me._calibrationChart.OcxState = CType(resources.GetObject("_calibrationChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._calibrationChart.Size = New System.Drawing.Size(416, 406)
        Me._calibrationChart.TabIndex = 1
        Me._calibrationChart.TabStop = False
        '
        '_calibrationSpinSelector
        '
        Me._calibrationSpinSelector.Location = New System.Drawing.Point(4, 16)
        Me._calibrationSpinSelector.Name = "_calibrationSpinSelector"
        Me._calibrationSpinSelector.Size = New System.Drawing.Size(248, 21)
        Me._calibrationSpinSelector.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me.Splitter1.Location = New System.Drawing.Point(380, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 451)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        '_calibrationTableGroupBox
        '
        Me._calibrationTableGroupBox.Controls.Add(Me._parameterRichTextBox)
        Me._calibrationTableGroupBox.Controls.Add(Me._calibrationGrid)
        Me._calibrationTableGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._calibrationTableGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._calibrationTableGroupBox.Name = "_calibrationTableGroupBox"
        Me._calibrationTableGroupBox.Size = New System.Drawing.Size(380, 451)
        Me._calibrationTableGroupBox.TabIndex = 0
        Me._calibrationTableGroupBox.TabStop = False
        Me._calibrationTableGroupBox.Text = "C&alibration Table"
        '
        '_parameterRichTextBox
        '
        Me._parameterRichTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._parameterRichTextBox.Location = New System.Drawing.Point(8, 383)
        Me._parameterRichTextBox.Name = "_parameterRichTextBox"
        Me._parameterRichTextBox.Size = New System.Drawing.Size(364, 62)
        Me._parameterRichTextBox.TabIndex = 1
        Me._parameterRichTextBox.TabStop = False
        Me._parameterRichTextBox.Text = ""
        '
        '_calibrationGrid
        '
        Me._calibrationGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._calibrationGrid.Location = New System.Drawing.Point(8, 16)
        Me._calibrationGrid.Name = "_calibrationGrid"
        Me._calibrationGrid.Size = New System.Drawing.Size(364, 363)
        Me._calibrationGrid.SmartSizeBox = False
        Me._calibrationGrid.TabIndex = 0
        Me._calibrationGrid.Text = "GridControl1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._calibCurveSettingsGroupBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(808, 64)
        Me.Panel1.TabIndex = 5
        '
        '_calibCurveSettingsGroupBox
        '
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._responseTypeComboBox)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._fittingFunctionTextBox)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._fittingFunctionComboBox)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._reportPointTextBox)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._flowCellComboBox)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._flowCellLabel)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._reportPointComboBox)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._fittingFunctionLabel)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._responseTypeLabel)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._reportPointLabel)
        Me._calibCurveSettingsGroupBox.Controls.Add(Me._settingsPanel)
        Me._calibCurveSettingsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._calibCurveSettingsGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._calibCurveSettingsGroupBox.Name = "_calibCurveSettingsGroupBox"
        Me._calibCurveSettingsGroupBox.Size = New System.Drawing.Size(808, 58)
        Me._calibCurveSettingsGroupBox.TabIndex = 0
        Me._calibCurveSettingsGroupBox.TabStop = False
        Me._calibCurveSettingsGroupBox.Text = "Calibration Curve Settings"
        '
        '_fittingFunctionTextBox
        '
        Me._fittingFunctionTextBox.BackColor = System.Drawing.Color.White
        Me._fittingFunctionTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._fittingFunctionTextBox.Location = New System.Drawing.Point(694, 24)
        Me._fittingFunctionTextBox.Name = "_fittingFunctionTextBox"
        Me._fittingFunctionTextBox.ReadOnly = True
        Me._fittingFunctionTextBox.Size = New System.Drawing.Size(60, 13)
        Me._fittingFunctionTextBox.TabIndex = 11
        '
        '_fittingFunctionComboBox
        '
        Me._fittingFunctionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._fittingFunctionComboBox.Location = New System.Drawing.Point(678, 20)
        Me._fittingFunctionComboBox.Name = "_fittingFunctionComboBox"
        Me._fittingFunctionComboBox.Size = New System.Drawing.Size(85, 21)
        Me._fittingFunctionComboBox.TabIndex = 10
        '
        '_reportPointTextBox
        '
        Me._reportPointTextBox.BackColor = System.Drawing.Color.White
        Me._reportPointTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._reportPointTextBox.Location = New System.Drawing.Point(261, 24)
        Me._reportPointTextBox.Name = "_reportPointTextBox"
        Me._reportPointTextBox.ReadOnly = True
        Me._reportPointTextBox.Size = New System.Drawing.Size(96, 13)
        Me._reportPointTextBox.TabIndex = 5
        '
        '_flowCellComboBox
        '
        Me._flowCellComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._flowCellComboBox.Location = New System.Drawing.Point(57, 21)
        Me._flowCellComboBox.Name = "_flowCellComboBox"
        Me._flowCellComboBox.Size = New System.Drawing.Size(115, 21)
        Me._flowCellComboBox.TabIndex = 1
        '
        '_flowCellLabel
        '
        Me._flowCellLabel.AutoSize = True
        Me._flowCellLabel.Location = New System.Drawing.Point(8, 24)
        Me._flowCellLabel.Name = "_flowCellLabel"
        Me._flowCellLabel.Size = New System.Drawing.Size(52, 13)
        Me._flowCellLabel.TabIndex = 0
        Me._flowCellLabel.Text = "F&low Cell:"
        '
        '_responseTypeComboBox
        '
        Me._responseTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._responseTypeComboBox.ItemHeight = 13
        Me._responseTypeComboBox.Location = New System.Drawing.Point(461, 21)
        Me._responseTypeComboBox.Name = "_responseTypeComboBox"
        Me._responseTypeComboBox.Size = New System.Drawing.Size(125, 21)
        Me._responseTypeComboBox.TabIndex = 7
        '
        '_reportPointComboBox
        '
        Me._reportPointComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._reportPointComboBox.Location = New System.Drawing.Point(248, 20)
        Me._reportPointComboBox.Name = "_reportPointComboBox"
        Me._reportPointComboBox.Size = New System.Drawing.Size(109, 21)
        Me._reportPointComboBox.TabIndex = 4
        '
        '_fittingFunctionLabel
        '
        Me._fittingFunctionLabel.AutoSize = True
        Me._fittingFunctionLabel.Location = New System.Drawing.Point(598, 24)
        Me._fittingFunctionLabel.Name = "_fittingFunctionLabel"
        Me._fittingFunctionLabel.Size = New System.Drawing.Size(82, 13)
        Me._fittingFunctionLabel.TabIndex = 9
        Me._fittingFunctionLabel.Text = "Fitting F&unction:"
        '
        '_responseTypeLabel
        '
        Me._responseTypeLabel.AutoSize = True
        Me._responseTypeLabel.Location = New System.Drawing.Point(372, 24)
        Me._responseTypeLabel.Name = "_responseTypeLabel"
        Me._responseTypeLabel.Size = New System.Drawing.Size(85, 13)
        Me._responseTypeLabel.TabIndex = 6
        Me._responseTypeLabel.Text = "Response &Type:"
        '
        '_reportPointLabel
        '
        Me._reportPointLabel.AutoSize = True
        Me._reportPointLabel.Location = New System.Drawing.Point(182, 24)
        Me._reportPointLabel.Name = "_reportPointLabel"
        Me._reportPointLabel.Size = New System.Drawing.Size(69, 13)
        Me._reportPointLabel.TabIndex = 3
        Me._reportPointLabel.Text = "Report &Point:"
        '
        '_settingsPanel
        '
        Me._settingsPanel.Controls.Add(Me._flowCellTextBox)
        Me._settingsPanel.Controls.Add(Me._responseTypeTextBox)
        Me._settingsPanel.Location = New System.Drawing.Point(8, 16)
        Me._settingsPanel.Name = "_settingsPanel"
        Me._settingsPanel.Size = New System.Drawing.Size(762, 32)
        Me._settingsPanel.TabIndex = 8
        '
        '_flowCellTextBox
        '
        Me._flowCellTextBox.BackColor = System.Drawing.Color.White
        Me._flowCellTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._flowCellTextBox.Location = New System.Drawing.Point(63, 8)
        Me._flowCellTextBox.Name = "_flowCellTextBox"
        Me._flowCellTextBox.ReadOnly = True
        Me._flowCellTextBox.Size = New System.Drawing.Size(101, 13)
        Me._flowCellTextBox.TabIndex = 2
        '
        '_responseTypeTextBox
        '
        Me._responseTypeTextBox.BackColor = System.Drawing.Color.White
        Me._responseTypeTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._responseTypeTextBox.Location = New System.Drawing.Point(462, 8)
        Me._responseTypeTextBox.Name = "_responseTypeTextBox"
        Me._responseTypeTextBox.ReadOnly = True
        Me._responseTypeTextBox.Size = New System.Drawing.Size(117, 13)
        Me._responseTypeTextBox.TabIndex = 8
        '
        '_controlSamplesTabPage
        '
        Me._controlSamplesTabPage.Controls.Add(Me.Panel3)
        Me._controlSamplesTabPage.Location = New System.Drawing.Point(4, 22)
        Me._controlSamplesTabPage.Name = "_controlSamplesTabPage"
        Me._controlSamplesTabPage.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me._controlSamplesTabPage.Size = New System.Drawing.Size(808, 521)
        Me._controlSamplesTabPage.TabIndex = 1
        Me._controlSamplesTabPage.Text = "Control Samples"
        Me._controlSamplesTabPage.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me._controlSampleGroupBox2)
        Me.Panel3.Controls.Add(Me.SolratoSplitter1)
        Me.Panel3.Controls.Add(Me._controlSampleGroupBox)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 6)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(808, 515)
        Me.Panel3.TabIndex = 0
        '
        '_controlSampleGroupBox2
        '
        Me._controlSampleGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._controlSampleGroupBox2.Location = New System.Drawing.Point(358, 0)
        Me._controlSampleGroupBox2.Name = "_controlSampleGroupBox2"
        Me._controlSampleGroupBox2.Size = New System.Drawing.Size(450, 515)
        Me._controlSampleGroupBox2.TabIndex = 3
        Me._controlSampleGroupBox2.TabStop = False
        Me._controlSampleGroupBox2.Text = "Control sample &plot"
        '
        'SolratoSplitter1
        '
        Me.SolratoSplitter1.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me.SolratoSplitter1.Location = New System.Drawing.Point(352, 0)
        Me.SolratoSplitter1.Name = "SolratoSplitter1"
        Me.SolratoSplitter1.Size = New System.Drawing.Size(6, 515)
        Me.SolratoSplitter1.TabIndex = 4
        Me.SolratoSplitter1.TabStop = False
        '
        '_controlSampleGroupBox
        '
        Me._controlSampleGroupBox.Controls.Add(Me._controlSampleGrid)
        Me._controlSampleGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._controlSampleGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._controlSampleGroupBox.Name = "_controlSampleGroupBox"
        Me._controlSampleGroupBox.Size = New System.Drawing.Size(352, 515)
        Me._controlSampleGroupBox.TabIndex = 0
        Me._controlSampleGroupBox.TabStop = False
        Me._controlSampleGroupBox.Text = "C&ontrol sample table"
        '
        '_controlSampleGrid
        '
        Me._controlSampleGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._controlSampleGrid.Location = New System.Drawing.Point(3, 16)
        Me._controlSampleGrid.Name = "_controlSampleGrid"
        Me._controlSampleGrid.Size = New System.Drawing.Size(346, 496)
        Me._controlSampleGrid.SmartSizeBox = False
        Me._controlSampleGrid.TabIndex = 0
        Me._controlSampleGrid.Text = "GridControl3"
        '
        '_samplesTabPage
        '
        Me._samplesTabPage.Controls.Add(Me.Panel4)
        Me._samplesTabPage.Location = New System.Drawing.Point(4, 22)
        Me._samplesTabPage.Name = "_samplesTabPage"
        Me._samplesTabPage.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me._samplesTabPage.Size = New System.Drawing.Size(808, 521)
        Me._samplesTabPage.TabIndex = 2
        Me._samplesTabPage.Text = "Samples"
        Me._samplesTabPage.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me._sampleGroupBox2)
        Me.Panel4.Controls.Add(Me.SolratoSplitter2)
        Me.Panel4.Controls.Add(Me._sampleGroupBox)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 6)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(808, 515)
        Me.Panel4.TabIndex = 0
        '
        '_sampleGroupBox2
        '
        Me._sampleGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sampleGroupBox2.Location = New System.Drawing.Point(374, 0)
        Me._sampleGroupBox2.Name = "_sampleGroupBox2"
        Me._sampleGroupBox2.Size = New System.Drawing.Size(434, 515)
        Me._sampleGroupBox2.TabIndex = 4
        Me._sampleGroupBox2.TabStop = False
        Me._sampleGroupBox2.Text = "Sa&mple Plot"
        '
        'SolratoSplitter2
        '
        Me.SolratoSplitter2.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me.SolratoSplitter2.Location = New System.Drawing.Point(368, 0)
        Me.SolratoSplitter2.Name = "SolratoSplitter2"
        Me.SolratoSplitter2.Size = New System.Drawing.Size(6, 515)
        Me.SolratoSplitter2.TabIndex = 5
        Me.SolratoSplitter2.TabStop = False
        '
        '_sampleGroupBox
        '
        Me._sampleGroupBox.Controls.Add(Me._sampleGrid)
        Me._sampleGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._sampleGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._sampleGroupBox.Name = "_sampleGroupBox"
        Me._sampleGroupBox.Size = New System.Drawing.Size(368, 515)
        Me._sampleGroupBox.TabIndex = 1
        Me._sampleGroupBox.TabStop = False
        Me._sampleGroupBox.Text = "&Sample Table"
        '
        '_sampleGrid
        '
        Me._sampleGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sampleGrid.Location = New System.Drawing.Point(3, 16)
        Me._sampleGrid.Name = "_sampleGrid"
        Me._sampleGrid.Size = New System.Drawing.Size(362, 496)
        Me._sampleGrid.SmartSizeBox = False
        Me._sampleGrid.TabIndex = 1
        Me._sampleGrid.Text = "GridControl2"
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._printChart)
        Me._buttonPanel.Controls.Add(Me._controlSampleChart)
        Me._buttonPanel.Controls.Add(Me._sampleChart)
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._finishButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 547)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(816, 29)
        Me._buttonPanel.TabIndex = 1
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 6)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 6
        Me._helpButton.Text = "&Help"
        '
        '_printChart
        '
        Me._printChart.Location = New System.Drawing.Point(520, 0)
        Me._printChart.Name = "_printChart"
        Me._printChart.OcxState = CType(resources.GetObject("_printChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._printChart.Size = New System.Drawing.Size(100, 50)
        Me._printChart.TabIndex = 0
        Me._printChart.Visible = False
        '
        '_controlSampleChart
        '
        Me._controlSampleChart.Location = New System.Drawing.Point(358, 0)
        Me._controlSampleChart.Name = "_controlSampleChart"
        Me._controlSampleChart.OcxState = CType(resources.GetObject("_controlSampleChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._controlSampleChart.Size = New System.Drawing.Size(100, 50)
        Me._controlSampleChart.TabIndex = 5
        '
        '_sampleChart
        '
        Me._sampleChart.Location = New System.Drawing.Point(176, 0)
        Me._sampleChart.Name = "_sampleChart"
        Me._sampleChart.OcxState = CType(resources.GetObject("_sampleChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._sampleChart.Size = New System.Drawing.Size(100, 50)
        Me._sampleChart.TabIndex = 4
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.Location = New System.Drawing.Point(736, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Text = "Cancel"
        '
        '_finishButton
        '
        Me._finishButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._finishButton.Location = New System.Drawing.Point(648, 5)
        Me._finishButton.Name = "_finishButton"
        Me._finishButton.Size = New System.Drawing.Size(80, 24)
        Me._finishButton.TabIndex = 2
        Me._finishButton.Text = "&Finish"
        '
        'ConcentrationAnalysisUserControl
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me._buttonPanel)
        Me.Name = "ConcentrationAnalysisUserControl"
        Me.Size = New System.Drawing.Size(816, 576)
        Me.TabControl1.ResumeLayout(False)
        Me._calibrationTabPage.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me._calibrationCurveGroupBox.ResumeLayout(False)
        CType(Me._calibrationChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._calibrationTableGroupBox.ResumeLayout(False)
        CType(Me._calibrationGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me._calibCurveSettingsGroupBox.ResumeLayout(False)
        Me._calibCurveSettingsGroupBox.PerformLayout()
        Me._settingsPanel.ResumeLayout(False)
        Me._settingsPanel.PerformLayout()
        Me._controlSamplesTabPage.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me._controlSampleGroupBox.ResumeLayout(False)
        CType(Me._controlSampleGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._samplesTabPage.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me._sampleGroupBox.ResumeLayout(False)
        CType(Me._sampleGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._buttonPanel.ResumeLayout(False)
        CType(Me._printChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._controlSampleChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._sampleChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
