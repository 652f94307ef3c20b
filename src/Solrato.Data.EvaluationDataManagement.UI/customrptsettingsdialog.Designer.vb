Option Strict On
Option Explicit On 

Partial Class CustomRptSettingsDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Private WithEvents _buttonPanel As System.Windows.Forms.Panel
    Private WithEvents _groupBoxPanel As System.Windows.Forms.Panel
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _reportPointGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _relativeRptCb As System.Windows.Forms.ComboBox
    Friend WithEvents _timeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _positionCb As System.Windows.Forms.ComboBox
    Friend WithEvents _secondsUnitLabel As System.Windows.Forms.Label
    Friend WithEvents _windowCb As System.Windows.Forms.ComboBox
    Friend WithEvents _beforeAfterCb As System.Windows.Forms.ComboBox
    Friend WithEvents _idTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _calculateRelativeChk As System.Windows.Forms.CheckBox
    Friend WithEvents _secondsLabel As System.Windows.Forms.Label
    Friend WithEvents _positionLabel As System.Windows.Forms.Label
    Friend WithEvents _windowLabel As System.Windows.Forms.Label
    Friend WithEvents _idLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents _allCyclesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _selectedCyclesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _cycleGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _cycleTypeGrid As Syncfusion.Windows.Forms.Grid.GridControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim gridBaseStyle1 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim gridBaseStyle2 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim gridBaseStyle3 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim gridBaseStyle4 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim gridBaseStyle5 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim gridBaseStyle6 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim gridBaseStyle7 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim gridBaseStyle8 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._groupBoxPanel = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me._cycleGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._cycleTypeGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._selectedCyclesRadioButton = New System.Windows.Forms.RadioButton
        Me._allCyclesRadioButton = New System.Windows.Forms.RadioButton
        Me._reportPointGroupBox = New System.Windows.Forms.GroupBox
        Me._relativeRptCb = New System.Windows.Forms.ComboBox
        Me._timeTextBox = New System.Windows.Forms.TextBox
        Me._positionCb = New System.Windows.Forms.ComboBox
        Me._secondsUnitLabel = New System.Windows.Forms.Label
        Me._windowCb = New System.Windows.Forms.ComboBox
        Me._beforeAfterCb = New System.Windows.Forms.ComboBox
        Me._idTextBox = New System.Windows.Forms.TextBox
        Me._calculateRelativeChk = New System.Windows.Forms.CheckBox
        Me._secondsLabel = New System.Windows.Forms.Label
        Me._positionLabel = New System.Windows.Forms.Label
        Me._windowLabel = New System.Windows.Forms.Label
        Me._idLabel = New System.Windows.Forms.Label
        Me._buttonPanel.SuspendLayout()
        Me._groupBoxPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me._cycleGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._cycleTypeGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._reportPointGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._okButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 383)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(505, 29)
        Me._buttonPanel.TabIndex = 1
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(425, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(340, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 24)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "OK"
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "&Help"
        '
        '_groupBoxPanel
        '
        Me._groupBoxPanel.Controls.Add(Me.GroupBox1)
        Me._groupBoxPanel.Controls.Add(Me._reportPointGroupBox)
        Me._groupBoxPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._groupBoxPanel.Location = New System.Drawing.Point(3, 2)
        Me._groupBoxPanel.Name = "_groupBoxPanel"
        Me._groupBoxPanel.Size = New System.Drawing.Size(505, 381)
        Me._groupBoxPanel.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._cycleGrid)
        Me.GroupBox1.Controls.Add(Me._cycleTypeGrid)
        Me.GroupBox1.Controls.Add(Me._selectedCyclesRadioButton)
        Me.GroupBox1.Controls.Add(Me._allCyclesRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 170)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(501, 210)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Cycles"
        '
        '_cycleGrid
        '
        gridBaseStyle1.Name = "Row Header"
        gridBaseStyle1.StyleInfo.BaseStyle = "Header"
        gridBaseStyle1.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        gridBaseStyle1.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        gridBaseStyle2.Name = "Column Header"
        gridBaseStyle2.StyleInfo.BaseStyle = "Header"
        gridBaseStyle2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        gridBaseStyle3.Name = "Standard"
        gridBaseStyle3.StyleInfo.Font.Facename = "Tahoma"
        gridBaseStyle3.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        gridBaseStyle4.Name = "Header"
        gridBaseStyle4.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle4.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle4.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle4.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle4.StyleInfo.CellType = "Header"
        gridBaseStyle4.StyleInfo.Font.Bold = True
        gridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        gridBaseStyle4.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._cycleGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {gridBaseStyle1, gridBaseStyle2, gridBaseStyle3, gridBaseStyle4})
        Me._cycleGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._cycleGrid.Location = New System.Drawing.Point(232, 19)
        Me._cycleGrid.Name = "_cycleGrid"
        Me._cycleGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._cycleGrid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeIntoCode
        Me._cycleGrid.Size = New System.Drawing.Size(261, 189)
        Me._cycleGrid.SmartSizeBox = False
        Me._cycleGrid.TabIndex = 5
        Me._cycleGrid.Text = "GridControl1"
        '
        '_cycleTypeGrid
        '
        gridBaseStyle5.Name = "Row Header"
        gridBaseStyle5.StyleInfo.BaseStyle = "Header"
        gridBaseStyle5.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        gridBaseStyle5.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        gridBaseStyle6.Name = "Column Header"
        gridBaseStyle6.StyleInfo.BaseStyle = "Header"
        gridBaseStyle6.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        gridBaseStyle7.Name = "Standard"
        gridBaseStyle7.StyleInfo.Font.Facename = "Tahoma"
        gridBaseStyle7.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        gridBaseStyle8.Name = "Header"
        gridBaseStyle8.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle8.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle8.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle8.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.None)
        gridBaseStyle8.StyleInfo.CellType = "Header"
        gridBaseStyle8.StyleInfo.Font.Bold = True
        gridBaseStyle8.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        gridBaseStyle8.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._cycleTypeGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {gridBaseStyle5, gridBaseStyle6, gridBaseStyle7, gridBaseStyle8})
        Me._cycleTypeGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._cycleTypeGrid.Location = New System.Drawing.Point(232, 20)
        Me._cycleTypeGrid.Name = "_cycleTypeGrid"
        Me._cycleTypeGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._cycleTypeGrid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeIntoCode
        Me._cycleTypeGrid.Size = New System.Drawing.Size(261, 184)
        Me._cycleTypeGrid.SmartSizeBox = False
        Me._cycleTypeGrid.TabIndex = 4
        Me._cycleTypeGrid.Text = "GridControl1"
        '
        '_selectedCyclesRadioButton
        '
        Me._selectedCyclesRadioButton.AutoSize = True
        Me._selectedCyclesRadioButton.Location = New System.Drawing.Point(8, 51)
        Me._selectedCyclesRadioButton.Name = "_selectedCyclesRadioButton"
        Me._selectedCyclesRadioButton.Size = New System.Drawing.Size(14, 13)
        Me._selectedCyclesRadioButton.TabIndex = 1
        Me._selectedCyclesRadioButton.UseVisualStyleBackColor = True
        '
        '_allCyclesRadioButton
        '
        Me._allCyclesRadioButton.AutoSize = True
        Me._allCyclesRadioButton.Checked = True
        Me._allCyclesRadioButton.Location = New System.Drawing.Point(8, 19)
        Me._allCyclesRadioButton.Name = "_allCyclesRadioButton"
        Me._allCyclesRadioButton.Size = New System.Drawing.Size(14, 13)
        Me._allCyclesRadioButton.TabIndex = 0
        Me._allCyclesRadioButton.TabStop = True
        Me._allCyclesRadioButton.UseVisualStyleBackColor = True
        '
        '_reportPointGroupBox
        '
        Me._reportPointGroupBox.Controls.Add(Me._relativeRptCb)
        Me._reportPointGroupBox.Controls.Add(Me._timeTextBox)
        Me._reportPointGroupBox.Controls.Add(Me._positionCb)
        Me._reportPointGroupBox.Controls.Add(Me._secondsUnitLabel)
        Me._reportPointGroupBox.Controls.Add(Me._windowCb)
        Me._reportPointGroupBox.Controls.Add(Me._beforeAfterCb)
        Me._reportPointGroupBox.Controls.Add(Me._idTextBox)
        Me._reportPointGroupBox.Controls.Add(Me._calculateRelativeChk)
        Me._reportPointGroupBox.Controls.Add(Me._secondsLabel)
        Me._reportPointGroupBox.Controls.Add(Me._positionLabel)
        Me._reportPointGroupBox.Controls.Add(Me._windowLabel)
        Me._reportPointGroupBox.Controls.Add(Me._idLabel)
        Me._reportPointGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._reportPointGroupBox.Name = "_reportPointGroupBox"
        Me._reportPointGroupBox.Size = New System.Drawing.Size(502, 164)
        Me._reportPointGroupBox.TabIndex = 0
        Me._reportPointGroupBox.TabStop = False
        Me._reportPointGroupBox.Text = "Report point"
        '
        '_relativeRptCb
        '
        Me._relativeRptCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._relativeRptCb.Location = New System.Drawing.Point(232, 116)
        Me._relativeRptCb.Name = "_relativeRptCb"
        Me._relativeRptCb.Size = New System.Drawing.Size(200, 21)
        Me._relativeRptCb.TabIndex = 11
        '
        '_timeTextBox
        '
        Me._timeTextBox.Location = New System.Drawing.Point(128, 84)
        Me._timeTextBox.Name = "_timeTextBox"
        Me._timeTextBox.Size = New System.Drawing.Size(52, 20)
        Me._timeTextBox.TabIndex = 6
        Me._timeTextBox.Text = "_timeTextBox"
        '
        '_positionCb
        '
        Me._positionCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._positionCb.Location = New System.Drawing.Point(304, 84)
        Me._positionCb.Name = "_positionCb"
        Me._positionCb.Size = New System.Drawing.Size(184, 21)
        Me._positionCb.TabIndex = 9
        '
        '_secondsUnitLabel
        '
        Me._secondsUnitLabel.Location = New System.Drawing.Point(164, 55)
        Me._secondsUnitLabel.Name = "_secondsUnitLabel"
        Me._secondsUnitLabel.Size = New System.Drawing.Size(24, 16)
        Me._secondsUnitLabel.TabIndex = 4
        Me._secondsUnitLabel.Text = "(s)"
        '
        '_windowCb
        '
        Me._windowCb.Location = New System.Drawing.Point(56, 53)
        Me._windowCb.Name = "_windowCb"
        Me._windowCb.Size = New System.Drawing.Size(104, 21)
        Me._windowCb.TabIndex = 3
        '
        '_beforeAfterCb
        '
        Me._beforeAfterCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._beforeAfterCb.Location = New System.Drawing.Point(232, 84)
        Me._beforeAfterCb.Name = "_beforeAfterCb"
        Me._beforeAfterCb.Size = New System.Drawing.Size(64, 21)
        Me._beforeAfterCb.TabIndex = 8
        '
        '_idTextBox
        '
        Me._idTextBox.Location = New System.Drawing.Point(27, 22)
        Me._idTextBox.MaxLength = 30
        Me._idTextBox.Name = "_idTextBox"
        Me._idTextBox.Size = New System.Drawing.Size(216, 20)
        Me._idTextBox.TabIndex = 1
        Me._idTextBox.Text = "_idTextBox"
        '
        '_calculateRelativeChk
        '
        Me._calculateRelativeChk.Location = New System.Drawing.Point(8, 118)
        Me._calculateRelativeChk.Name = "_calculateRelativeChk"
        Me._calculateRelativeChk.Size = New System.Drawing.Size(232, 16)
        Me._calculateRelativeChk.TabIndex = 10
        Me._calculateRelativeChk.Text = "Calculate response relative to report point"
        '
        '_secondsLabel
        '
        Me._secondsLabel.Location = New System.Drawing.Point(184, 86)
        Me._secondsLabel.Name = "_secondsLabel"
        Me._secondsLabel.Size = New System.Drawing.Size(48, 16)
        Me._secondsLabel.TabIndex = 7
        Me._secondsLabel.Text = "seconds"
        '
        '_positionLabel
        '
        Me._positionLabel.Location = New System.Drawing.Point(8, 86)
        Me._positionLabel.Name = "_positionLabel"
        Me._positionLabel.Size = New System.Drawing.Size(128, 16)
        Me._positionLabel.TabIndex = 5
        Me._positionLabel.Text = "Position the report point"
        '
        '_windowLabel
        '
        Me._windowLabel.Location = New System.Drawing.Point(8, 56)
        Me._windowLabel.Name = "_windowLabel"
        Me._windowLabel.Size = New System.Drawing.Size(48, 14)
        Me._windowLabel.TabIndex = 2
        Me._windowLabel.Text = "&Window:"
        '
        '_idLabel
        '
        Me._idLabel.Location = New System.Drawing.Point(8, 24)
        Me._idLabel.Name = "_idLabel"
        Me._idLabel.Size = New System.Drawing.Size(48, 16)
        Me._idLabel.TabIndex = 0
        Me._idLabel.Text = "&Id:"
        '
        'CustomRptSettingsDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(511, 415)
        Me.Controls.Add(Me._groupBoxPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomRptSettingsDialog"
        Me.Padding = New System.Windows.Forms.Padding(3, 2, 3, 3)
        Me.ShowInTaskbar = False
        Me.Text = "CustomRptSettingsDialog"
        Me._buttonPanel.ResumeLayout(False)
        Me._groupBoxPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me._cycleGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._cycleTypeGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._reportPointGroupBox.ResumeLayout(False)
        Me._reportPointGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
