Partial Class AdjustSensorgramDialog
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdjustSensorgramDialog))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me._xAdjustInjectionEventComboBox = New System.Windows.Forms.ComboBox
        Me._xAdjustReportPointComboBox = New System.Windows.Forms.ComboBox
        Me._xAdjustInjectionEventRadioButton = New System.Windows.Forms.RadioButton
        Me._xAdjustReportPointRadioButton = New System.Windows.Forms.RadioButton
        Me._xAdjustOffRadioButton = New System.Windows.Forms.RadioButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me._yAdjustmentGroupBox = New System.Windows.Forms.GroupBox
        Me._y2AdjustInjectionEventComboBox = New System.Windows.Forms.ComboBox
        Me._y2AdjustReportPointComboBox = New System.Windows.Forms.ComboBox
        Me._enableNormalizeCheckBox = New System.Windows.Forms.CheckBox
        Me._y2AdjustInjectionEventRadioButton = New System.Windows.Forms.RadioButton
        Me._y2AdjustReportPointRadioButton = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me._yAdjustInjectionEventComboBox = New System.Windows.Forms.ComboBox
        Me._yAdjustReportPointComboBox = New System.Windows.Forms.ComboBox
        Me._yAdjustInjectionEventRadioButton = New System.Windows.Forms.RadioButton
        Me._yAdjustOffRadioButton = New System.Windows.Forms.RadioButton
        Me._yAdjustReportPointRadioButton = New System.Windows.Forms.RadioButton
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me._blankSubtractionGroupBox = New System.Windows.Forms.GroupBox
        Me._blankSampleNameLabel = New System.Windows.Forms.Label
        Me._blankNameComboBox = New System.Windows.Forms.ComboBox
        Me._blankSampleNameRadioButton = New System.Windows.Forms.RadioButton
        Me._blankCurveComboBox = New System.Windows.Forms.ComboBox
        Me._blankSpecificCurveRadioButton = New System.Windows.Forms.RadioButton
        Me._subtractionSettingsLabel = New System.Windows.Forms.Label
        Me._blankSubtractionModeComboBox = New System.Windows.Forms.ComboBox
        Me._enableBlankCheckBox = New System.Windows.Forms.CheckBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._yAdjustmentGroupBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._blankSubtractionGroupBox.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._xAdjustInjectionEventComboBox)
        Me.GroupBox1.Controls.Add(Me._xAdjustReportPointComboBox)
        Me.GroupBox1.Controls.Add(Me._xAdjustInjectionEventRadioButton)
        Me.GroupBox1.Controls.Add(Me._xAdjustReportPointRadioButton)
        Me.GroupBox1.Controls.Add(Me._xAdjustOffRadioButton)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 120)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "X-Adjustment"
        '
        '_xAdjustInjectionEventComboBox
        '
        Me._xAdjustInjectionEventComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._xAdjustInjectionEventComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAdjustInjectionEventComboBox.Location = New System.Drawing.Point(272, 80)
        Me._xAdjustInjectionEventComboBox.Name = "_xAdjustInjectionEventComboBox"
        Me._xAdjustInjectionEventComboBox.Size = New System.Drawing.Size(216, 21)
        Me._xAdjustInjectionEventComboBox.TabIndex = 4
        '
        '_xAdjustReportPointComboBox
        '
        Me._xAdjustReportPointComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._xAdjustReportPointComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAdjustReportPointComboBox.Location = New System.Drawing.Point(272, 48)
        Me._xAdjustReportPointComboBox.Name = "_xAdjustReportPointComboBox"
        Me._xAdjustReportPointComboBox.Size = New System.Drawing.Size(216, 21)
        Me._xAdjustReportPointComboBox.TabIndex = 2
        '
        '_xAdjustInjectionEventRadioButton
        '
        Me._xAdjustInjectionEventRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAdjustInjectionEventRadioButton.Location = New System.Drawing.Point(96, 80)
        Me._xAdjustInjectionEventRadioButton.Name = "_xAdjustInjectionEventRadioButton"
        Me._xAdjustInjectionEventRadioButton.Size = New System.Drawing.Size(144, 24)
        Me._xAdjustInjectionEventRadioButton.TabIndex = 3
        Me._xAdjustInjectionEventRadioButton.Text = "Injection Event (time=0)"
        '
        '_xAdjustReportPointRadioButton
        '
        Me._xAdjustReportPointRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAdjustReportPointRadioButton.Location = New System.Drawing.Point(96, 48)
        Me._xAdjustReportPointRadioButton.Name = "_xAdjustReportPointRadioButton"
        Me._xAdjustReportPointRadioButton.Size = New System.Drawing.Size(136, 24)
        Me._xAdjustReportPointRadioButton.TabIndex = 1
        Me._xAdjustReportPointRadioButton.Text = "Report Point (time=0)"
        '
        '_xAdjustOffRadioButton
        '
        Me._xAdjustOffRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAdjustOffRadioButton.Location = New System.Drawing.Point(96, 16)
        Me._xAdjustOffRadioButton.Name = "_xAdjustOffRadioButton"
        Me._xAdjustOffRadioButton.Size = New System.Drawing.Size(104, 24)
        Me._xAdjustOffRadioButton.TabIndex = 0
        Me._xAdjustOffRadioButton.Text = "Off"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        '_yAdjustmentGroupBox
        '
        Me._yAdjustmentGroupBox.Controls.Add(Me._y2AdjustInjectionEventComboBox)
        Me._yAdjustmentGroupBox.Controls.Add(Me._y2AdjustReportPointComboBox)
        Me._yAdjustmentGroupBox.Controls.Add(Me._enableNormalizeCheckBox)
        Me._yAdjustmentGroupBox.Controls.Add(Me._y2AdjustInjectionEventRadioButton)
        Me._yAdjustmentGroupBox.Controls.Add(Me._y2AdjustReportPointRadioButton)
        Me._yAdjustmentGroupBox.Controls.Add(Me.Panel1)
        Me._yAdjustmentGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._yAdjustmentGroupBox.Location = New System.Drawing.Point(8, 136)
        Me._yAdjustmentGroupBox.Name = "_yAdjustmentGroupBox"
        Me._yAdjustmentGroupBox.Size = New System.Drawing.Size(504, 240)
        Me._yAdjustmentGroupBox.TabIndex = 3
        Me._yAdjustmentGroupBox.TabStop = False
        Me._yAdjustmentGroupBox.Text = "Y-Adjustment"
        '
        '_y2AdjustInjectionEventComboBox
        '
        Me._y2AdjustInjectionEventComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._y2AdjustInjectionEventComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y2AdjustInjectionEventComboBox.Location = New System.Drawing.Point(272, 198)
        Me._y2AdjustInjectionEventComboBox.Name = "_y2AdjustInjectionEventComboBox"
        Me._y2AdjustInjectionEventComboBox.Size = New System.Drawing.Size(216, 21)
        Me._y2AdjustInjectionEventComboBox.TabIndex = 5
        '
        '_y2AdjustReportPointComboBox
        '
        Me._y2AdjustReportPointComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._y2AdjustReportPointComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y2AdjustReportPointComboBox.Location = New System.Drawing.Point(272, 166)
        Me._y2AdjustReportPointComboBox.Name = "_y2AdjustReportPointComboBox"
        Me._y2AdjustReportPointComboBox.Size = New System.Drawing.Size(216, 21)
        Me._y2AdjustReportPointComboBox.TabIndex = 3
        '
        '_enableNormalizeCheckBox
        '
        Me._enableNormalizeCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._enableNormalizeCheckBox.Location = New System.Drawing.Point(96, 136)
        Me._enableNormalizeCheckBox.Name = "_enableNormalizeCheckBox"
        Me._enableNormalizeCheckBox.Size = New System.Drawing.Size(240, 24)
        Me._enableNormalizeCheckBox.TabIndex = 1
        Me._enableNormalizeCheckBox.Text = "Enable Second Y-Adjustment (Normalize)"
        '
        '_y2AdjustInjectionEventRadioButton
        '
        Me._y2AdjustInjectionEventRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y2AdjustInjectionEventRadioButton.Location = New System.Drawing.Point(96, 200)
        Me._y2AdjustInjectionEventRadioButton.Name = "_y2AdjustInjectionEventRadioButton"
        Me._y2AdjustInjectionEventRadioButton.Size = New System.Drawing.Size(184, 24)
        Me._y2AdjustInjectionEventRadioButton.TabIndex = 4
        Me._y2AdjustInjectionEventRadioButton.Text = "Injection Event  (response=100)"
        '
        '_y2AdjustReportPointRadioButton
        '
        Me._y2AdjustReportPointRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._y2AdjustReportPointRadioButton.Location = New System.Drawing.Point(96, 168)
        Me._y2AdjustReportPointRadioButton.Name = "_y2AdjustReportPointRadioButton"
        Me._y2AdjustReportPointRadioButton.Size = New System.Drawing.Size(200, 24)
        Me._y2AdjustReportPointRadioButton.TabIndex = 2
        Me._y2AdjustReportPointRadioButton.Text = "Report Point  (response=100)"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._yAdjustInjectionEventComboBox)
        Me.Panel1.Controls.Add(Me._yAdjustReportPointComboBox)
        Me.Panel1.Controls.Add(Me._yAdjustInjectionEventRadioButton)
        Me.Panel1.Controls.Add(Me._yAdjustOffRadioButton)
        Me.Panel1.Controls.Add(Me._yAdjustReportPointRadioButton)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Location = New System.Drawing.Point(8, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(488, 120)
        Me.Panel1.TabIndex = 0
        '
        '_yAdjustInjectionEventComboBox
        '
        Me._yAdjustInjectionEventComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._yAdjustInjectionEventComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._yAdjustInjectionEventComboBox.Location = New System.Drawing.Point(264, 80)
        Me._yAdjustInjectionEventComboBox.Name = "_yAdjustInjectionEventComboBox"
        Me._yAdjustInjectionEventComboBox.Size = New System.Drawing.Size(216, 21)
        Me._yAdjustInjectionEventComboBox.TabIndex = 4
        '
        '_yAdjustReportPointComboBox
        '
        Me._yAdjustReportPointComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._yAdjustReportPointComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._yAdjustReportPointComboBox.Location = New System.Drawing.Point(264, 48)
        Me._yAdjustReportPointComboBox.Name = "_yAdjustReportPointComboBox"
        Me._yAdjustReportPointComboBox.Size = New System.Drawing.Size(216, 21)
        Me._yAdjustReportPointComboBox.TabIndex = 2
        '
        '_yAdjustInjectionEventRadioButton
        '
        Me._yAdjustInjectionEventRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._yAdjustInjectionEventRadioButton.Location = New System.Drawing.Point(88, 80)
        Me._yAdjustInjectionEventRadioButton.Name = "_yAdjustInjectionEventRadioButton"
        Me._yAdjustInjectionEventRadioButton.Size = New System.Drawing.Size(176, 24)
        Me._yAdjustInjectionEventRadioButton.TabIndex = 3
        Me._yAdjustInjectionEventRadioButton.Text = "Injection Event  (response=0)"
        '
        '_yAdjustOffRadioButton
        '
        Me._yAdjustOffRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._yAdjustOffRadioButton.Location = New System.Drawing.Point(88, 16)
        Me._yAdjustOffRadioButton.Name = "_yAdjustOffRadioButton"
        Me._yAdjustOffRadioButton.Size = New System.Drawing.Size(104, 24)
        Me._yAdjustOffRadioButton.TabIndex = 0
        Me._yAdjustOffRadioButton.Text = "Off"
        '
        '_yAdjustReportPointRadioButton
        '
        Me._yAdjustReportPointRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._yAdjustReportPointRadioButton.Location = New System.Drawing.Point(88, 48)
        Me._yAdjustReportPointRadioButton.Name = "_yAdjustReportPointRadioButton"
        Me._yAdjustReportPointRadioButton.Size = New System.Drawing.Size(160, 24)
        Me._yAdjustReportPointRadioButton.TabIndex = 1
        Me._yAdjustReportPointRadioButton.Text = "Report Point  (response=0)"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox2.TabIndex = 9
        Me.PictureBox2.TabStop = False
        '
        '_blankSubtractionGroupBox
        '
        Me._blankSubtractionGroupBox.Controls.Add(Me._blankSampleNameLabel)
        Me._blankSubtractionGroupBox.Controls.Add(Me._blankNameComboBox)
        Me._blankSubtractionGroupBox.Controls.Add(Me._blankSampleNameRadioButton)
        Me._blankSubtractionGroupBox.Controls.Add(Me._blankCurveComboBox)
        Me._blankSubtractionGroupBox.Controls.Add(Me._blankSpecificCurveRadioButton)
        Me._blankSubtractionGroupBox.Controls.Add(Me._subtractionSettingsLabel)
        Me._blankSubtractionGroupBox.Controls.Add(Me._blankSubtractionModeComboBox)
        Me._blankSubtractionGroupBox.Controls.Add(Me._enableBlankCheckBox)
        Me._blankSubtractionGroupBox.Controls.Add(Me.PictureBox3)
        Me._blankSubtractionGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._blankSubtractionGroupBox.Location = New System.Drawing.Point(8, 384)
        Me._blankSubtractionGroupBox.Name = "_blankSubtractionGroupBox"
        Me._blankSubtractionGroupBox.Size = New System.Drawing.Size(504, 161)
        Me._blankSubtractionGroupBox.TabIndex = 4
        Me._blankSubtractionGroupBox.TabStop = False
        Me._blankSubtractionGroupBox.Text = "Curve Subtraction"
        '
        '_blankSampleNameLabel
        '
        Me._blankSampleNameLabel.AutoSize = True
        Me._blankSampleNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blankSampleNameLabel.Location = New System.Drawing.Point(113, 111)
        Me._blankSampleNameLabel.Name = "_blankSampleNameLabel"
        Me._blankSampleNameLabel.Size = New System.Drawing.Size(103, 13)
        Me._blankSampleNameLabel.TabIndex = 4
        Me._blankSampleNameLabel.Text = "Blank Sample Name"
        '
        '_blankNameComboBox
        '
        Me._blankNameComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._blankNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._blankNameComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blankNameComboBox.FormattingEnabled = True
        Me._blankNameComboBox.Location = New System.Drawing.Point(272, 106)
        Me._blankNameComboBox.Name = "_blankNameComboBox"
        Me._blankNameComboBox.Size = New System.Drawing.Size(217, 21)
        Me._blankNameComboBox.TabIndex = 5
        '
        '_blankSampleNameRadioButton
        '
        Me._blankSampleNameRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blankSampleNameRadioButton.Location = New System.Drawing.Point(96, 83)
        Me._blankSampleNameRadioButton.Name = "_blankSampleNameRadioButton"
        Me._blankSampleNameRadioButton.Size = New System.Drawing.Size(144, 24)
        Me._blankSampleNameRadioButton.TabIndex = 3
        Me._blankSampleNameRadioButton.Text = "Choose by Sample"
        '
        '_blankCurveComboBox
        '
        Me._blankCurveComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._blankCurveComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._blankCurveComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blankCurveComboBox.FormattingEnabled = True
        Me._blankCurveComboBox.Location = New System.Drawing.Point(272, 55)
        Me._blankCurveComboBox.Name = "_blankCurveComboBox"
        Me._blankCurveComboBox.Size = New System.Drawing.Size(217, 21)
        Me._blankCurveComboBox.TabIndex = 2
        '
        '_blankSpecificCurveRadioButton
        '
        Me._blankSpecificCurveRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blankSpecificCurveRadioButton.Location = New System.Drawing.Point(96, 54)
        Me._blankSpecificCurveRadioButton.Name = "_blankSpecificCurveRadioButton"
        Me._blankSpecificCurveRadioButton.Size = New System.Drawing.Size(200, 24)
        Me._blankSpecificCurveRadioButton.TabIndex = 1
        Me._blankSpecificCurveRadioButton.Text = "Choose by Curve"
        '
        '_subtractionSettingsLabel
        '
        Me._subtractionSettingsLabel.AutoSize = True
        Me._subtractionSettingsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._subtractionSettingsLabel.Location = New System.Drawing.Point(113, 137)
        Me._subtractionSettingsLabel.Name = "_subtractionSettingsLabel"
        Me._subtractionSettingsLabel.Size = New System.Drawing.Size(105, 13)
        Me._subtractionSettingsLabel.TabIndex = 6
        Me._subtractionSettingsLabel.Text = "Subtraction Settings "
        '
        '_blankSubtractionModeComboBox
        '
        Me._blankSubtractionModeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._blankSubtractionModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._blankSubtractionModeComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blankSubtractionModeComboBox.FormattingEnabled = True
        Me._blankSubtractionModeComboBox.Location = New System.Drawing.Point(272, 133)
        Me._blankSubtractionModeComboBox.Name = "_blankSubtractionModeComboBox"
        Me._blankSubtractionModeComboBox.Size = New System.Drawing.Size(217, 21)
        Me._blankSubtractionModeComboBox.TabIndex = 7
        '
        '_enableBlankCheckBox
        '
        Me._enableBlankCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._enableBlankCheckBox.Location = New System.Drawing.Point(96, 28)
        Me._enableBlankCheckBox.Name = "_enableBlankCheckBox"
        Me._enableBlankCheckBox.Size = New System.Drawing.Size(152, 24)
        Me._enableBlankCheckBox.TabIndex = 0
        Me._enableBlankCheckBox.Text = "Enable Curve Subtraction"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(16, 24)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(356, 551)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(437, 551)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(8, 551)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 5
        Me._helpButton.Text = "&Help"
        '
        'AdjustSensorgramDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(522, 580)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._yAdjustmentGroupBox)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._blankSubtractionGroupBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdjustSensorgramDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Adjust Sensorgram"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._yAdjustmentGroupBox.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._blankSubtractionGroupBox.ResumeLayout(False)
        Me._blankSubtractionGroupBox.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents _yAdjustmentGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _blankSubtractionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents _xAdjustOffRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _enableNormalizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _xAdjustInjectionEventComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _xAdjustReportPointComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _xAdjustInjectionEventRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _xAdjustReportPointRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _y2AdjustInjectionEventComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _y2AdjustReportPointComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _y2AdjustInjectionEventRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _y2AdjustReportPointRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents _yAdjustInjectionEventComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _yAdjustReportPointComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _yAdjustInjectionEventRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _yAdjustOffRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _yAdjustReportPointRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents _enableBlankCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _subtractionSettingsLabel As System.Windows.Forms.Label
    Friend WithEvents _blankSubtractionModeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _blankNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _blankSampleNameRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _blankCurveComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _blankSpecificCurveRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _blankSampleNameLabel As System.Windows.Forms.Label

End Class
