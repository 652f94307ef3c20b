Partial Class SensorgramLightForm

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code"
    Friend WithEvents _reportPointsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _offMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _markerMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _markerAndIdMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _SettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _adjustSensorgramsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _menuStrip As System.Windows.Forms.MenuStrip
    Private WithEvents _chartPanel As System.Windows.Forms.Panel
    Private WithEvents _buttonPanel As System.Windows.Forms.Panel
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _closeButton As System.Windows.Forms.Button
    ' Required by the Windows Form Designer 
    Private components As System.ComponentModel.IContainer
    Private WithEvents _chart As AxBchartLib.AxBchart

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SensorgramLightForm))
        Me._chartPanel = New System.Windows.Forms.Panel
        Me._chart = New AxBchartLib.AxBchart
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._closeButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._reportPointsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._offMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._markerMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._markerAndIdMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._adjustSensorgramsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._menuStrip = New System.Windows.Forms.MenuStrip
        Me._chartPanel.SuspendLayout()
        CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._buttonPanel.SuspendLayout()
        Me._menuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_chartPanel
        '
        Me._chartPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._chartPanel.Controls.Add(Me._chart)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(3, 27)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(786, 514)
        Me._chartPanel.TabIndex = 0
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.OcxState = CType(resources.GetObject("_chart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._chart.Size = New System.Drawing.Size(784, 512)
        Me._chart.TabIndex = 0
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 541)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(786, 29)
        Me._buttonPanel.TabIndex = 1
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(706, 5)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 24)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "Close"
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "Help"
        '
        '_reportPointsMenuItem
        '
        Me._reportPointsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._offMenuItem, Me._markerMenuItem, Me._markerAndIdMenuItem})
        Me._reportPointsMenuItem.Name = "_reportPointsMenuItem"
        Me._reportPointsMenuItem.Size = New System.Drawing.Size(90, 20)
        Me._reportPointsMenuItem.Text = "&Report points"
        '
        '_offMenuItem
        '
        Me._offMenuItem.Name = "_offMenuItem"
        Me._offMenuItem.Size = New System.Drawing.Size(149, 22)
        Me._offMenuItem.Text = "&Off"
        '
        '_markerMenuItem
        '
        Me._markerMenuItem.Name = "_markerMenuItem"
        Me._markerMenuItem.Size = New System.Drawing.Size(149, 22)
        Me._markerMenuItem.Text = "&Marker"
        '
        '_markerAndIdMenuItem
        '
        Me._markerAndIdMenuItem.Name = "_markerAndIdMenuItem"
        Me._markerAndIdMenuItem.Size = New System.Drawing.Size(149, 22)
        Me._markerAndIdMenuItem.Text = "Marker &And Id"
        '
        '_SettingsMenuItem
        '
        Me._SettingsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._adjustSensorgramsMenuItem})
        Me._SettingsMenuItem.Name = "_SettingsMenuItem"
        Me._SettingsMenuItem.Size = New System.Drawing.Size(61, 20)
        Me._SettingsMenuItem.Text = "&Settings"
        '
        '_adjustSensorgramsMenuItem
        '
        Me._adjustSensorgramsMenuItem.Name = "_adjustSensorgramsMenuItem"
        Me._adjustSensorgramsMenuItem.Size = New System.Drawing.Size(188, 22)
        Me._adjustSensorgramsMenuItem.Text = "&Adjust Sensorgrams..."
        '
        '_menuStrip
        '
        Me._menuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._reportPointsMenuItem, Me._SettingsMenuItem})
        Me._menuStrip.Location = New System.Drawing.Point(3, 3)
        Me._menuStrip.Name = "_menuStrip"
        Me._menuStrip.Size = New System.Drawing.Size(786, 24)
        Me._menuStrip.TabIndex = 3
        Me._menuStrip.Text = "MenuStrip"
        '
        'SensorgramLightForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me._chartPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.Controls.Add(Me._menuStrip)
        Me.MainMenuStrip = Me._menuStrip
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SensorgramLightForm"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "SensorgramLightForm"
        Me._chartPanel.ResumeLayout(False)
        CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._buttonPanel.ResumeLayout(False)
        Me._menuStrip.ResumeLayout(False)
        Me._menuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
