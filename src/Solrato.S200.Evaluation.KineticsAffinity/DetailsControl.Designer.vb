<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailsControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailsControl))
        Me.includedCurvesControl = New Solrato.S200.Evaluation.KineticsAffinity.IncludeExcludeCurvesMultipleRmaxControl()
        Me._resultAndParametersControl = New Solrato.S200.Evaluation.KineticsAffinity.ResultAndParametersControl()
        Me.hdrResultParameters = New Solrato.S200.Evaluation.KineticsAffinity.HeaderControl()
        Me.hdrIncludedControls = New Solrato.S200.Evaluation.KineticsAffinity.HeaderControl()
        Me.hdrConcentrationResponse = New Solrato.S200.Evaluation.KineticsAffinity.HeaderControl()
        Me.hdrSensorgram = New Solrato.S200.Evaluation.KineticsAffinity.HeaderControl()
        Me.hdrBlanks = New Solrato.S200.Evaluation.KineticsAffinity.HeaderControl()
        Me._chartLower = New Solrato.S200.Evaluation.KineticsAffinity.KinChartControl()
        Me._chartUpper = New Solrato.S200.Evaluation.KineticsAffinity.KinChartControl()
        Me._chartBlanks = New Solrato.S200.Evaluation.KineticsAffinity.KinChartControl()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me._sampleTitleLabel = New System.Windows.Forms.ToolStripLabel()
        Me._sampleLabel = New System.Windows.Forms.ToolStripLabel()
        Me._ligandTitleLabel = New System.Windows.Forms.ToolStripLabel()
        Me._ligandLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.DoneToolStripMenuItem = New System.Windows.Forms.ToolStripSplitButton()
        Me.ExcludedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FlaggedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcceptedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolsButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me._selectDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._adjustMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolsSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me._componentsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._checkKineticDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._emptyPanel = New System.Windows.Forms.Panel()
        Me._emptyMessagePanel = New System.Windows.Forms.Panel()
        Me._emptyMessageLabel = New System.Windows.Forms.Label()
        Me._modelControl = New Solrato.S200.Evaluation.KineticsAffinity.ModelControl()
        Me._includedCurvesPanel = New System.Windows.Forms.Panel()
        Me.ToolStrip1.SuspendLayout()
        Me._emptyPanel.SuspendLayout()
        Me._emptyMessagePanel.SuspendLayout()
        Me._includedCurvesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'includedCurvesControl
        '
        Me.includedCurvesControl.CurveSet = Nothing
        Me.includedCurvesControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.includedCurvesControl.Location = New System.Drawing.Point(0, 0)
        Me.includedCurvesControl.Name = "includedCurvesControl"
        Me.includedCurvesControl.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.includedCurvesControl.Size = New System.Drawing.Size(786, 72)
        Me.includedCurvesControl.TabIndex = 8
        '
        '_resultAndParametersControl
        '
        Me._resultAndParametersControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._resultAndParametersControl.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me._resultAndParametersControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._resultAndParametersControl.Location = New System.Drawing.Point(0, 691)
        Me._resultAndParametersControl.Name = "_resultAndParametersControl"
        Me._resultAndParametersControl.SelectedIndex = 0
        Me._resultAndParametersControl.Size = New System.Drawing.Size(789, 98)
        Me._resultAndParametersControl.TabIndex = 7
        '
        'hdrResultParameters
        '
        Me.hdrResultParameters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hdrResultParameters.BackColor = System.Drawing.SystemColors.Control
        Me.hdrResultParameters.Caption = "Result and Parameters"
        Me.hdrResultParameters.IsExpanded = True
        Me.hdrResultParameters.Location = New System.Drawing.Point(3, 659)
        Me.hdrResultParameters.Name = "hdrResultParameters"
        Me.hdrResultParameters.Size = New System.Drawing.Size(795, 26)
        Me.hdrResultParameters.TabIndex = 6
        '
        'hdrIncludedControls
        '
        Me.hdrIncludedControls.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hdrIncludedControls.BackColor = System.Drawing.SystemColors.Control
        Me.hdrIncludedControls.Caption = "Included Curves"
        Me.hdrIncludedControls.IsExpanded = True
        Me.hdrIncludedControls.Location = New System.Drawing.Point(0, 548)
        Me.hdrIncludedControls.Name = "hdrIncludedControls"
        Me.hdrIncludedControls.Size = New System.Drawing.Size(795, 27)
        Me.hdrIncludedControls.TabIndex = 5
        '
        'hdrConcentrationResponse
        '
        Me.hdrConcentrationResponse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hdrConcentrationResponse.BackColor = System.Drawing.SystemColors.Control
        Me.hdrConcentrationResponse.Caption = "Response-Concentration Plot"
        Me.hdrConcentrationResponse.IsExpanded = True
        Me.hdrConcentrationResponse.Location = New System.Drawing.Point(3, 269)
        Me.hdrConcentrationResponse.Name = "hdrConcentrationResponse"
        Me.hdrConcentrationResponse.Size = New System.Drawing.Size(786, 38)
        Me.hdrConcentrationResponse.TabIndex = 4
        '
        'hdrSensorgram
        '
        Me.hdrSensorgram.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hdrSensorgram.BackColor = System.Drawing.SystemColors.Control
        Me.hdrSensorgram.Caption = "Sensorgram"
        Me.hdrSensorgram.IsExpanded = True
        Me.hdrSensorgram.Location = New System.Drawing.Point(0, 38)
        Me.hdrSensorgram.Name = "hdrSensorgram"
        Me.hdrSensorgram.Size = New System.Drawing.Size(795, 33)
        Me.hdrSensorgram.TabIndex = 3
        '
        'hdrBlanks
        '
        Me.hdrBlanks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hdrBlanks.BackColor = System.Drawing.SystemColors.Control
        Me.hdrBlanks.Caption = "Blanks"
        Me.hdrBlanks.IsExpanded = True
        Me.hdrBlanks.Location = New System.Drawing.Point(0, 38)
        Me.hdrBlanks.Name = "hdrBlanks"
        Me.hdrBlanks.Size = New System.Drawing.Size(795, 33)
        Me.hdrBlanks.TabIndex = 3
        '
        '_chartLower
        '
        Me._chartLower.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._chartLower.Location = New System.Drawing.Point(-3, 313)
        Me._chartLower.Name = "_chartLower"
        Me._chartLower.Size = New System.Drawing.Size(792, 218)
        Me._chartLower.TabIndex = 2
        '
        '_chartUpper
        '
        Me._chartUpper.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._chartUpper.Location = New System.Drawing.Point(0, 77)
        Me._chartUpper.Name = "_chartUpper"
        Me._chartUpper.Size = New System.Drawing.Size(792, 186)
        Me._chartUpper.TabIndex = 0
        '
        '_chartBlanks
        '
        Me._chartBlanks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._chartBlanks.Location = New System.Drawing.Point(0, 77)
        Me._chartBlanks.Name = "_chartBlanks"
        Me._chartBlanks.Size = New System.Drawing.Size(792, 186)
        Me._chartBlanks.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._sampleTitleLabel, Me._sampleLabel, Me._ligandTitleLabel, Me._ligandLabel, Me.ToolStripLabel1, Me.DoneToolStripMenuItem, Me._toolsButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(792, 25)
        Me.ToolStrip1.TabIndex = 47
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        '_sampleTitleLabel
        '
        Me._sampleTitleLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sampleTitleLabel.Name = "_sampleTitleLabel"
        Me._sampleTitleLabel.Size = New System.Drawing.Size(51, 22)
        Me._sampleTitleLabel.Text = "Sample:"
        '
        '_sampleLabel
        '
        Me._sampleLabel.BackColor = System.Drawing.SystemColors.Window
        Me._sampleLabel.Name = "_sampleLabel"
        Me._sampleLabel.Size = New System.Drawing.Size(46, 22)
        Me._sampleLabel.Text = "Sample"
        '
        '_ligandTitleLabel
        '
        Me._ligandTitleLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ligandTitleLabel.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me._ligandTitleLabel.Name = "_ligandTitleLabel"
        Me._ligandTitleLabel.Size = New System.Drawing.Size(46, 22)
        Me._ligandTitleLabel.Text = "Ligand:"
        '
        '_ligandLabel
        '
        Me._ligandLabel.BackColor = System.Drawing.SystemColors.Window
        Me._ligandLabel.Name = "_ligandLabel"
        Me._ligandLabel.Size = New System.Drawing.Size(43, 22)
        Me._ligandLabel.Text = "Ligand"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabel1.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(45, 22)
        Me.ToolStripLabel1.Text = "Status:"
        '
        'DoneToolStripMenuItem
        '
        Me.DoneToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExcludedToolStripMenuItem, Me.ClearedToolStripMenuItem, Me.FlaggedToolStripMenuItem, Me.AcceptedToolStripMenuItem})
        Me.DoneToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoneToolStripMenuItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DoneToolStripMenuItem.Image = My.Resources.Resources.AllAnnotations_Complete
        Me.DoneToolStripMenuItem.Name = "DoneToolStripMenuItem"
        Me.DoneToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.DoneToolStripMenuItem.Text = "Status text"
        '
        'ExcludedToolStripMenuItem
        '
        Me.ExcludedToolStripMenuItem.AutoSize = False
        Me.ExcludedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExcludedToolStripMenuItem.ForeColor = System.Drawing.Color.Red
        Me.ExcludedToolStripMenuItem.Image = My.Resources.Resources.Disable
        Me.ExcludedToolStripMenuItem.Name = "ExcludedToolStripMenuItem"
        Me.ExcludedToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ExcludedToolStripMenuItem.Text = "Rejected"
        Me.ExcludedToolStripMenuItem.ToolTipText = "Rejected"
        '
        'ClearedToolStripMenuItem
        '
        Me.ClearedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearedToolStripMenuItem.ForeColor = System.Drawing.Color.Gray
        Me.ClearedToolStripMenuItem.Image = My.Resources.Resources.NoFlag
        Me.ClearedToolStripMenuItem.Name = "ClearedToolStripMenuItem"
        Me.ClearedToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.ClearedToolStripMenuItem.Text = "Cleared"
        Me.ClearedToolStripMenuItem.ToolTipText = "Cleared"
        '
        'FlaggedToolStripMenuItem
        '
        Me.FlaggedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FlaggedToolStripMenuItem.ForeColor = System.Drawing.Color.DodgerBlue
        Me.FlaggedToolStripMenuItem.Image = My.Resources.Resources.Flag
        Me.FlaggedToolStripMenuItem.Name = "FlaggedToolStripMenuItem"
        Me.FlaggedToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.FlaggedToolStripMenuItem.Text = "Flagged"
        Me.FlaggedToolStripMenuItem.ToolTipText = "Flagged"
        '
        'AcceptedToolStripMenuItem
        '
        Me.AcceptedToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AcceptedToolStripMenuItem.ForeColor = System.Drawing.Color.Green
        Me.AcceptedToolStripMenuItem.Image = My.Resources.Resources.AllAnnotations_Complete
        Me.AcceptedToolStripMenuItem.Name = "AcceptedToolStripMenuItem"
        Me.AcceptedToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.AcceptedToolStripMenuItem.Text = "Accepted"
        Me.AcceptedToolStripMenuItem.ToolTipText = "Accepted"
        '
        '_toolsButton
        '
        Me._toolsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._toolsButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._selectDataMenuItem, Me._adjustMenuItem, Me._toolsSeparator, Me._componentsMenuItem, Me._checkKineticDataMenuItem})
        Me._toolsButton.Image = CType(resources.GetObject("_toolsButton.Image"), System.Drawing.Image)
        Me._toolsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._toolsButton.Margin = New System.Windows.Forms.Padding(10, 1, 10, 2)
        Me._toolsButton.Name = "_toolsButton"
        Me._toolsButton.Size = New System.Drawing.Size(49, 22)
        Me._toolsButton.Text = "T&ools"
        '
        '_selectDataMenuItem
        '
        Me._selectDataMenuItem.Name = "_selectDataMenuItem"
        Me._selectDataMenuItem.Size = New System.Drawing.Size(203, 22)
        Me._selectDataMenuItem.Text = "&Select Data..."
        '
        '_adjustMenuItem
        '
        Me._adjustMenuItem.Name = "_adjustMenuItem"
        Me._adjustMenuItem.Size = New System.Drawing.Size(203, 22)
        Me._adjustMenuItem.Text = "&Adjust Injection Events..."
        '
        '_toolsSeparator
        '
        Me._toolsSeparator.Name = "_toolsSeparator"
        Me._toolsSeparator.Size = New System.Drawing.Size(200, 6)
        '
        '_componentsMenuItem
        '
        Me._componentsMenuItem.Name = "_componentsMenuItem"
        Me._componentsMenuItem.Size = New System.Drawing.Size(203, 22)
        Me._componentsMenuItem.Text = "&Components..."
        '
        '_checkKineticDataMenuItem
        '
        Me._checkKineticDataMenuItem.Name = "_checkKineticDataMenuItem"
        Me._checkKineticDataMenuItem.Size = New System.Drawing.Size(203, 22)
        Me._checkKineticDataMenuItem.Text = "Check &Kinetic Data..."
        '
        '_emptyPanel
        '
        Me._emptyPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._emptyPanel.Controls.Add(Me._emptyMessagePanel)
        Me._emptyPanel.Location = New System.Drawing.Point(470, 14)
        Me._emptyPanel.Name = "_emptyPanel"
        Me._emptyPanel.Size = New System.Drawing.Size(307, 228)
        Me._emptyPanel.TabIndex = 48
        Me._emptyPanel.Visible = False
        '
        '_emptyMessagePanel
        '
        Me._emptyMessagePanel.BackColor = System.Drawing.SystemColors.Info
        Me._emptyMessagePanel.Controls.Add(Me._emptyMessageLabel)
        Me._emptyMessagePanel.Location = New System.Drawing.Point(42, 34)
        Me._emptyMessagePanel.Name = "_emptyMessagePanel"
        Me._emptyMessagePanel.Size = New System.Drawing.Size(214, 72)
        Me._emptyMessagePanel.TabIndex = 0
        '
        '_emptyMessageLabel
        '
        Me._emptyMessageLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._emptyMessageLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._emptyMessageLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._emptyMessageLabel.Location = New System.Drawing.Point(0, 0)
        Me._emptyMessageLabel.Name = "_emptyMessageLabel"
        Me._emptyMessageLabel.Size = New System.Drawing.Size(214, 72)
        Me._emptyMessageLabel.TabIndex = 0
        Me._emptyMessageLabel.Text = "No curve set selected."
        Me._emptyMessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_modelControl
        '
        Me._modelControl.AdjustmentSettings = Nothing
        Me._modelControl.Location = New System.Drawing.Point(1, 29)
        Me._modelControl.ModelFit = Nothing
        Me._modelControl.Name = "_modelControl"
        Me._modelControl.Size = New System.Drawing.Size(575, 38)
        Me._modelControl.TabIndex = 49
        Me._modelControl.ViewMode = Solrato.S200.Evaluation.KineticsAffinity.ScreeningViewMode.Edit
        '
        '_includedCurvesPanel
        '
        Me._includedCurvesPanel.BackColor = System.Drawing.SystemColors.Control
        Me._includedCurvesPanel.Controls.Add(Me.includedCurvesControl)
        Me._includedCurvesPanel.Location = New System.Drawing.Point(3, 585)
        Me._includedCurvesPanel.Name = "_includedCurvesPanel"
        Me._includedCurvesPanel.Size = New System.Drawing.Size(786, 72)
        Me._includedCurvesPanel.TabIndex = 51
        '
        'DetailsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._includedCurvesPanel)
        Me.Controls.Add(Me._modelControl)
        Me.Controls.Add(Me._emptyPanel)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me._resultAndParametersControl)
        Me.Controls.Add(Me.hdrResultParameters)
        Me.Controls.Add(Me.hdrIncludedControls)
        Me.Controls.Add(Me.hdrConcentrationResponse)
        Me.Controls.Add(Me.hdrSensorgram)
        Me.Controls.Add(Me.hdrBlanks)
        Me.Controls.Add(Me._chartLower)
        Me.Controls.Add(Me._chartUpper)
        Me.Controls.Add(Me._chartBlanks)
        Me.Name = "DetailsControl"
        Me.Size = New System.Drawing.Size(792, 886)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me._emptyPanel.ResumeLayout(False)
        Me._emptyMessagePanel.ResumeLayout(False)
        Me._includedCurvesPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _chartUpper As KinChartControl
    Private WithEvents _chartBlanks As KinChartControl
    Private WithEvents _chartLower As KinChartControl
    Friend WithEvents hdrSensorgram As HeaderControl
    Friend WithEvents hdrBlanks As HeaderControl
    Friend WithEvents hdrConcentrationResponse As HeaderControl
    Friend WithEvents hdrIncludedControls As HeaderControl
    Friend WithEvents hdrResultParameters As HeaderControl
    Friend WithEvents _resultAndParametersControl As ResultAndParametersControl
    Friend WithEvents includedCurvesControl As IncludeExcludeCurvesMultipleRmaxControl
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents DoneToolStripMenuItem As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ExcludedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlaggedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcceptedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _toolsButton As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents _componentsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _checkKineticDataMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _sampleLabel As System.Windows.Forms.ToolStripLabel
    Private WithEvents _sampleTitleLabel As System.Windows.Forms.ToolStripLabel
    Private WithEvents _toolsSeparator As ToolStripSeparator
    Private WithEvents _ligandTitleLabel As System.Windows.Forms.ToolStripLabel
    Private WithEvents _ligandLabel As System.Windows.Forms.ToolStripLabel
    Private WithEvents _selectDataMenuItem As ToolStripMenuItem
    Private WithEvents _emptyPanel As System.Windows.Forms.Panel
    Private WithEvents _emptyMessagePanel As System.Windows.Forms.Panel
    Private WithEvents _emptyMessageLabel As System.Windows.Forms.Label
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Private WithEvents _modelControl As ModelControl
    Private WithEvents _includedCurvesPanel As Panel
    Private WithEvents _adjustMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
