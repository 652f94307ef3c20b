<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class BlankSettings
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    ''' <summary>Clean up any resources being used.</summary>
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._okButtonPanel = New System.Windows.Forms.Panel
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButtonPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._topPanel = New System.Windows.Forms.Panel
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._chart = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.ConcChartControl
        Me._helpButton = New System.Windows.Forms.Button
        Me._buttonPanel.SuspendLayout()
        Me._okButtonPanel.SuspendLayout()
        Me._cancelButtonPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._okButtonPanel)
        Me._buttonPanel.Controls.Add(Me._cancelButtonPanel)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(5, 529)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(782, 32)
        Me._buttonPanel.TabIndex = 0
        '
        '_okButtonPanel
        '
        Me._okButtonPanel.Controls.Add(Me._okButton)
        Me._okButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._okButtonPanel.Location = New System.Drawing.Point(611, 0)
        Me._okButtonPanel.Name = "_okButtonPanel"
        Me._okButtonPanel.Size = New System.Drawing.Size(91, 32)
        Me._okButtonPanel.TabIndex = 1
        '
        '_okButton
        '
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Location = New System.Drawing.Point(5, 6)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 25)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "&OK"
        '
        '_cancelButtonPanel
        '
        Me._cancelButtonPanel.Controls.Add(Me._cancelButton)
        Me._cancelButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._cancelButtonPanel.Location = New System.Drawing.Point(702, 0)
        Me._cancelButtonPanel.Name = "_cancelButtonPanel"
        Me._cancelButtonPanel.Size = New System.Drawing.Size(80, 32)
        Me._cancelButtonPanel.TabIndex = 2
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(0, 7)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 0
        Me._cancelButton.Text = "&Cancel"
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._grid)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(5, 5)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(782, 188)
        Me._topPanel.TabIndex = 2
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.Size = New System.Drawing.Size(782, 188)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 1
        Me._grid.Text = "_grid"
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Top
        Me._splitter.Location = New System.Drawing.Point(5, 193)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(782, 6)
        Me._splitter.TabIndex = 10
        Me._splitter.TabStop = False
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._chart)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bottomPanel.Location = New System.Drawing.Point(5, 199)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(782, 330)
        Me._bottomPanel.TabIndex = 11
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(782, 330)
        Me._chart.TabIndex = 1
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 6)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "&Help"
        '
        'BlankSettings
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._topPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlankSettings"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.Text = "Included blanks"
        Me._buttonPanel.ResumeLayout(False)
        Me._okButtonPanel.ResumeLayout(False)
        Me._cancelButtonPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Private WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _chart As ConcChartControl
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _okButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button

End Class
