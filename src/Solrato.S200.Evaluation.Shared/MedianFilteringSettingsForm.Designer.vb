<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MedianFilteringSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MedianFilteringSettingsForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me._responseTypeLabel = New System.Windows.Forms.Label
        Me._reportPointLabel = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me._adjustedChartPanel = New System.Windows.Forms.Panel
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me._inRangeLabel = New System.Windows.Forms.Label
        Me._belowRangeLabel = New System.Windows.Forms.Label
        Me._aboveRangeLabel = New System.Windows.Forms.Label
        Me._totalPointsLabel = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me._curvesLabel = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me._messageTextBox = New System.Windows.Forms.TextBox
        Me._adjustedChart = New AxBchartLib.AxBchart
        Me._verticalSplitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._originalChartPanel = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me._zoomLockCheckBox = New System.Windows.Forms.CheckBox
        Me._windowWidthLabel = New System.Windows.Forms.Label
        Me._lowRangeLabel = New System.Windows.Forms.Label
        Me._highRangeLabel = New System.Windows.Forms.Label
        Me._editSettingsButton = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._originalChart = New AxBchartLib.AxBchart
        Me._isActiveCheckBox = New System.Windows.Forms.CheckBox
        Me._helpButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me._adjustedChartPanel.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me._adjustedChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._originalChartPanel.SuspendLayout()
        CType(Me._originalChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me._responseTypeLabel)
        Me.GroupBox1.Controls.Add(Me._reportPointLabel)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(782, 41)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plot definition"
        '
        '_responseTypeLabel
        '
        Me._responseTypeLabel.AutoSize = True
        Me._responseTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._responseTypeLabel.Location = New System.Drawing.Point(208, 19)
        Me._responseTypeLabel.Name = "_responseTypeLabel"
        Me._responseTypeLabel.Size = New System.Drawing.Size(78, 13)
        Me._responseTypeLabel.TabIndex = 1
        Me._responseTypeLabel.Text = "Response type"
        '
        '_reportPointLabel
        '
        Me._reportPointLabel.AutoSize = True
        Me._reportPointLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reportPointLabel.Location = New System.Drawing.Point(6, 19)
        Me._reportPointLabel.Name = "_reportPointLabel"
        Me._reportPointLabel.Size = New System.Drawing.Size(65, 13)
        Me._reportPointLabel.TabIndex = 0
        Me._reportPointLabel.Text = "Report point"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me._adjustedChartPanel)
        Me.GroupBox2.Controls.Add(Me._verticalSplitter)
        Me.GroupBox2.Controls.Add(Me._originalChartPanel)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 75)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(781, 506)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Median Filtering settings"
        '
        '_adjustedChartPanel
        '
        Me._adjustedChartPanel.Controls.Add(Me.GroupBox3)
        Me._adjustedChartPanel.Controls.Add(Me._messageTextBox)
        Me._adjustedChartPanel.Controls.Add(Me._adjustedChart)
        Me._adjustedChartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._adjustedChartPanel.Location = New System.Drawing.Point(393, 17)
        Me._adjustedChartPanel.Name = "_adjustedChartPanel"
        Me._adjustedChartPanel.Size = New System.Drawing.Size(385, 486)
        Me._adjustedChartPanel.TabIndex = 21
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me._inRangeLabel)
        Me.GroupBox3.Controls.Add(Me._belowRangeLabel)
        Me.GroupBox3.Controls.Add(Me._aboveRangeLabel)
        Me.GroupBox3.Controls.Add(Me._totalPointsLabel)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me._curvesLabel)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(376, 151)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(137, 70)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "In range:"
        '
        '_inRangeLabel
        '
        Me._inRangeLabel.AutoSize = True
        Me._inRangeLabel.Location = New System.Drawing.Point(214, 70)
        Me._inRangeLabel.Name = "_inRangeLabel"
        Me._inRangeLabel.Size = New System.Drawing.Size(46, 13)
        Me._inRangeLabel.TabIndex = 10
        Me._inRangeLabel.Text = "In range"
        '
        '_belowRangeLabel
        '
        Me._belowRangeLabel.AutoSize = True
        Me._belowRangeLabel.Location = New System.Drawing.Point(214, 101)
        Me._belowRangeLabel.Name = "_belowRangeLabel"
        Me._belowRangeLabel.Size = New System.Drawing.Size(66, 13)
        Me._belowRangeLabel.TabIndex = 9
        Me._belowRangeLabel.Text = "Below range"
        '
        '_aboveRangeLabel
        '
        Me._aboveRangeLabel.AutoSize = True
        Me._aboveRangeLabel.Location = New System.Drawing.Point(214, 41)
        Me._aboveRangeLabel.Name = "_aboveRangeLabel"
        Me._aboveRangeLabel.Size = New System.Drawing.Size(68, 13)
        Me._aboveRangeLabel.TabIndex = 8
        Me._aboveRangeLabel.Text = "Above range"
        '
        '_totalPointsLabel
        '
        Me._totalPointsLabel.AutoSize = True
        Me._totalPointsLabel.Location = New System.Drawing.Point(72, 41)
        Me._totalPointsLabel.Name = "_totalPointsLabel"
        Me._totalPointsLabel.Size = New System.Drawing.Size(62, 13)
        Me._totalPointsLabel.TabIndex = 6
        Me._totalPointsLabel.Text = "Total points"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(137, 101)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Below range:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(137, 41)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Above range:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Total points:"
        '
        '_curvesLabel
        '
        Me._curvesLabel.AutoSize = True
        Me._curvesLabel.Location = New System.Drawing.Point(68, 18)
        Me._curvesLabel.Name = "_curvesLabel"
        Me._curvesLabel.Size = New System.Drawing.Size(40, 13)
        Me._curvesLabel.TabIndex = 1
        Me._curvesLabel.Text = "Curves"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Curves:"
        '
        '_messageTextBox
        '
        Me._messageTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._messageTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._messageTextBox.Location = New System.Drawing.Point(41, 207)
        Me._messageTextBox.Multiline = True
        Me._messageTextBox.Name = "_messageTextBox"
        Me._messageTextBox.Size = New System.Drawing.Size(332, 197)
        Me._messageTextBox.TabIndex = 11
        '
        '_adjustedChart
        '
        Me._adjustedChart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._adjustedChart.Location = New System.Drawing.Point(3, 160)
        Me._adjustedChart.Name = "_adjustedChart"
        Me._adjustedChart.OcxState = CType(resources.GetObject("_adjustedChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._adjustedChart.Size = New System.Drawing.Size(379, 323)
        Me._adjustedChart.TabIndex = 10
        '
        '_verticalSplitter
        '
        Me._verticalSplitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.Dotted
        Me._verticalSplitter.Location = New System.Drawing.Point(387, 17)
        Me._verticalSplitter.Name = "_verticalSplitter"
        Me._verticalSplitter.Size = New System.Drawing.Size(6, 486)
        Me._verticalSplitter.TabIndex = 20
        Me._verticalSplitter.TabStop = False
        '
        '_originalChartPanel
        '
        Me._originalChartPanel.Controls.Add(Me.Label10)
        Me._originalChartPanel.Controls.Add(Me.Label5)
        Me._originalChartPanel.Controls.Add(Me._zoomLockCheckBox)
        Me._originalChartPanel.Controls.Add(Me._windowWidthLabel)
        Me._originalChartPanel.Controls.Add(Me._lowRangeLabel)
        Me._originalChartPanel.Controls.Add(Me._highRangeLabel)
        Me._originalChartPanel.Controls.Add(Me._editSettingsButton)
        Me._originalChartPanel.Controls.Add(Me.Label3)
        Me._originalChartPanel.Controls.Add(Me.Label2)
        Me._originalChartPanel.Controls.Add(Me.Label1)
        Me._originalChartPanel.Controls.Add(Me._originalChart)
        Me._originalChartPanel.Controls.Add(Me._isActiveCheckBox)
        Me._originalChartPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._originalChartPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._originalChartPanel.Location = New System.Drawing.Point(3, 17)
        Me._originalChartPanel.Name = "_originalChartPanel"
        Me._originalChartPanel.Size = New System.Drawing.Size(384, 486)
        Me._originalChartPanel.TabIndex = 11
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 104)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(35, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "X-axis"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Y-axis"
        '
        '_zoomLockCheckBox
        '
        Me._zoomLockCheckBox.AutoSize = True
        Me._zoomLockCheckBox.Checked = True
        Me._zoomLockCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._zoomLockCheckBox.Location = New System.Drawing.Point(280, 19)
        Me._zoomLockCheckBox.Name = "_zoomLockCheckBox"
        Me._zoomLockCheckBox.Size = New System.Drawing.Size(80, 17)
        Me._zoomLockCheckBox.TabIndex = 20
        Me._zoomLockCheckBox.Text = "Zoom Lock"
        Me._zoomLockCheckBox.UseVisualStyleBackColor = True
        '
        '_windowWidthLabel
        '
        Me._windowWidthLabel.AutoSize = True
        Me._windowWidthLabel.Location = New System.Drawing.Point(104, 126)
        Me._windowWidthLabel.Name = "_windowWidthLabel"
        Me._windowWidthLabel.Size = New System.Drawing.Size(74, 13)
        Me._windowWidthLabel.TabIndex = 19
        Me._windowWidthLabel.Text = "WindowWidth"
        '
        '_lowRangeLabel
        '
        Me._lowRangeLabel.AutoSize = True
        Me._lowRangeLabel.Location = New System.Drawing.Point(104, 83)
        Me._lowRangeLabel.Name = "_lowRangeLabel"
        Me._lowRangeLabel.Size = New System.Drawing.Size(59, 13)
        Me._lowRangeLabel.TabIndex = 18
        Me._lowRangeLabel.Text = "LowRange"
        '
        '_highRangeLabel
        '
        Me._highRangeLabel.AutoSize = True
        Me._highRangeLabel.Location = New System.Drawing.Point(102, 60)
        Me._highRangeLabel.Name = "_highRangeLabel"
        Me._highRangeLabel.Size = New System.Drawing.Size(61, 13)
        Me._highRangeLabel.TabIndex = 17
        Me._highRangeLabel.Text = "HighRange"
        '
        '_editSettingsButton
        '
        Me._editSettingsButton.Location = New System.Drawing.Point(280, 94)
        Me._editSettingsButton.Name = "_editSettingsButton"
        Me._editSettingsButton.Size = New System.Drawing.Size(98, 23)
        Me._editSettingsButton.TabIndex = 16
        Me._editSettingsButton.Text = "Settings..."
        Me._editSettingsButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Window width:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Lower limit:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Upper limit:"
        '
        '_originalChart
        '
        Me._originalChart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._originalChart.Location = New System.Drawing.Point(6, 160)
        Me._originalChart.Name = "_originalChart"
        Me._originalChart.OcxState = CType(resources.GetObject("_originalChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._originalChart.Size = New System.Drawing.Size(372, 320)
        Me._originalChart.TabIndex = 8
        '
        '_isActiveCheckBox
        '
        Me._isActiveCheckBox.AutoSize = True
        Me._isActiveCheckBox.Location = New System.Drawing.Point(14, 12)
        Me._isActiveCheckBox.Name = "_isActiveCheckBox"
        Me._isActiveCheckBox.Size = New System.Drawing.Size(118, 17)
        Me._isActiveCheckBox.TabIndex = 1
        Me._isActiveCheckBox.Text = "&Use median filtering"
        Me._isActiveCheckBox.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 586)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 6
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(718, 586)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 8
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(637, 586)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 7
        Me._okButton.Text = "&OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'MedianFilteringSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(804, 619)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MedianFilteringSettingsForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Median filtering"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me._adjustedChartPanel.ResumeLayout(False)
        Me._adjustedChartPanel.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me._adjustedChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._originalChartPanel.ResumeLayout(False)
        Me._originalChartPanel.PerformLayout()
        CType(Me._originalChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _responseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _reportPointLabel As System.Windows.Forms.Label
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _originalChart As AxBchartLib.AxBchart
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _isActiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _originalChartPanel As System.Windows.Forms.Panel
    Friend WithEvents _adjustedChartPanel As System.Windows.Forms.Panel
    Friend WithEvents _messageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _adjustedChart As AxBchartLib.AxBchart
    Friend WithEvents _verticalSplitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents _belowRangeLabel As System.Windows.Forms.Label
    Friend WithEvents _aboveRangeLabel As System.Windows.Forms.Label
    Friend WithEvents _totalPointsLabel As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents _curvesLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents _inRangeLabel As System.Windows.Forms.Label
    Friend WithEvents _editSettingsButton As System.Windows.Forms.Button
    Friend WithEvents _windowWidthLabel As System.Windows.Forms.Label
    Friend WithEvents _lowRangeLabel As System.Windows.Forms.Label
    Friend WithEvents _highRangeLabel As System.Windows.Forms.Label
    Friend WithEvents _zoomLockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
