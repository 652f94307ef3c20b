Partial Friend Class ImportExportDialog
    Inherits Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents _modelsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents _importExportGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _addButton As System.Windows.Forms.Button
    Friend WithEvents _removeButton As System.Windows.Forms.Button
    Friend WithEvents _clearButton As System.Windows.Forms.Button
    Friend WithEvents _importExportButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _availableGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _selectedGrid As Syncfusion.Windows.Forms.Grid.GridControl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._modelsGroupBox = New System.Windows.Forms.GroupBox
        Me._availableGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me._importExportGroupBox = New System.Windows.Forms.GroupBox
        Me._selectedGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me.Panel4 = New System.Windows.Forms.Panel
        Me._clearButton = New System.Windows.Forms.Button
        Me._removeButton = New System.Windows.Forms.Button
        Me._addButton = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._importExportButton = New System.Windows.Forms.Button
        Me._modelsGroupBox.SuspendLayout()
        CType(Me._availableGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me._importExportGroupBox.SuspendLayout()
        CType(Me._selectedGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_modelsGroupBox
        '
        Me._modelsGroupBox.Controls.Add(Me._availableGrid)
        Me._modelsGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._modelsGroupBox.Location = New System.Drawing.Point(3, 3)
        Me._modelsGroupBox.Name = "_modelsGroupBox"
        Me._modelsGroupBox.Size = New System.Drawing.Size(240, 407)
        Me._modelsGroupBox.TabIndex = 0
        Me._modelsGroupBox.TabStop = False
        Me._modelsGroupBox.Text = "&Models"
        '
        '_availableGrid
        '
        Me._availableGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._availableGrid.Location = New System.Drawing.Point(3, 16)
        Me._availableGrid.Name = "_availableGrid"
        Me._availableGrid.Size = New System.Drawing.Size(234, 388)
        Me._availableGrid.SmartSizeBox = False
        Me._availableGrid.TabIndex = 0
        Me._availableGrid.Text = "GridControl1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(243, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(354, 407)
        Me.Panel1.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me._importExportGroupBox)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 104)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(354, 303)
        Me.Panel3.TabIndex = 1
        '
        '_importExportGroupBox
        '
        Me._importExportGroupBox.Controls.Add(Me._selectedGrid)
        Me._importExportGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._importExportGroupBox.Location = New System.Drawing.Point(90, 0)
        Me._importExportGroupBox.Name = "_importExportGroupBox"
        Me._importExportGroupBox.Size = New System.Drawing.Size(264, 303)
        Me._importExportGroupBox.TabIndex = 1
        Me._importExportGroupBox.TabStop = False
        Me._importExportGroupBox.Text = "_importExportGroupBox"
        '
        '_selectedGrid
        '
        Me._selectedGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._selectedGrid.Location = New System.Drawing.Point(3, 16)
        Me._selectedGrid.Name = "_selectedGrid"
        Me._selectedGrid.Size = New System.Drawing.Size(258, 284)
        Me._selectedGrid.SmartSizeBox = False
        Me._selectedGrid.TabIndex = 0
        Me._selectedGrid.Text = "_importExportGrid"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me._clearButton)
        Me.Panel4.Controls.Add(Me._removeButton)
        Me.Panel4.Controls.Add(Me._addButton)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(90, 303)
        Me.Panel4.TabIndex = 0
        '
        '_clearButton
        '
        Me._clearButton.Location = New System.Drawing.Point(5, 80)
        Me._clearButton.Name = "_clearButton"
        Me._clearButton.Size = New System.Drawing.Size(80, 25)
        Me._clearButton.TabIndex = 2
        Me._clearButton.Text = "&Clear"
        '
        '_removeButton
        '
        Me._removeButton.Location = New System.Drawing.Point(5, 48)
        Me._removeButton.Name = "_removeButton"
        Me._removeButton.Size = New System.Drawing.Size(80, 25)
        Me._removeButton.TabIndex = 1
        Me._removeButton.Text = "&Remove"
        '
        '_addButton
        '
        Me._addButton.Location = New System.Drawing.Point(5, 16)
        Me._addButton.Name = "_addButton"
        Me._addButton.Size = New System.Drawing.Size(80, 25)
        Me._addButton.TabIndex = 0
        Me._addButton.Text = "&Add =>"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._helpButton)
        Me.Panel2.Controls.Add(Me._cancelButton)
        Me.Panel2.Controls.Add(Me._importExportButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(354, 104)
        Me.Panel2.TabIndex = 0
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(266, 72)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 25)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "Help"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(266, 40)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_importExportButton
        '
        Me._importExportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._importExportButton.Location = New System.Drawing.Point(266, 8)
        Me._importExportButton.Name = "_importExportButton"
        Me._importExportButton.Size = New System.Drawing.Size(80, 25)
        Me._importExportButton.TabIndex = 1
        Me._importExportButton.Text = "_importExportButton"
        '
        'ImportExportDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(600, 413)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me._modelsGroupBox)
        Me.DockPadding.All = 3
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportExportDialog"
        Me.ShowInTaskbar = False
        Me.Text = "ImportExportDialog"
        Me._modelsGroupBox.ResumeLayout(False)
        CType(Me._availableGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me._importExportGroupBox.ResumeLayout(False)
        CType(Me._selectedGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
