<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterUserControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterUserControl))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("My Data")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Test1")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Test2")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Test3")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Test4")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("My Groups", -2, -2, New System.Windows.Forms.TreeNode() {TreeNode2, TreeNode3, TreeNode4, TreeNode5})
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Jane Doe")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("John Smith")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Alex Sample")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("All Users", -2, -2, New System.Windows.Forms.TreeNode() {TreeNode7, TreeNode8, TreeNode9})
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("All Groups", -2, -2)
        Me._userComboBox = New System.Windows.Forms.ComboBox()
        Me._filterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._ligandComboBox = New System.Windows.Forms.ComboBox()
        Me._analyteComboBox = New System.Windows.Forms.ComboBox()
        Me._chipTypeComboBox = New System.Windows.Forms.ComboBox()
        Me._wizardComboBox = New System.Windows.Forms.ComboBox()
        Me._keywordsCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me._tabControl = New System.Windows.Forms.TabControl()
        Me._quickTabPage = New System.Windows.Forms.TabPage()
        Me._deleteFolderButton = New System.Windows.Forms.Button()
        Me._newFolderButton = New System.Windows.Forms.Button()
        Me._quickFilterTreeView = New System.Windows.Forms.TreeView()
        Me._advancedFilterTabPage = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._captureComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._toDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me._fromDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me._toDateCheckBox = New System.Windows.Forms.CheckBox()
        Me._fromDateCheckBox = New System.Windows.Forms.CheckBox()
        Me._itemNameTextBox = New System.Windows.Forms.TextBox()
        Me._typeOfDataComboBox = New System.Windows.Forms.ComboBox()
        Me._executeFilterButton = New System.Windows.Forms.Button()
        Me._chipNameComboBox = New System.Windows.Forms.ComboBox()
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._tabControl.SuspendLayout()
        Me._quickTabPage.SuspendLayout()
        Me._advancedFilterTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        '_userComboBox
        '
        Me._userComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._userComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._userComboBox.FormattingEnabled = True
        Me._userComboBox.Location = New System.Drawing.Point(112, 110)
        Me._userComboBox.Name = "_userComboBox"
        Me._userComboBox.Size = New System.Drawing.Size(326, 21)
        Me._userComboBox.Sorted = True
        Me._userComboBox.TabIndex = 1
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
        '_ligandComboBox
        '
        Me._ligandComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ligandComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._ligandComboBox.FormattingEnabled = True
        Me._ligandComboBox.Location = New System.Drawing.Point(112, 164)
        Me._ligandComboBox.Name = "_ligandComboBox"
        Me._ligandComboBox.Size = New System.Drawing.Size(326, 21)
        Me._ligandComboBox.Sorted = True
        Me._ligandComboBox.TabIndex = 4
        '
        '_analyteComboBox
        '
        Me._analyteComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._analyteComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._analyteComboBox.FormattingEnabled = True
        Me._analyteComboBox.Location = New System.Drawing.Point(112, 137)
        Me._analyteComboBox.Name = "_analyteComboBox"
        Me._analyteComboBox.Size = New System.Drawing.Size(326, 21)
        Me._analyteComboBox.Sorted = True
        Me._analyteComboBox.TabIndex = 6
        '
        '_chipTypeComboBox
        '
        Me._chipTypeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._chipTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._chipTypeComboBox.FormattingEnabled = True
        Me._chipTypeComboBox.Location = New System.Drawing.Point(112, 218)
        Me._chipTypeComboBox.Name = "_chipTypeComboBox"
        Me._chipTypeComboBox.Size = New System.Drawing.Size(326, 21)
        Me._chipTypeComboBox.Sorted = True
        Me._chipTypeComboBox.TabIndex = 8
        '
        '_wizardComboBox
        '
        Me._wizardComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._wizardComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._wizardComboBox.FormattingEnabled = True
        Me._wizardComboBox.Location = New System.Drawing.Point(112, 272)
        Me._wizardComboBox.Name = "_wizardComboBox"
        Me._wizardComboBox.Size = New System.Drawing.Size(326, 21)
        Me._wizardComboBox.Sorted = True
        Me._wizardComboBox.TabIndex = 10
        '
        '_keywordsCheckedListBox
        '
        Me._keywordsCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._keywordsCheckedListBox.FormattingEnabled = True
        Me._keywordsCheckedListBox.Location = New System.Drawing.Point(112, 302)
        Me._keywordsCheckedListBox.Name = "_keywordsCheckedListBox"
        Me._keywordsCheckedListBox.Size = New System.Drawing.Size(326, 169)
        Me._keywordsCheckedListBox.TabIndex = 13
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me._quickTabPage)
        Me._tabControl.Controls.Add(Me._advancedFilterTabPage)
        Me._tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tabControl.Location = New System.Drawing.Point(0, 0)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(452, 539)
        Me._tabControl.TabIndex = 14
        '
        '_quickTabPage
        '
        Me._quickTabPage.Controls.Add(Me._deleteFolderButton)
        Me._quickTabPage.Controls.Add(Me._newFolderButton)
        Me._quickTabPage.Controls.Add(Me._quickFilterTreeView)
        Me._quickTabPage.Location = New System.Drawing.Point(4, 22)
        Me._quickTabPage.Name = "_quickTabPage"
        Me._quickTabPage.Padding = New System.Windows.Forms.Padding(3, 25, 3, 3)
        Me._quickTabPage.Size = New System.Drawing.Size(444, 513)
        Me._quickTabPage.TabIndex = 0
        Me._quickTabPage.Text = "Quick Filter"
        Me._quickTabPage.UseVisualStyleBackColor = True
        '
        '_deleteFolderButton
        '
        Me._deleteFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._deleteFolderButton.FlatAppearance.BorderSize = 0
        Me._deleteFolderButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._deleteFolderButton.Image = CType(resources.GetObject("_deleteFolderButton.Image"), System.Drawing.Image)
        Me._deleteFolderButton.Location = New System.Drawing.Point(414, 0)
        Me._deleteFolderButton.Name = "_deleteFolderButton"
        Me._deleteFolderButton.Size = New System.Drawing.Size(24, 23)
        Me._deleteFolderButton.TabIndex = 3
        Me._toolTip.SetToolTip(Me._deleteFolderButton, "Delete selected folder")
        Me._deleteFolderButton.UseVisualStyleBackColor = True
        '
        '_newFolderButton
        '
        Me._newFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._newFolderButton.FlatAppearance.BorderSize = 0
        Me._newFolderButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._newFolderButton.Image = CType(resources.GetObject("_newFolderButton.Image"), System.Drawing.Image)
        Me._newFolderButton.Location = New System.Drawing.Point(387, 0)
        Me._newFolderButton.Name = "_newFolderButton"
        Me._newFolderButton.Size = New System.Drawing.Size(24, 23)
        Me._newFolderButton.TabIndex = 2
        Me._toolTip.SetToolTip(Me._newFolderButton, "New folder")
        Me._newFolderButton.UseVisualStyleBackColor = True
        '
        '_quickFilterTreeView
        '
        Me._quickFilterTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._quickFilterTreeView.HideSelection = False
        Me._quickFilterTreeView.ImageIndex = 3
        Me._quickFilterTreeView.ImageList = Me._filterImageList
        Me._quickFilterTreeView.Location = New System.Drawing.Point(3, 25)
        Me._quickFilterTreeView.Name = "_quickFilterTreeView"
        TreeNode1.Name = "Node0"
        TreeNode1.Text = "My Data"
        TreeNode2.Name = "Node4"
        TreeNode2.Text = "Test1"
        TreeNode3.Name = "Node5"
        TreeNode3.Text = "Test2"
        TreeNode4.Name = "Node6"
        TreeNode4.Text = "Test3"
        TreeNode5.Name = "Node7"
        TreeNode5.Text = "Test4"
        TreeNode6.ImageIndex = -2
        TreeNode6.Name = "Node1"
        TreeNode6.SelectedImageIndex = -2
        TreeNode6.Text = "My Groups"
        TreeNode7.Name = "Node9"
        TreeNode7.Text = "Jane Doe"
        TreeNode8.Name = "Node10"
        TreeNode8.Text = "John Smith"
        TreeNode9.Name = "Node11"
        TreeNode9.Text = "Alex Sample"
        TreeNode10.ImageIndex = -2
        TreeNode10.Name = "Node2"
        TreeNode10.SelectedImageIndex = -2
        TreeNode10.Text = "All Users"
        TreeNode11.ImageIndex = -2
        TreeNode11.Name = "Node3"
        TreeNode11.SelectedImageIndex = -2
        TreeNode11.Text = "All Groups"
        Me._quickFilterTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode6, TreeNode10, TreeNode11})
        Me._quickFilterTreeView.SelectedImageIndex = 0
        Me._quickFilterTreeView.Size = New System.Drawing.Size(438, 485)
        Me._quickFilterTreeView.TabIndex = 0
        '
        '_advancedFilterTabPage
        '
        Me._advancedFilterTabPage.Controls.Add(Me.Label10)
        Me._advancedFilterTabPage.Controls.Add(Me.Label9)
        Me._advancedFilterTabPage.Controls.Add(Me.Label8)
        Me._advancedFilterTabPage.Controls.Add(Me.Label7)
        Me._advancedFilterTabPage.Controls.Add(Me.Label6)
        Me._advancedFilterTabPage.Controls.Add(Me.Label5)
        Me._advancedFilterTabPage.Controls.Add(Me.Label4)
        Me._advancedFilterTabPage.Controls.Add(Me.Label3)
        Me._advancedFilterTabPage.Controls.Add(Me.Label2)
        Me._advancedFilterTabPage.Controls.Add(Me._captureComboBox)
        Me._advancedFilterTabPage.Controls.Add(Me.Label1)
        Me._advancedFilterTabPage.Controls.Add(Me._toDateTimePicker)
        Me._advancedFilterTabPage.Controls.Add(Me._fromDateTimePicker)
        Me._advancedFilterTabPage.Controls.Add(Me._toDateCheckBox)
        Me._advancedFilterTabPage.Controls.Add(Me._fromDateCheckBox)
        Me._advancedFilterTabPage.Controls.Add(Me._itemNameTextBox)
        Me._advancedFilterTabPage.Controls.Add(Me._typeOfDataComboBox)
        Me._advancedFilterTabPage.Controls.Add(Me._executeFilterButton)
        Me._advancedFilterTabPage.Controls.Add(Me._chipNameComboBox)
        Me._advancedFilterTabPage.Controls.Add(Me._keywordsCheckedListBox)
        Me._advancedFilterTabPage.Controls.Add(Me._userComboBox)
        Me._advancedFilterTabPage.Controls.Add(Me._wizardComboBox)
        Me._advancedFilterTabPage.Controls.Add(Me._ligandComboBox)
        Me._advancedFilterTabPage.Controls.Add(Me._chipTypeComboBox)
        Me._advancedFilterTabPage.Controls.Add(Me._analyteComboBox)
        Me._advancedFilterTabPage.Location = New System.Drawing.Point(4, 22)
        Me._advancedFilterTabPage.Name = "_advancedFilterTabPage"
        Me._advancedFilterTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._advancedFilterTabPage.Size = New System.Drawing.Size(444, 513)
        Me._advancedFilterTabPage.TabIndex = 1
        Me._advancedFilterTabPage.Text = "Advanced Filter"
        Me._advancedFilterTabPage.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label10.ImageKey = "chip"
        Me.Label10.Location = New System.Drawing.Point(6, 113)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 13)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "User:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label9.ImageKey = "chip"
        Me.Label9.Location = New System.Drawing.Point(6, 140)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Analyte:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label8.ImageKey = "chip"
        Me.Label8.Location = New System.Drawing.Point(6, 167)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 13)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Ligand:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label7.ImageKey = "chip"
        Me.Label7.Location = New System.Drawing.Point(6, 275)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Wizard:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label6.ImageKey = "chip"
        Me.Label6.Location = New System.Drawing.Point(6, 303)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "Search keys:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.ImageKey = "chip"
        Me.Label5.Location = New System.Drawing.Point(6, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Item name:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.ImageKey = "chip"
        Me.Label4.Location = New System.Drawing.Point(6, 248)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Chip name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.ImageKey = "chip"
        Me.Label3.Location = New System.Drawing.Point(6, 221)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Chip type:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 194)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Capturing molecule:"
        '
        '_captureComboBox
        '
        Me._captureComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._captureComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._captureComboBox.FormattingEnabled = True
        Me._captureComboBox.Location = New System.Drawing.Point(112, 191)
        Me._captureComboBox.Name = "_captureComboBox"
        Me._captureComboBox.Size = New System.Drawing.Size(326, 21)
        Me._captureComboBox.Sorted = True
        Me._captureComboBox.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Type of data:"
        '
        '_toDateTimePicker
        '
        Me._toDateTimePicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._toDateTimePicker.CustomFormat = ""
        Me._toDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._toDateTimePicker.Location = New System.Drawing.Point(112, 84)
        Me._toDateTimePicker.Name = "_toDateTimePicker"
        Me._toDateTimePicker.Size = New System.Drawing.Size(326, 20)
        Me._toDateTimePicker.TabIndex = 24
        '
        '_fromDateTimePicker
        '
        Me._fromDateTimePicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._fromDateTimePicker.CustomFormat = ""
        Me._fromDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._fromDateTimePicker.Location = New System.Drawing.Point(112, 58)
        Me._fromDateTimePicker.Name = "_fromDateTimePicker"
        Me._fromDateTimePicker.Size = New System.Drawing.Size(326, 20)
        Me._fromDateTimePicker.TabIndex = 23
        '
        '_toDateCheckBox
        '
        Me._toDateCheckBox.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._toDateCheckBox.ImageKey = "user"
        Me._toDateCheckBox.ImageList = Me._filterImageList
        Me._toDateCheckBox.Location = New System.Drawing.Point(6, 84)
        Me._toDateCheckBox.Name = "_toDateCheckBox"
        Me._toDateCheckBox.Size = New System.Drawing.Size(100, 20)
        Me._toDateCheckBox.TabIndex = 22
        Me._toDateCheckBox.Text = "To date:"
        Me._toDateCheckBox.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._toDateCheckBox.UseVisualStyleBackColor = True
        '
        '_fromDateCheckBox
        '
        Me._fromDateCheckBox.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._fromDateCheckBox.ImageKey = "user"
        Me._fromDateCheckBox.ImageList = Me._filterImageList
        Me._fromDateCheckBox.Location = New System.Drawing.Point(6, 59)
        Me._fromDateCheckBox.Name = "_fromDateCheckBox"
        Me._fromDateCheckBox.Size = New System.Drawing.Size(100, 20)
        Me._fromDateCheckBox.TabIndex = 21
        Me._fromDateCheckBox.Text = "From date:"
        Me._fromDateCheckBox.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._fromDateCheckBox.UseVisualStyleBackColor = True
        '
        '_itemNameTextBox
        '
        Me._itemNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._itemNameTextBox.Location = New System.Drawing.Point(112, 33)
        Me._itemNameTextBox.Name = "_itemNameTextBox"
        Me._itemNameTextBox.Size = New System.Drawing.Size(326, 20)
        Me._itemNameTextBox.TabIndex = 20
        '
        '_typeOfDataComboBox
        '
        Me._typeOfDataComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._typeOfDataComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeOfDataComboBox.FormattingEnabled = True
        Me._typeOfDataComboBox.Location = New System.Drawing.Point(112, 6)
        Me._typeOfDataComboBox.Name = "_typeOfDataComboBox"
        Me._typeOfDataComboBox.Size = New System.Drawing.Size(326, 21)
        Me._typeOfDataComboBox.Sorted = True
        Me._typeOfDataComboBox.TabIndex = 18
        '
        '_executeFilterButton
        '
        Me._executeFilterButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._executeFilterButton.Location = New System.Drawing.Point(254, 484)
        Me._executeFilterButton.Name = "_executeFilterButton"
        Me._executeFilterButton.Size = New System.Drawing.Size(184, 23)
        Me._executeFilterButton.TabIndex = 16
        Me._executeFilterButton.Text = "&Search"
        Me._executeFilterButton.UseVisualStyleBackColor = True
        '
        '_chipNameComboBox
        '
        Me._chipNameComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._chipNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._chipNameComboBox.FormattingEnabled = True
        Me._chipNameComboBox.Location = New System.Drawing.Point(112, 245)
        Me._chipNameComboBox.Name = "_chipNameComboBox"
        Me._chipNameComboBox.Size = New System.Drawing.Size(326, 21)
        Me._chipNameComboBox.Sorted = True
        Me._chipNameComboBox.TabIndex = 15
        '
        'FilterUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._tabControl)
        Me.Name = "FilterUserControl"
        Me.Size = New System.Drawing.Size(452, 539)
        Me._tabControl.ResumeLayout(False)
        Me._quickTabPage.ResumeLayout(False)
        Me._advancedFilterTabPage.ResumeLayout(False)
        Me._advancedFilterTabPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _userComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _ligandComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _analyteComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _chipTypeComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _wizardComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _keywordsCheckedListBox As System.Windows.Forms.CheckedListBox
    Private WithEvents _filterImageList As System.Windows.Forms.ImageList
    Private WithEvents _tabControl As System.Windows.Forms.TabControl
    Private WithEvents _quickTabPage As System.Windows.Forms.TabPage
    Private WithEvents _advancedFilterTabPage As System.Windows.Forms.TabPage
    Private WithEvents _chipNameComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _typeOfDataComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _toDateCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _fromDateCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _toDateTimePicker As System.Windows.Forms.DateTimePicker
    Private WithEvents _fromDateTimePicker As System.Windows.Forms.DateTimePicker
    Private WithEvents _quickFilterTreeView As System.Windows.Forms.TreeView
    Private WithEvents _executeFilterButton As System.Windows.Forms.Button
    Private WithEvents _itemNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents _captureComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _newFolderButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents _deleteFolderButton As System.Windows.Forms.Button
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
End Class
