<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataUserControl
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataUserControl))
        Me._splitContainer = New System.Windows.Forms.SplitContainer()
        Me._filterUserControl = New Solrato.X100.ProjectManagement.FilterUserControl()
        Me._filterTextLabel = New System.Windows.Forms.Label()
        Me._buttonsPanel = New System.Windows.Forms.Panel()
        Me._importButton = New System.Windows.Forms.Button()
        Me._openInEvaluationButton = New System.Windows.Forms.Button()
        Me._openButton = New System.Windows.Forms.Button()
        Me._deleteButton = New System.Windows.Forms.Button()
        Me._dataDeluxListView = New Solrato.X100.SharedModules.DeluxListView()
        Me._dataItemContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._exportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toOtherDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._searchKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._filesImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._splitContainer.Panel1.SuspendLayout()
        Me._splitContainer.Panel2.SuspendLayout()
        Me._splitContainer.SuspendLayout()
        Me._buttonsPanel.SuspendLayout()
        Me._dataItemContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_splitContainer
        '
        Me._splitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me._splitContainer.Location = New System.Drawing.Point(0, 0)
        Me._splitContainer.Name = "_splitContainer"
        '
        '_splitContainer.Panel1
        '
        Me._splitContainer.Panel1.Controls.Add(Me._filterUserControl)
        '
        '_splitContainer.Panel2
        '
        Me._splitContainer.Panel2.Controls.Add(Me._filterTextLabel)
        Me._splitContainer.Panel2.Controls.Add(Me._buttonsPanel)
        Me._splitContainer.Panel2.Controls.Add(Me._dataDeluxListView)
        Me._splitContainer.Panel2.Padding = New System.Windows.Forms.Padding(0, 23, 0, 33)
        Me._splitContainer.Size = New System.Drawing.Size(851, 513)
        Me._splitContainer.SplitterDistance = 248
        Me._splitContainer.TabIndex = 0
        '
        '_filterUserControl
        '
        Me._filterUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._filterUserControl.Location = New System.Drawing.Point(0, 0)
        Me._filterUserControl.Name = "_filterUserControl"
        Me._filterUserControl.Size = New System.Drawing.Size(248, 513)
        Me._filterUserControl.TabIndex = 0
        '
        '_filterTextLabel
        '
        Me._filterTextLabel.AutoSize = True
        Me._filterTextLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._filterTextLabel.Location = New System.Drawing.Point(3, 5)
        Me._filterTextLabel.Name = "_filterTextLabel"
        Me._filterTextLabel.Size = New System.Drawing.Size(184, 13)
        Me._filterTextLabel.TabIndex = 0
        Me._filterTextLabel.Text = "Results [filtered by: Username 'Alex']"
        '
        '_buttonsPanel
        '
        Me._buttonsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._buttonsPanel.Controls.Add(Me._importButton)
        Me._buttonsPanel.Controls.Add(Me._openInEvaluationButton)
        Me._buttonsPanel.Controls.Add(Me._openButton)
        Me._buttonsPanel.Controls.Add(Me._deleteButton)
        Me._buttonsPanel.Location = New System.Drawing.Point(0, 482)
        Me._buttonsPanel.Name = "_buttonsPanel"
        Me._buttonsPanel.Size = New System.Drawing.Size(599, 31)
        Me._buttonsPanel.TabIndex = 2
        '
        '_importButton
        '
        Me._importButton.Location = New System.Drawing.Point(451, 3)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(75, 23)
        Me._importButton.TabIndex = 4
        Me._importButton.Text = "Import"
        Me._importButton.UseVisualStyleBackColor = True
        '
        '_openInEvaluationButton
        '
        Me._openInEvaluationButton.Enabled = False
        Me._openInEvaluationButton.Location = New System.Drawing.Point(107, 3)
        Me._openInEvaluationButton.Name = "_openInEvaluationButton"
        Me._openInEvaluationButton.Size = New System.Drawing.Size(95, 23)
        Me._openInEvaluationButton.TabIndex = 1
        Me._openInEvaluationButton.Text = "&Evaluate"
        Me._openInEvaluationButton.UseVisualStyleBackColor = True
        '
        '_openButton
        '
        Me._openButton.Enabled = False
        Me._openButton.Location = New System.Drawing.Point(6, 3)
        Me._openButton.Name = "_openButton"
        Me._openButton.Size = New System.Drawing.Size(95, 23)
        Me._openButton.TabIndex = 0
        Me._openButton.Text = "&Open"
        Me._openButton.UseVisualStyleBackColor = True
        '
        '_deleteButton
        '
        Me._deleteButton.Enabled = False
        Me._deleteButton.Location = New System.Drawing.Point(208, 3)
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(75, 23)
        Me._deleteButton.TabIndex = 2
        Me._deleteButton.Text = "&Delete..."
        Me._deleteButton.UseVisualStyleBackColor = True
        '
        '_dataDeluxListView
        '
        Me._dataDeluxListView.ContextMenuStrip = Me._dataItemContextMenuStrip
        Me._dataDeluxListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._dataDeluxListView.FullRowSelect = True
        Me._dataDeluxListView.HideSelection = False
        Me._dataDeluxListView.Location = New System.Drawing.Point(0, 23)
        Me._dataDeluxListView.MultiSelect = False
        Me._dataDeluxListView.Name = "_dataDeluxListView"
        Me._dataDeluxListView.Size = New System.Drawing.Size(599, 457)
        Me._dataDeluxListView.SmallImageList = Me._filesImageList
        Me._dataDeluxListView.TabIndex = 1
        Me._dataDeluxListView.UseCompatibleStateImageBehavior = False
        Me._dataDeluxListView.View = System.Windows.Forms.View.Details
        '
        '_dataItemContextMenuStrip
        '
        Me._dataItemContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._exportToolStripMenuItem, Me._searchKeyToolStripMenuItem})
        Me._dataItemContextMenuStrip.Name = "_dataItemContextMenuStrip"
        Me._dataItemContextMenuStrip.Size = New System.Drawing.Size(157, 48)
        '
        '_exportToolStripMenuItem
        '
        Me._exportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._toOtherDatabaseToolStripMenuItem, Me._toFileToolStripMenuItem})
        Me._exportToolStripMenuItem.Name = "_exportToolStripMenuItem"
        Me._exportToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me._exportToolStripMenuItem.Text = "Export"
        '
        '_toOtherDatabaseToolStripMenuItem
        '
        Me._toOtherDatabaseToolStripMenuItem.Name = "_toOtherDatabaseToolStripMenuItem"
        Me._toOtherDatabaseToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me._toOtherDatabaseToolStripMenuItem.Text = "To other database..."
        '
        '_toFileToolStripMenuItem
        '
        Me._toFileToolStripMenuItem.Name = "_toFileToolStripMenuItem"
        Me._toFileToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me._toFileToolStripMenuItem.Text = "To file..."
        '
        '_searchKeyToolStripMenuItem
        '
        Me._searchKeyToolStripMenuItem.Name = "_searchKeyToolStripMenuItem"
        Me._searchKeyToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me._searchKeyToolStripMenuItem.Text = "Search Keys..."
        '
        '_filesImageList
        '
        Me._filesImageList.ImageStream = CType(resources.GetObject("_filesImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._filesImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._filesImageList.Images.SetKeyName(0, "bme.ico")
        Me._filesImageList.Images.SetKeyName(1, "blw.ico")
        Me._filesImageList.Images.SetKeyName(2, "blr.ico")
        Me._filesImageList.Images.SetKeyName(3, "Workflow.ico")
        '
        'DataUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._splitContainer)
        Me.Name = "DataUserControl"
        Me.Size = New System.Drawing.Size(851, 513)
        Me._splitContainer.Panel1.ResumeLayout(False)
        Me._splitContainer.Panel2.ResumeLayout(False)
        Me._splitContainer.Panel2.PerformLayout()
        Me._splitContainer.ResumeLayout(False)
        Me._buttonsPanel.ResumeLayout(False)
        Me._dataItemContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _openButton As System.Windows.Forms.Button
    Private WithEvents _deleteButton As System.Windows.Forms.Button
    Private WithEvents _dataDeluxListView As SharedModules.DeluxListView
    Private WithEvents _openInEvaluationButton As System.Windows.Forms.Button
    Private WithEvents _splitContainer As System.Windows.Forms.SplitContainer
    Private WithEvents _filterUserControl As ProjectManagement.FilterUserControl
    Private WithEvents _filterTextLabel As System.Windows.Forms.Label
    Private WithEvents _buttonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _filesImageList As System.Windows.Forms.ImageList
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Private WithEvents _dataItemContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Private WithEvents _exportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _toOtherDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _toFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _searchKeyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
