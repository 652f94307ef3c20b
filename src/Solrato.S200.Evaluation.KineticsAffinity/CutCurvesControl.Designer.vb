Partial Class CutCurvesControl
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

	Friend WithEvents _chart As KinChartControl
	Friend WithEvents _upperPanel As System.Windows.Forms.Panel
	Friend WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
	Friend WithEvents _topPanel As System.Windows.Forms.Panel
	Friend WithEvents _curvesGb As System.Windows.Forms.GroupBox
       Friend WithEvents _grid As WizardGridControl
	Friend WithEvents _subsetGb As System.Windows.Forms.GroupBox
	Friend WithEvents _subsetLb As System.Windows.Forms.ListBox
	Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
	Friend WithEvents _undoBtn As System.Windows.Forms.Button
	Friend WithEvents _removeSelectionBtn As System.Windows.Forms.Button
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Private WithEvents _labelControl As LabelControl

#Region "Windows Form Designer generated code"

       'Required method for Windows Form Designer support - do not modify
       'the contents of this method using the code editor
       <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
           Me._chart = New Solrato.S200.Evaluation.KineticsAffinity.KinChartControl()
           Me._upperPanel = New System.Windows.Forms.Panel
           Me._topPanel = New System.Windows.Forms.Panel
           Me._curvesGb = New System.Windows.Forms.GroupBox
           Me.Panel1 = New System.Windows.Forms.Panel()
           Me._grid = New Solrato.S200.Evaluation.KineticsAffinity.WizardGridControl
           Me._subsetGb = New System.Windows.Forms.GroupBox
           Me._subsetLb = New System.Windows.Forms.ListBox
           Me._buttonPanel = New System.Windows.Forms.Panel
           Me._undoBtn = New System.Windows.Forms.Button
           Me._removeSelectionBtn = New System.Windows.Forms.Button
           Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter()
           Me._labelControl = New Solrato.S200.Evaluation.KineticsAffinity.LabelControl()
           Me._upperPanel.SuspendLayout()
           Me._topPanel.SuspendLayout()
           Me._curvesGb.SuspendLayout()
           Me.Panel1.SuspendLayout()
           Me._subsetGb.SuspendLayout()
           Me._buttonPanel.SuspendLayout()
           Me.SuspendLayout()
           '
           '_chart
           '
           Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
           Me._chart.Location = New System.Drawing.Point(0, 246)
           Me._chart.Name = "_chart"
           Me._chart.Size = New System.Drawing.Size(800, 304)
           Me._chart.TabIndex = 0
           '
           '_upperPanel
           '
           Me._upperPanel.Controls.Add(Me._topPanel)
           Me._upperPanel.Controls.Add(Me._buttonPanel)
           Me._upperPanel.Dock = System.Windows.Forms.DockStyle.Top
           Me._upperPanel.Location = New System.Drawing.Point(0, 0)
           Me._upperPanel.Name = "_upperPanel"
           Me._upperPanel.Size = New System.Drawing.Size(800, 240)
           Me._upperPanel.TabIndex = 1
           '
           '_topPanel
           '
           Me._topPanel.Controls.Add(Me._curvesGb)
           Me._topPanel.Controls.Add(Me._subsetGb)
           Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
           Me._topPanel.Location = New System.Drawing.Point(0, 0)
           Me._topPanel.Name = "_topPanel"
           Me._topPanel.Size = New System.Drawing.Size(800, 210)
           Me._topPanel.TabIndex = 8
           '
           '_curvesGb
           '
           Me._curvesGb.Controls.Add(Me.Panel1)
           Me._curvesGb.Controls.Add(Me._grid)
           Me._curvesGb.Dock = System.Windows.Forms.DockStyle.Fill
           Me._curvesGb.Location = New System.Drawing.Point(80, 0)
           Me._curvesGb.Name = "_curvesGb"
           Me._curvesGb.Size = New System.Drawing.Size(720, 210)
           Me._curvesGb.TabIndex = 3
           Me._curvesGb.TabStop = False
           Me._curvesGb.Text = "Curves"
           '
           'Panel1
           '
           Me.Panel1.Controls.Add(Me._labelControl)
           Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
           Me.Panel1.Location = New System.Drawing.Point(3, 16)
           Me.Panel1.Name = "Panel1"
           Me.Panel1.Size = New System.Drawing.Size(714, 20)
           Me.Panel1.TabIndex = 15
           '
           '_grid
           '
           Me._grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                       Or System.Windows.Forms.AnchorStyles.Left) _
                       Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
           Me._grid.Location = New System.Drawing.Point(3, 38)
           Me._grid.Name = "_grid"
           Me._grid.Size = New System.Drawing.Size(714, 169)
           Me._grid.TabIndex = 6
           '
           '_subsetGb
           '
           Me._subsetGb.Controls.Add(Me._subsetLb)
           Me._subsetGb.Dock = System.Windows.Forms.DockStyle.Left
           Me._subsetGb.Location = New System.Drawing.Point(0, 0)
           Me._subsetGb.Name = "_subsetGb"
           Me._subsetGb.Size = New System.Drawing.Size(80, 210)
           Me._subsetGb.TabIndex = 1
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
           Me._subsetLb.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
           Me._subsetLb.Size = New System.Drawing.Size(74, 191)
           Me._subsetLb.TabIndex = 0
           '
           '_buttonPanel
           '
           Me._buttonPanel.Controls.Add(Me._undoBtn)
           Me._buttonPanel.Controls.Add(Me._removeSelectionBtn)
           Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
           Me._buttonPanel.Location = New System.Drawing.Point(0, 210)
           Me._buttonPanel.Name = "_buttonPanel"
           Me._buttonPanel.Size = New System.Drawing.Size(800, 30)
           Me._buttonPanel.TabIndex = 7
           '
           '_undoBtn
           '
           Me._undoBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
           Me._undoBtn.Location = New System.Drawing.Point(719, 5)
           Me._undoBtn.Name = "_undoBtn"
           Me._undoBtn.Size = New System.Drawing.Size(80, 24)
           Me._undoBtn.TabIndex = 5
           Me._undoBtn.Text = "Undo"
           '
           '_removeSelectionBtn
           '
           Me._removeSelectionBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
           Me._removeSelectionBtn.Location = New System.Drawing.Point(594, 5)
           Me._removeSelectionBtn.Name = "_removeSelectionBtn"
           Me._removeSelectionBtn.Size = New System.Drawing.Size(120, 24)
           Me._removeSelectionBtn.TabIndex = 4
           Me._removeSelectionBtn.Text = "Remove Selection"
           '
           '_splitter
           '
           Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
           Me._splitter.Dock = System.Windows.Forms.DockStyle.Top
           Me._splitter.Location = New System.Drawing.Point(0, 240)
           Me._splitter.Name = "_splitter"
           Me._splitter.Size = New System.Drawing.Size(800, 6)
           Me._splitter.TabIndex = 2
           Me._splitter.TabStop = False
           '
           '_labelControl
           '
           Me._labelControl.Curve = "Fc=X-Y corr"
           Me._labelControl.Ligand = "123456789012345678"
           Me._labelControl.Location = New System.Drawing.Point(0, 3)
           Me._labelControl.Name = "_labelControl"
           Me._labelControl.Sample = "123456789012345678"
           Me._labelControl.Size = New System.Drawing.Size(600, 14)
           Me._labelControl.TabIndex = 0
           Me._labelControl.Temperature = "123"
           '
           'CutCurvesControl
           '
           Me.Controls.Add(Me._chart)
           Me.Controls.Add(Me._splitter)
           Me.Controls.Add(Me._upperPanel)
           Me.Name = "CutCurvesControl"
           Me.Size = New System.Drawing.Size(800, 550)
           Me._upperPanel.ResumeLayout(False)
           Me._topPanel.ResumeLayout(False)
           Me._curvesGb.ResumeLayout(False)
           Me.Panel1.ResumeLayout(False)
           Me._subsetGb.ResumeLayout(False)
           Me._buttonPanel.ResumeLayout(False)
           Me.ResumeLayout(False)

       End Sub

#End Region

   End Class
