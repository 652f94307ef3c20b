Partial Friend Class ModelAdministrationDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _modelsGb As System.Windows.Forms.GroupBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _buttonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _newButton As System.Windows.Forms.Button
    Friend WithEvents _editButton As System.Windows.Forms.Button
    Friend WithEvents _removeButton As System.Windows.Forms.Button
    Friend WithEvents _modelsPanel As System.Windows.Forms.Panel
    Friend WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _descriptionLabel As System.Windows.Forms.Label
    Friend WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Friend WithEvents _descriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents _noSingleCycleTextBox As System.Windows.Forms.TextBox

#Region " InitializeComponent "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._exportButton = New System.Windows.Forms.Button
        Me._importButton = New System.Windows.Forms.Button
        Me._closeButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._modelsGb = New System.Windows.Forms.GroupBox
        Me._modelsPanel = New System.Windows.Forms.Panel
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._descriptionLabel = New System.Windows.Forms.Label
        Me._descriptionPanel = New System.Windows.Forms.Panel
        Me._descriptionTextBox = New System.Windows.Forms.TextBox
        Me._noSingleCycleTextBox = New System.Windows.Forms.TextBox
        Me._buttonsPanel = New System.Windows.Forms.Panel
        Me._removeButton = New System.Windows.Forms.Button
        Me._editButton = New System.Windows.Forms.Button
        Me._newButton = New System.Windows.Forms.Button
        Me._bottomPanel.SuspendLayout()
        Me._modelsGb.SuspendLayout()
        Me._modelsPanel.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._descriptionPanel.SuspendLayout()
        Me._buttonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._exportButton)
        Me._bottomPanel.Controls.Add(Me._importButton)
        Me._bottomPanel.Controls.Add(Me._closeButton)
        Me._bottomPanel.Controls.Add(Me._helpButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(3, 340)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(514, 30)
        Me._bottomPanel.TabIndex = 0
        '
        '_exportButton
        '
        Me._exportButton.Location = New System.Drawing.Point(195, 5)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(80, 25)
        Me._exportButton.TabIndex = 6
        Me._exportButton.Text = "&Export..."
        '
        '_importButton
        '
        Me._importButton.Location = New System.Drawing.Point(110, 5)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(80, 25)
        Me._importButton.TabIndex = 5
        Me._importButton.Text = "&Import..."
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Location = New System.Drawing.Point(434, 5)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 25)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "Close"
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 25)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "Help"
        '
        '_modelsGb
        '
        Me._modelsGb.Controls.Add(Me._modelsPanel)
        Me._modelsGb.Controls.Add(Me._buttonsPanel)
        Me._modelsGb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._modelsGb.Location = New System.Drawing.Point(3, 3)
        Me._modelsGb.Name = "_modelsGb"
        Me._modelsGb.Size = New System.Drawing.Size(514, 337)
        Me._modelsGb.TabIndex = 1
        Me._modelsGb.TabStop = False
        Me._modelsGb.Text = "Current Models"
        '
        '_modelsPanel
        '
        Me._modelsPanel.Controls.Add(Me._grid)
        Me._modelsPanel.Controls.Add(Me._descriptionLabel)
        Me._modelsPanel.Controls.Add(Me._descriptionPanel)
        Me._modelsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._modelsPanel.Location = New System.Drawing.Point(3, 16)
        Me._modelsPanel.Name = "_modelsPanel"
        Me._modelsPanel.Size = New System.Drawing.Size(423, 318)
        Me._modelsPanel.TabIndex = 4
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.Size = New System.Drawing.Size(423, 222)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 1
        Me._grid.Text = "GridControl1"
        '
        '_descriptionLabel
        '
        Me._descriptionLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._descriptionLabel.Location = New System.Drawing.Point(0, 222)
        Me._descriptionLabel.Name = "_descriptionLabel"
        Me._descriptionLabel.Size = New System.Drawing.Size(423, 20)
        Me._descriptionLabel.TabIndex = 4
        Me._descriptionLabel.Text = "Description:"
        Me._descriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_descriptionPanel
        '
        Me._descriptionPanel.AutoSize = True
        Me._descriptionPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._descriptionPanel.Controls.Add(Me._descriptionTextBox)
        Me._descriptionPanel.Controls.Add(Me._noSingleCycleTextBox)
        Me._descriptionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._descriptionPanel.Location = New System.Drawing.Point(0, 242)
        Me._descriptionPanel.Name = "_descriptionPanel"
        Me._descriptionPanel.Size = New System.Drawing.Size(423, 76)
        Me._descriptionPanel.TabIndex = 6
        '
        '_descriptionTextBox
        '
        Me._descriptionTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._descriptionTextBox.Location = New System.Drawing.Point(0, 0)
        Me._descriptionTextBox.Multiline = True
        Me._descriptionTextBox.Name = "_descriptionTextBox"
        Me._descriptionTextBox.ReadOnly = True
        Me._descriptionTextBox.Size = New System.Drawing.Size(421, 48)
        Me._descriptionTextBox.TabIndex = 5
        Me._descriptionTextBox.Text = "_descriptionTextBox"
        '
        '_noSingleCycleTextBox
        '
        Me._noSingleCycleTextBox.BackColor = System.Drawing.SystemColors.Info
        Me._noSingleCycleTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._noSingleCycleTextBox.ForeColor = System.Drawing.SystemColors.InfoText
        Me._noSingleCycleTextBox.Location = New System.Drawing.Point(0, 48)
        Me._noSingleCycleTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me._noSingleCycleTextBox.Multiline = True
        Me._noSingleCycleTextBox.Name = "_noSingleCycleTextBox"
        Me._noSingleCycleTextBox.ReadOnly = True
        Me._noSingleCycleTextBox.Size = New System.Drawing.Size(421, 26)
        Me._noSingleCycleTextBox.TabIndex = 6
        Me._noSingleCycleTextBox.Text = "_noSingleCycleTextBox"
        '
        '_buttonsPanel
        '
        Me._buttonsPanel.Controls.Add(Me._removeButton)
        Me._buttonsPanel.Controls.Add(Me._editButton)
        Me._buttonsPanel.Controls.Add(Me._newButton)
        Me._buttonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._buttonsPanel.Location = New System.Drawing.Point(426, 16)
        Me._buttonsPanel.Name = "_buttonsPanel"
        Me._buttonsPanel.Size = New System.Drawing.Size(85, 318)
        Me._buttonsPanel.TabIndex = 2
        '
        '_removeButton
        '
        Me._removeButton.Location = New System.Drawing.Point(5, 60)
        Me._removeButton.Name = "_removeButton"
        Me._removeButton.Size = New System.Drawing.Size(80, 25)
        Me._removeButton.TabIndex = 2
        Me._removeButton.Text = "&Remove..."
        '
        '_editButton
        '
        Me._editButton.Location = New System.Drawing.Point(5, 30)
        Me._editButton.Name = "_editButton"
        Me._editButton.Size = New System.Drawing.Size(80, 25)
        Me._editButton.TabIndex = 1
        Me._editButton.Text = "&Edit..."
        '
        '_newButton
        '
        Me._newButton.Location = New System.Drawing.Point(5, 0)
        Me._newButton.Name = "_newButton"
        Me._newButton.Size = New System.Drawing.Size(80, 25)
        Me._newButton.TabIndex = 0
        Me._newButton.Text = "&New..."
        '
        'ModelAdministrationDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(520, 373)
        Me.Controls.Add(Me._modelsGb)
        Me.Controls.Add(Me._bottomPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModelAdministrationDialog"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "ModelAdministrationDialog"
        Me._bottomPanel.ResumeLayout(False)
        Me._modelsGb.ResumeLayout(False)
        Me._modelsPanel.ResumeLayout(False)
        Me._modelsPanel.PerformLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._descriptionPanel.ResumeLayout(False)
        Me._descriptionPanel.PerformLayout()
        Me._buttonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
