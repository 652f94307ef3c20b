Imports Solrato.X100.SharedModules.Splitter

Partial Class SelectCurvesControl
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

  Friend WithEvents _chart As KinChartControl
  Friend WithEvents _upperPanel As System.Windows.Forms.Panel
  Friend WithEvents _splitter As SolratoSplitter
  Friend WithEvents _subsetGb As System.Windows.Forms.GroupBox
  Friend WithEvents _subsetLb As System.Windows.Forms.ListBox
  Friend WithEvents _addButton As System.Windows.Forms.Button
  Friend WithEvents _deleteButton As System.Windows.Forms.Button
  Friend WithEvents _curvesGb As System.Windows.Forms.GroupBox
  Friend WithEvents _filterPanel As System.Windows.Forms.Panel
  Friend WithEvents _curveCb As System.Windows.Forms.ComboBox
  Friend WithEvents _curveLbl As System.Windows.Forms.Label
  Friend WithEvents _temperatureCb As System.Windows.Forms.ComboBox
  Friend WithEvents _temperatureLbl As System.Windows.Forms.Label
  Friend WithEvents _sampleCb As System.Windows.Forms.ComboBox
  Friend WithEvents _sampleLbl As System.Windows.Forms.Label
  Friend WithEvents _grid As Solrato.X100.Evaluation.KineticsAffinity.WizardGridControl
  Friend WithEvents _checkBoxPanel As System.Windows.Forms.Panel
  Friend WithEvents _concentrationSeriesCheckBox As System.Windows.Forms.CheckBox
  Friend WithEvents _blanksCheckBox As System.Windows.Forms.CheckBox
  Friend WithEvents _averageBlanksCheckBox As System.Windows.Forms.CheckBox
  Friend WithEvents _msgBoxTimer As System.Windows.Forms.Timer
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Me._chart = New Solrato.X100.Evaluation.KineticsAffinity.KinChartControl
    Me._upperPanel = New System.Windows.Forms.Panel
    Me._curvesGb = New System.Windows.Forms.GroupBox
    Me._grid = New Solrato.X100.Evaluation.KineticsAffinity.WizardGridControl
    Me._filterPanel = New System.Windows.Forms.Panel
    Me._curveCb = New System.Windows.Forms.ComboBox
    Me._curveLbl = New System.Windows.Forms.Label
    Me._temperatureCb = New System.Windows.Forms.ComboBox
    Me._temperatureLbl = New System.Windows.Forms.Label
    Me._sampleCb = New System.Windows.Forms.ComboBox
    Me._sampleLbl = New System.Windows.Forms.Label
    Me._subsetGb = New System.Windows.Forms.GroupBox
    Me._subsetLb = New System.Windows.Forms.ListBox
    Me._addButton = New System.Windows.Forms.Button
    Me._deleteButton = New System.Windows.Forms.Button
    Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Me._checkBoxPanel = New System.Windows.Forms.Panel
    Me._averageBlanksCheckBox = New System.Windows.Forms.CheckBox
    Me._blanksCheckBox = New System.Windows.Forms.CheckBox
    Me._concentrationSeriesCheckBox = New System.Windows.Forms.CheckBox
    Me._msgBoxTimer = New System.Windows.Forms.Timer(Me.components)
    Me._upperPanel.SuspendLayout()
    Me._curvesGb.SuspendLayout()
    Me._filterPanel.SuspendLayout()
    Me._subsetGb.SuspendLayout()
    Me._checkBoxPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    '_chart
    '
    Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
    Me._chart.Location = New System.Drawing.Point(0, 246)
    Me._chart.Name = "_chart"
    Me._chart.Size = New System.Drawing.Size(800, 272)
    Me._chart.TabIndex = 0
    '
    '_upperPanel
    '
    Me._upperPanel.Controls.Add(Me._curvesGb)
    Me._upperPanel.Controls.Add(Me._subsetGb)
    Me._upperPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me._upperPanel.Location = New System.Drawing.Point(0, 0)
    Me._upperPanel.Name = "_upperPanel"
    Me._upperPanel.Size = New System.Drawing.Size(800, 240)
    Me._upperPanel.TabIndex = 1
    '
    '_curvesGb
    '
    Me._curvesGb.Controls.Add(Me._grid)
    Me._curvesGb.Controls.Add(Me._filterPanel)
    Me._curvesGb.Dock = System.Windows.Forms.DockStyle.Fill
    Me._curvesGb.Location = New System.Drawing.Point(80, 0)
    Me._curvesGb.Name = "_curvesGb"
    Me._curvesGb.Size = New System.Drawing.Size(720, 240)
    Me._curvesGb.TabIndex = 4
    Me._curvesGb.TabStop = False
    Me._curvesGb.Text = "Curves"
    '
    '_grid
    '
    Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
    Me._grid.Location = New System.Drawing.Point(3, 46)
    Me._grid.Name = "_grid"
    Me._grid.Size = New System.Drawing.Size(714, 191)
    Me._grid.TabIndex = 4
    '
    '_filterPanel
    '
    Me._filterPanel.Controls.Add(Me._curveCb)
    Me._filterPanel.Controls.Add(Me._curveLbl)
    Me._filterPanel.Controls.Add(Me._temperatureCb)
    Me._filterPanel.Controls.Add(Me._temperatureLbl)
    Me._filterPanel.Controls.Add(Me._sampleCb)
    Me._filterPanel.Controls.Add(Me._sampleLbl)
    Me._filterPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me._filterPanel.Location = New System.Drawing.Point(3, 16)
    Me._filterPanel.Name = "_filterPanel"
    Me._filterPanel.Size = New System.Drawing.Size(714, 30)
    Me._filterPanel.TabIndex = 3
    '
    '_curveCb
    '
    Me._curveCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me._curveCb.Location = New System.Drawing.Point(464, 0)
    Me._curveCb.Name = "_curveCb"
    Me._curveCb.Size = New System.Drawing.Size(144, 21)
    Me._curveCb.TabIndex = 5
    '
    '_curveLbl
    '
    Me._curveLbl.Location = New System.Drawing.Point(416, 2)
    Me._curveLbl.Name = "_curveLbl"
    Me._curveLbl.Size = New System.Drawing.Size(38, 15)
    Me._curveLbl.TabIndex = 4
    Me._curveLbl.Text = "Curve:"
    '
    '_temperatureCb
    '
    Me._temperatureCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me._temperatureCb.Location = New System.Drawing.Point(328, 0)
    Me._temperatureCb.Name = "_temperatureCb"
    Me._temperatureCb.Size = New System.Drawing.Size(64, 21)
    Me._temperatureCb.TabIndex = 3
    '
    '_temperatureLbl
    '
    Me._temperatureLbl.Location = New System.Drawing.Point(248, 2)
    Me._temperatureLbl.Name = "_temperatureLbl"
    Me._temperatureLbl.Size = New System.Drawing.Size(72, 15)
    Me._temperatureLbl.TabIndex = 2
    Me._temperatureLbl.Text = "Temperature:"
    '
    '_sampleCb
    '
    Me._sampleCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me._sampleCb.Location = New System.Drawing.Point(64, 0)
    Me._sampleCb.Name = "_sampleCb"
    Me._sampleCb.Size = New System.Drawing.Size(168, 21)
    Me._sampleCb.TabIndex = 1
    '
    '_sampleLbl
    '
    Me._sampleLbl.Location = New System.Drawing.Point(8, 2)
    Me._sampleLbl.Name = "_sampleLbl"
    Me._sampleLbl.Size = New System.Drawing.Size(46, 15)
    Me._sampleLbl.TabIndex = 0
    Me._sampleLbl.Text = "Sample:"
    '
    '_subsetGb
    '
    Me._subsetGb.Controls.Add(Me._subsetLb)
    Me._subsetGb.Controls.Add(Me._addButton)
    Me._subsetGb.Controls.Add(Me._deleteButton)
    Me._subsetGb.Dock = System.Windows.Forms.DockStyle.Left
    Me._subsetGb.Location = New System.Drawing.Point(0, 0)
    Me._subsetGb.Name = "_subsetGb"
    Me._subsetGb.Size = New System.Drawing.Size(80, 240)
    Me._subsetGb.TabIndex = 0
    Me._subsetGb.TabStop = False
    Me._subsetGb.Text = "Rmax"
    '
    '_subsetLb
    '
    Me._subsetLb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me._subsetLb.Dock = System.Windows.Forms.DockStyle.Fill
    Me._subsetLb.IntegralHeight = False
    Me._subsetLb.Location = New System.Drawing.Point(3, 16)
    Me._subsetLb.Name = "_subsetLb"
    Me._subsetLb.Size = New System.Drawing.Size(74, 171)
    Me._subsetLb.TabIndex = 0
    '
    '_addButton
    '
    Me._addButton.Dock = System.Windows.Forms.DockStyle.Bottom
    Me._addButton.Location = New System.Drawing.Point(3, 187)
    Me._addButton.Name = "_addButton"
    Me._addButton.Size = New System.Drawing.Size(74, 25)
    Me._addButton.TabIndex = 1
    Me._addButton.Text = "Add"
    '
    '_deleteButton
    '
    Me._deleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
    Me._deleteButton.Location = New System.Drawing.Point(3, 212)
    Me._deleteButton.Name = "_deleteButton"
    Me._deleteButton.Size = New System.Drawing.Size(74, 25)
    Me._deleteButton.TabIndex = 2
    Me._deleteButton.Text = "Delete"
    '
    '_splitter
    '
    Me._splitter.BorderStyle = SolratoSplitter.Border.Hidden
    Me._splitter.Dock = System.Windows.Forms.DockStyle.Top
    Me._splitter.Location = New System.Drawing.Point(0, 240)
    Me._splitter.Name = "_splitter"
    Me._splitter.Size = New System.Drawing.Size(800, 6)
    Me._splitter.TabIndex = 2
    Me._splitter.TabStop = False
    '
    '_checkBoxPanel
    '
    Me._checkBoxPanel.BackColor = System.Drawing.SystemColors.Window
    Me._checkBoxPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me._checkBoxPanel.Controls.Add(Me._averageBlanksCheckBox)
    Me._checkBoxPanel.Controls.Add(Me._blanksCheckBox)
    Me._checkBoxPanel.Controls.Add(Me._concentrationSeriesCheckBox)
    Me._checkBoxPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me._checkBoxPanel.DockPadding.Left = 10
    Me._checkBoxPanel.Location = New System.Drawing.Point(0, 518)
    Me._checkBoxPanel.Name = "_checkBoxPanel"
    Me._checkBoxPanel.Size = New System.Drawing.Size(800, 32)
    Me._checkBoxPanel.TabIndex = 3
    '
    '_averageBlanksCheckBox
    '
    Me._averageBlanksCheckBox.Dock = System.Windows.Forms.DockStyle.Left
    Me._averageBlanksCheckBox.Location = New System.Drawing.Point(298, 0)
    Me._averageBlanksCheckBox.Name = "_averageBlanksCheckBox"
    Me._averageBlanksCheckBox.Size = New System.Drawing.Size(160, 30)
    Me._averageBlanksCheckBox.TabIndex = 2
    Me._averageBlanksCheckBox.Text = "Show average blank(s)"
    '
    '_blanksCheckBox
    '
    Me._blanksCheckBox.Dock = System.Windows.Forms.DockStyle.Left
    Me._blanksCheckBox.Location = New System.Drawing.Point(178, 0)
    Me._blanksCheckBox.Name = "_blanksCheckBox"
    Me._blanksCheckBox.Size = New System.Drawing.Size(120, 30)
    Me._blanksCheckBox.TabIndex = 1
    Me._blanksCheckBox.Text = "Show blank(s)"
    '
    '_concentrationSeriesCheckBox
    '
    Me._concentrationSeriesCheckBox.Dock = System.Windows.Forms.DockStyle.Left
    Me._concentrationSeriesCheckBox.Location = New System.Drawing.Point(10, 0)
    Me._concentrationSeriesCheckBox.Name = "_concentrationSeriesCheckBox"
    Me._concentrationSeriesCheckBox.Size = New System.Drawing.Size(168, 30)
    Me._concentrationSeriesCheckBox.TabIndex = 0
    Me._concentrationSeriesCheckBox.Text = "Show concentration series"
    '
    'SelectCurvesControl
    '
    Me.Controls.Add(Me._chart)
    Me.Controls.Add(Me._checkBoxPanel)
    Me.Controls.Add(Me._splitter)
    Me.Controls.Add(Me._upperPanel)
    Me.Name = "SelectCurvesControl"
    Me.Size = New System.Drawing.Size(800, 550)
    Me._upperPanel.ResumeLayout(False)
    Me._curvesGb.ResumeLayout(False)
    Me._filterPanel.ResumeLayout(False)
    Me._subsetGb.ResumeLayout(False)
    Me._checkBoxPanel.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
