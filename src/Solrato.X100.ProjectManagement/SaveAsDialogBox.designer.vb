<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveAsDialogBox
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SaveAsDialogBox))
        Me._helpButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._saveButton = New System.Windows.Forms.Button()
        Me._saveInLabel = New System.Windows.Forms.Label()
        Me._nameLabel = New System.Windows.Forms.Label()
        Me._newFolderButton = New System.Windows.Forms.Button()
        Me._selectedGroupLabel = New System.Windows.Forms.Label()
        Me._quickFilterTreeView = New System.Windows.Forms.TreeView()
        Me._filterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._filesImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._dataDeluxListView = New Solrato.X100.SharedModules.DeluxListView()
        Me._nameTextBox = New System.Windows.Forms.TextBox()
        Me._selectedGroupImageTextBox = New Solrato.X100.ProjectManagement.ImageTextBox()
        Me.SuspendLayout()
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 331)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 2
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(555, 331)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 4
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_saveButton
        '
        Me._saveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._saveButton.Location = New System.Drawing.Point(474, 331)
        Me._saveButton.Name = "_saveButton"
        Me._saveButton.Size = New System.Drawing.Size(75, 23)
        Me._saveButton.TabIndex = 3
        Me._saveButton.Text = "&Save"
        Me._saveButton.UseVisualStyleBackColor = True
        '
        '_saveInLabel
        '
        Me._saveInLabel.AutoSize = True
        Me._saveInLabel.Location = New System.Drawing.Point(9, 14)
        Me._saveInLabel.Name = "_saveInLabel"
        Me._saveInLabel.Size = New System.Drawing.Size(75, 13)
        Me._saveInLabel.TabIndex = 5
        Me._saveInLabel.Text = "Save in folder:"
        '
        '_nameLabel
        '
        Me._nameLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._nameLabel.AutoSize = True
        Me._nameLabel.Location = New System.Drawing.Point(206, 308)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(38, 13)
        Me._nameLabel.TabIndex = 0
        Me._nameLabel.Text = "&Name:"
        '
        '_newFolderButton
        '
        Me._newFolderButton.FlatAppearance.BorderSize = 0
        Me._newFolderButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._newFolderButton.Image = CType(resources.GetObject("_newFolderButton.Image"), System.Drawing.Image)
        Me._newFolderButton.Location = New System.Drawing.Point(604, 7)
        Me._newFolderButton.Name = "_newFolderButton"
        Me._newFolderButton.Size = New System.Drawing.Size(24, 23)
        Me._newFolderButton.TabIndex = 8
        Me._newFolderButton.UseVisualStyleBackColor = True
        '
        '_selectedGroupLabel
        '
        Me._selectedGroupLabel.AutoSize = True
        Me._selectedGroupLabel.Location = New System.Drawing.Point(203, 14)
        Me._selectedGroupLabel.Name = "_selectedGroupLabel"
        Me._selectedGroupLabel.Size = New System.Drawing.Size(39, 13)
        Me._selectedGroupLabel.TabIndex = 6
        Me._selectedGroupLabel.Text = "Folder:"
        '
        '_quickFilterTreeView
        '
        Me._quickFilterTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._quickFilterTreeView.HideSelection = False
        Me._quickFilterTreeView.ImageIndex = 0
        Me._quickFilterTreeView.ImageList = Me._filterImageList
        Me._quickFilterTreeView.Location = New System.Drawing.Point(12, 39)
        Me._quickFilterTreeView.Name = "_quickFilterTreeView"
        Me._quickFilterTreeView.SelectedImageIndex = 0
        Me._quickFilterTreeView.Size = New System.Drawing.Size(188, 286)
        Me._quickFilterTreeView.TabIndex = 9
        '
        '_filterImageList
        '
        Me._filterImageList.ImageStream = CType(resources.GetObject("_filterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._filterImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._filterImageList.Images.SetKeyName(0, "analyte")
        Me._filterImageList.Images.SetKeyName(1, "chip")
        Me._filterImageList.Images.SetKeyName(2, "ligand")
        Me._filterImageList.Images.SetKeyName(3, "user.ico")
        Me._filterImageList.Images.SetKeyName(4, "users.ico")
        Me._filterImageList.Images.SetKeyName(5, "group.ico")
        '
        '_filesImageList
        '
        Me._filesImageList.ImageStream = CType(resources.GetObject("_filesImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._filesImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._filesImageList.Images.SetKeyName(0, "Workflow.ico")
        Me._filesImageList.Images.SetKeyName(1, "blr.ico")
        Me._filesImageList.Images.SetKeyName(2, "blw.ico")
        Me._filesImageList.Images.SetKeyName(3, "bme.ico")
        '
        '_dataDeluxListView
        '
        Me._dataDeluxListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._dataDeluxListView.HideSelection = False
        Me._dataDeluxListView.Location = New System.Drawing.Point(206, 39)
        Me._dataDeluxListView.Name = "_dataDeluxListView"
        Me._dataDeluxListView.Size = New System.Drawing.Size(424, 260)
        Me._dataDeluxListView.SmallImageList = Me._filesImageList
        Me._dataDeluxListView.TabIndex = 10
        Me._dataDeluxListView.UseCompatibleStateImageBehavior = False
        Me._dataDeluxListView.View = System.Windows.Forms.View.Details
        '
        '_nameTextBox
        '
        Me._nameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._nameTextBox.Location = New System.Drawing.Point(262, 305)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(368, 20)
        Me._nameTextBox.TabIndex = 1
        '
        '_selectedGroupImageTextBox
        '
        Me._selectedGroupImageTextBox.ControlReadOnly = False
        Me._selectedGroupImageTextBox.Image = CType(resources.GetObject("_selectedGroupImageTextBox.Image"), System.Drawing.Image)
        Me._selectedGroupImageTextBox.Location = New System.Drawing.Point(262, 10)
        Me._selectedGroupImageTextBox.Name = "_selectedGroupImageTextBox"
        Me._selectedGroupImageTextBox.Size = New System.Drawing.Size(338, 20)
        Me._selectedGroupImageTextBox.TabIndex = 7
        '
        'SaveAsDialogBox
        '
        Me.AcceptButton = Me._saveButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(642, 366)
        Me.Controls.Add(Me._nameTextBox)
        Me.Controls.Add(Me._selectedGroupImageTextBox)
        Me.Controls.Add(Me._quickFilterTreeView)
        Me.Controls.Add(Me._selectedGroupLabel)
        Me.Controls.Add(Me._newFolderButton)
        Me.Controls.Add(Me._nameLabel)
        Me.Controls.Add(Me._dataDeluxListView)
        Me.Controls.Add(Me._saveInLabel)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._saveButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(530, 400)
        Me.Name = "SaveAsDialogBox"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save As"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _saveButton As System.Windows.Forms.Button
    Private WithEvents _saveInLabel As System.Windows.Forms.Label
    Private WithEvents _nameLabel As System.Windows.Forms.Label
    Private WithEvents _dataDeluxListView As Solrato.X100.SharedModules.DeluxListView
    Private WithEvents _selectedGroupLabel As System.Windows.Forms.Label
    Private WithEvents _filterImageList As System.Windows.Forms.ImageList
    Private WithEvents _newFolderButton As System.Windows.Forms.Button
    Private WithEvents _quickFilterTreeView As System.Windows.Forms.TreeView
    Private WithEvents _filesImageList As System.Windows.Forms.ImageList
    Private WithEvents _selectedGroupImageTextBox As Solrato.X100.ProjectManagement.ImageTextBox
    Private WithEvents _nameTextBox As System.Windows.Forms.TextBox
End Class
