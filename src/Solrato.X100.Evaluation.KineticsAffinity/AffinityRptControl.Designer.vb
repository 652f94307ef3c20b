Partial Friend Class AffinityRptControl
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private WithEvents _topPanel As System.Windows.Forms.Panel
    Private WithEvents _rptChart As KinChartControl
    Friend WithEvents _splitter As Global.Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _chart As KinChartControl
    Private WithEvents _settingsButton As System.Windows.Forms.Button
    Private WithEvents _settingsLabel As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._topPanel = New System.Windows.Forms.Panel
        Me._settingsLabel = New System.Windows.Forms.Label
        Me._settingsButton = New System.Windows.Forms.Button
        Me._rptChart = New Global.Solrato.X100.Evaluation.KineticsAffinity.KinChartControl
        Me._splitter = New Global.Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._chart = New Global.Solrato.X100.Evaluation.KineticsAffinity.KinChartControl
        Me._topPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._settingsLabel)
        Me._topPanel.Controls.Add(Me._settingsButton)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(800, 36)
        Me._topPanel.TabIndex = 0
        '
        '_settingsLabel
        '
        Me._settingsLabel.Location = New System.Drawing.Point(88, 12)
        Me._settingsLabel.Name = "_settingsLabel"
        Me._settingsLabel.Size = New System.Drawing.Size(680, 16)
        Me._settingsLabel.TabIndex = 1
        Me._settingsLabel.Text = "_settingsLabel"
        '
        '_settingsButton
        '
        Me._settingsButton.Location = New System.Drawing.Point(0, 5)
        Me._settingsButton.Name = "_settingsButton"
        Me._settingsButton.Size = New System.Drawing.Size(80, 25)
        Me._settingsButton.TabIndex = 0
        Me._settingsButton.Text = "Settings"
        '
        '_rptChart
        '
        Me._rptChart.Dock = System.Windows.Forms.DockStyle.Top
        Me._rptChart.Location = New System.Drawing.Point(0, 36)
        Me._rptChart.Name = "_rptChart"
        Me._rptChart.Size = New System.Drawing.Size(800, 160)
        Me._rptChart.TabIndex = 1
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Global.Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Top
        Me._splitter.Location = New System.Drawing.Point(0, 196)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(800, 6)
        Me._splitter.TabIndex = 2
        Me._splitter.TabStop = False
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 202)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(800, 348)
        Me._chart.TabIndex = 3
        '
        'AffinityRptControl
        '
        Me.Controls.Add(Me._chart)
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._rptChart)
        Me.Controls.Add(Me._topPanel)
        Me.Name = "AffinityRptControl"
        Me.Size = New System.Drawing.Size(800, 550)
        Me._topPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
