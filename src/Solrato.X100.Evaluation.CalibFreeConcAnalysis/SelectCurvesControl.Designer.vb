Partial Class SelectCurvesControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me._upperPanel = New System.Windows.Forms.Panel
        Me._gridPanel = New System.Windows.Forms.Panel
        Me._grid = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.WizardGridControl
        Me._selectEvaluationPanel = New System.Windows.Forms.Panel
        Me._showOriginalCheckBox = New System.Windows.Forms.CheckBox
        Me._expandAllCyclesCheckBox = New System.Windows.Forms.CheckBox
        Me._referenceSubtractedDataCheckBox = New System.Windows.Forms.CheckBox
        Me._lowerPanel = New System.Windows.Forms.Panel
        Me._sampleSelectPanel = New System.Windows.Forms.Panel
        Me._seriesSelectBox = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.SeriesSelectBox
        Me._sampleViewLabel = New System.Windows.Forms.Label
        Me._blankSubtractedCheckbox = New System.Windows.Forms.CheckBox
        Me._chart = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.ConcChartControl
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._selectCurvesToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._upperPanel.SuspendLayout()
        Me._gridPanel.SuspendLayout()
        Me._selectEvaluationPanel.SuspendLayout()
        Me._lowerPanel.SuspendLayout()
        Me._sampleSelectPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_upperPanel
        '
        Me._upperPanel.Controls.Add(Me._gridPanel)
        Me._upperPanel.Controls.Add(Me._selectEvaluationPanel)
        Me._upperPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._upperPanel.Location = New System.Drawing.Point(0, 0)
        Me._upperPanel.Name = "_upperPanel"
        Me._upperPanel.Size = New System.Drawing.Size(821, 250)
        Me._upperPanel.TabIndex = 7
        '
        '_gridPanel
        '
        Me._gridPanel.Controls.Add(Me._grid)
        Me._gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gridPanel.Location = New System.Drawing.Point(0, 53)
        Me._gridPanel.Name = "_gridPanel"
        Me._gridPanel.Size = New System.Drawing.Size(821, 197)
        Me._gridPanel.TabIndex = 12
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.Size = New System.Drawing.Size(821, 197)
        Me._grid.TabIndex = 6
        '
        '_selectEvaluationPanel
        '
        Me._selectEvaluationPanel.Controls.Add(Me._showOriginalCheckBox)
        Me._selectEvaluationPanel.Controls.Add(Me._expandAllCyclesCheckBox)
        Me._selectEvaluationPanel.Controls.Add(Me._referenceSubtractedDataCheckBox)
        Me._selectEvaluationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._selectEvaluationPanel.Location = New System.Drawing.Point(0, 0)
        Me._selectEvaluationPanel.Name = "_selectEvaluationPanel"
        Me._selectEvaluationPanel.Size = New System.Drawing.Size(821, 53)
        Me._selectEvaluationPanel.TabIndex = 0
        '
        '_showOriginalCheckBox
        '
        Me._showOriginalCheckBox.AutoSize = True
        Me._showOriginalCheckBox.Checked = True
        Me._showOriginalCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._showOriginalCheckBox.Location = New System.Drawing.Point(150, 17)
        Me._showOriginalCheckBox.Name = "_showOriginalCheckBox"
        Me._showOriginalCheckBox.Size = New System.Drawing.Size(151, 17)
        Me._showOriginalCheckBox.TabIndex = 5
        Me._showOriginalCheckBox.Text = "Show original sensorgrams"
        Me._showOriginalCheckBox.UseVisualStyleBackColor = True
        '
        '_expandAllCyclesCheckBox
        '
        Me._expandAllCyclesCheckBox.AutoSize = True
        Me._expandAllCyclesCheckBox.Location = New System.Drawing.Point(23, 17)
        Me._expandAllCyclesCheckBox.Name = "_expandAllCyclesCheckBox"
        Me._expandAllCyclesCheckBox.Size = New System.Drawing.Size(108, 17)
        Me._expandAllCyclesCheckBox.TabIndex = 4
        Me._expandAllCyclesCheckBox.Text = "&Expand all cycles"
        Me._expandAllCyclesCheckBox.UseVisualStyleBackColor = True
        '
        '_referenceSubtractedDataCheckBox
        '
        Me._referenceSubtractedDataCheckBox.AutoSize = True
        Me._referenceSubtractedDataCheckBox.Location = New System.Drawing.Point(639, 17)
        Me._referenceSubtractedDataCheckBox.Name = "_referenceSubtractedDataCheckBox"
        Me._referenceSubtractedDataCheckBox.Size = New System.Drawing.Size(170, 17)
        Me._referenceSubtractedDataCheckBox.TabIndex = 3
        Me._referenceSubtractedDataCheckBox.Text = "Use &reference subtracted data"
        Me._referenceSubtractedDataCheckBox.UseVisualStyleBackColor = True
        Me._referenceSubtractedDataCheckBox.Visible = False
        '
        '_lowerPanel
        '
        Me._lowerPanel.Controls.Add(Me._sampleSelectPanel)
        Me._lowerPanel.Controls.Add(Me._chart)
        Me._lowerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lowerPanel.Location = New System.Drawing.Point(0, 250)
        Me._lowerPanel.Name = "_lowerPanel"
        Me._lowerPanel.Size = New System.Drawing.Size(821, 302)
        Me._lowerPanel.TabIndex = 8
        '
        '_sampleSelectPanel
        '
        Me._sampleSelectPanel.Controls.Add(Me._seriesSelectBox)
        Me._sampleSelectPanel.Controls.Add(Me._sampleViewLabel)
        Me._sampleSelectPanel.Controls.Add(Me._blankSubtractedCheckbox)
        Me._sampleSelectPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._sampleSelectPanel.Location = New System.Drawing.Point(0, 0)
        Me._sampleSelectPanel.Name = "_sampleSelectPanel"
        Me._sampleSelectPanel.Size = New System.Drawing.Size(821, 33)
        Me._sampleSelectPanel.TabIndex = 5
        '
        '_seriesSelectBox
        '
        Me._seriesSelectBox.Location = New System.Drawing.Point(42, 6)
        Me._seriesSelectBox.Name = "_seriesSelectBox"
        Me._seriesSelectBox.Size = New System.Drawing.Size(300, 24)
        Me._seriesSelectBox.TabIndex = 12
        '
        '_sampleViewLabel
        '
        Me._sampleViewLabel.AutoSize = True
        Me._sampleViewLabel.Location = New System.Drawing.Point(3, 7)
        Me._sampleViewLabel.Name = "_sampleViewLabel"
        Me._sampleViewLabel.Size = New System.Drawing.Size(33, 13)
        Me._sampleViewLabel.TabIndex = 11
        Me._sampleViewLabel.Text = "View:"
        '
        '_blankSubtractedCheckbox
        '
        Me._blankSubtractedCheckbox.AutoSize = True
        Me._blankSubtractedCheckbox.Location = New System.Drawing.Point(387, 10)
        Me._blankSubtractedCheckbox.Name = "_blankSubtractedCheckbox"
        Me._blankSubtractedCheckbox.Size = New System.Drawing.Size(159, 17)
        Me._blankSubtractedCheckbox.TabIndex = 1
        Me._blankSubtractedCheckbox.Text = "Show &blank subtracted data"
        Me._blankSubtractedCheckbox.UseVisualStyleBackColor = True
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.Padding = New System.Windows.Forms.Padding(0, 33, 0, 0)
        Me._chart.Size = New System.Drawing.Size(821, 302)
        Me._chart.TabIndex = 0
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Top
        Me._splitter.Location = New System.Drawing.Point(0, 250)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(821, 6)
        Me._splitter.TabIndex = 9
        Me._splitter.TabStop = False
        '
        'SelectCurvesControl
        '
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._lowerPanel)
        Me.Controls.Add(Me._upperPanel)
        Me.Name = "SelectCurvesControl"
        Me.Size = New System.Drawing.Size(821, 552)
        Me._upperPanel.ResumeLayout(False)
        Me._gridPanel.ResumeLayout(False)
        Me._selectEvaluationPanel.ResumeLayout(False)
        Me._selectEvaluationPanel.PerformLayout()
        Me._lowerPanel.ResumeLayout(False)
        Me._sampleSelectPanel.ResumeLayout(False)
        Me._sampleSelectPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _upperPanel As System.Windows.Forms.Panel
    Friend WithEvents _lowerPanel As System.Windows.Forms.Panel
    Friend WithEvents _grid As Solrato.X100.Evaluation.CalibFreeConcAnalysis.WizardGridControl
    Friend WithEvents _chart As Solrato.X100.Evaluation.CalibFreeConcAnalysis.ConcChartControl
    Friend WithEvents _sampleSelectPanel As System.Windows.Forms.Panel
    Friend WithEvents _sampleViewLabel As System.Windows.Forms.Label
    Friend WithEvents _blankSubtractedCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents _gridPanel As System.Windows.Forms.Panel
    Friend WithEvents _selectEvaluationPanel As System.Windows.Forms.Panel
    Friend WithEvents _referenceSubtractedDataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _selectCurvesToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _seriesSelectBox As Solrato.X100.Evaluation.CalibFreeConcAnalysis.SeriesSelectBox
    Friend WithEvents _expandAllCyclesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _showOriginalCheckBox As System.Windows.Forms.CheckBox
End Class
