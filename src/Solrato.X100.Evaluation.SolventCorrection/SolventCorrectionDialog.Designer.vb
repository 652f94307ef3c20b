Option Strict On
Option Explicit On 

Partial Class SolventCorrectionDialog
    Inherits Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _mainPanel As System.Windows.Forms.Panel
    Friend WithEvents _chartPanel As System.Windows.Forms.Panel
    Friend WithEvents _chart As AxBchartLib.AxBchart
    Friend WithEvents _leftPanel As System.Windows.Forms.Panel
    Friend WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _zoomLockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _padPanel As System.Windows.Forms.Panel
    Friend WithEvents _belowGridPanel As System.Windows.Forms.Panel
    Friend WithEvents _extrapolationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _extrapolationLabel As System.Windows.Forms.Label
    Friend WithEvents _extrapolateButton As System.Windows.Forms.Button
    Friend WithEvents _reportPointRange As System.Windows.Forms.GroupBox
    Friend WithEvents _reportPointRangeCheckBox As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SolventCorrectionDialog))
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._mainPanel = New System.Windows.Forms.Panel
        Me._chartPanel = New System.Windows.Forms.Panel
        Me._zoomLockCheckBox = New System.Windows.Forms.CheckBox
        Me._chart = New AxBchartLib.AxBchart
        Me._padPanel = New System.Windows.Forms.Panel
        Me._leftPanel = New System.Windows.Forms.Panel
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._belowGridPanel = New System.Windows.Forms.Panel
        Me._reportPointRange = New System.Windows.Forms.GroupBox
        Me._reportPointRangeCheckBox = New System.Windows.Forms.CheckBox
        Me._extrapolationGroupBox = New System.Windows.Forms.GroupBox
        Me._extrapolationLabel = New System.Windows.Forms.Label
        Me._extrapolateButton = New System.Windows.Forms.Button
        Me._buttonPanel.SuspendLayout()
        Me._mainPanel.SuspendLayout()
        Me._chartPanel.SuspendLayout()
        CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._leftPanel.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._belowGridPanel.SuspendLayout()
        Me._reportPointRange.SuspendLayout()
        Me._extrapolationGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._okButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 565)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(810, 29)
        Me._buttonPanel.TabIndex = 0
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(730, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me._okButton.Location = New System.Drawing.Point(645, 5)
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
        Me._helpButton.Text = "Help"
        '
        '_mainPanel
        '
        Me._mainPanel.Controls.Add(Me._chartPanel)
        Me._mainPanel.Controls.Add(Me._padPanel)
        Me._mainPanel.Controls.Add(Me._leftPanel)
        Me._mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPanel.Location = New System.Drawing.Point(3, 3)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Size = New System.Drawing.Size(810, 562)
        Me._mainPanel.TabIndex = 1
        '
        '_chartPanel
        '
        Me._chartPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._chartPanel.Controls.Add(Me._zoomLockCheckBox)
        Me._chartPanel.Controls.Add(Me._chart)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(405, 0)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(405, 562)
        Me._chartPanel.TabIndex = 0
        '
        '_zoomLockCheckBox
        '
        Me._zoomLockCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me._zoomLockCheckBox.BackColor = System.Drawing.Color.White
        Me._zoomLockCheckBox.Location = New System.Drawing.Point(321, 10)
        Me._zoomLockCheckBox.Name = "_zoomLockCheckBox"
        Me._zoomLockCheckBox.Size = New System.Drawing.Size(76, 16)
        Me._zoomLockCheckBox.TabIndex = 1
        Me._zoomLockCheckBox.Text = "Zoom lock"
        Me._zoomLockCheckBox.UseVisualStyleBackColor = False
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.OcxState = CType(resources.GetObject("_chart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._chart.Size = New System.Drawing.Size(403, 560)
        Me._chart.TabIndex = 0
        '
        '_padPanel
        '
        Me._padPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._padPanel.Location = New System.Drawing.Point(400, 0)
        Me._padPanel.Name = "_padPanel"
        Me._padPanel.Size = New System.Drawing.Size(5, 562)
        Me._padPanel.TabIndex = 2
        '
        '_leftPanel
        '
        Me._leftPanel.Controls.Add(Me._grid)
        Me._leftPanel.Controls.Add(Me._belowGridPanel)
        Me._leftPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._leftPanel.Location = New System.Drawing.Point(0, 0)
        Me._leftPanel.Name = "_leftPanel"
        Me._leftPanel.Size = New System.Drawing.Size(400, 562)
        Me._leftPanel.TabIndex = 1
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.Size = New System.Drawing.Size(400, 514)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 0
        Me._grid.Text = "GridControl1"
        '
        '_belowGridPanel
        '
        Me._belowGridPanel.Controls.Add(Me._reportPointRange)
        Me._belowGridPanel.Controls.Add(Me._extrapolationGroupBox)
        Me._belowGridPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._belowGridPanel.Location = New System.Drawing.Point(0, 514)
        Me._belowGridPanel.Name = "_belowGridPanel"
        Me._belowGridPanel.Size = New System.Drawing.Size(400, 48)
        Me._belowGridPanel.TabIndex = 3
        '
        '_reportPointRange
        '
        Me._reportPointRange.Controls.Add(Me._reportPointRangeCheckBox)
        Me._reportPointRange.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reportPointRange.Location = New System.Drawing.Point(184, 0)
        Me._reportPointRange.Name = "_reportPointRange"
        Me._reportPointRange.Size = New System.Drawing.Size(216, 48)
        Me._reportPointRange.TabIndex = 3
        Me._reportPointRange.TabStop = False
        Me._reportPointRange.Text = "Report Point Range"
        '
        '_reportPointRangeCheckBox
        '
        Me._reportPointRangeCheckBox.Location = New System.Drawing.Point(16, 22)
        Me._reportPointRangeCheckBox.Name = "_reportPointRangeCheckBox"
        Me._reportPointRangeCheckBox.Size = New System.Drawing.Size(144, 18)
        Me._reportPointRangeCheckBox.TabIndex = 0
        Me._reportPointRangeCheckBox.Text = "Show report point range"
        '
        '_extrapolationGroupBox
        '
        Me._extrapolationGroupBox.Controls.Add(Me._extrapolationLabel)
        Me._extrapolationGroupBox.Controls.Add(Me._extrapolateButton)
        Me._extrapolationGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._extrapolationGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._extrapolationGroupBox.Name = "_extrapolationGroupBox"
        Me._extrapolationGroupBox.Size = New System.Drawing.Size(184, 48)
        Me._extrapolationGroupBox.TabIndex = 2
        Me._extrapolationGroupBox.TabStop = False
        Me._extrapolationGroupBox.Text = "Extrapolation Range"
        '
        '_extrapolationLabel
        '
        Me._extrapolationLabel.Location = New System.Drawing.Point(8, 20)
        Me._extrapolationLabel.Name = "_extrapolationLabel"
        Me._extrapolationLabel.Size = New System.Drawing.Size(78, 16)
        Me._extrapolationLabel.TabIndex = 1
        Me._extrapolationLabel.Text = "None"
        Me._extrapolationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_extrapolateButton
        '
        Me._extrapolateButton.Location = New System.Drawing.Point(96, 16)
        Me._extrapolateButton.Name = "_extrapolateButton"
        Me._extrapolateButton.Size = New System.Drawing.Size(80, 24)
        Me._extrapolateButton.TabIndex = 0
        Me._extrapolateButton.Text = "&Extrapolate"
        '
        'SolventCorrectionDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(816, 597)
        Me.Controls.Add(Me._mainPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SolventCorrectionDialog"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "SolventCorrectionDialog"
        Me._buttonPanel.ResumeLayout(False)
        Me._mainPanel.ResumeLayout(False)
        Me._chartPanel.ResumeLayout(False)
        CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._leftPanel.ResumeLayout(False)
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._belowGridPanel.ResumeLayout(False)
        Me._reportPointRange.ResumeLayout(False)
        Me._extrapolationGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
