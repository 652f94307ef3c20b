<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnDialog
  Inherits Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me._cancelButton = New System.Windows.Forms.Button
    Me._okButton = New System.Windows.Forms.Button
    Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
    Me._rightPanel = New System.Windows.Forms.Panel
    Me._factoryButton = New System.Windows.Forms.Button
    Me._templateButton = New System.Windows.Forms.Button
    Me._hideAllButton = New System.Windows.Forms.Button
    Me._showAllButton = New System.Windows.Forms.Button
    Me._hideSelectedButton = New System.Windows.Forms.Button
    Me._showSelectedButton = New System.Windows.Forms.Button
    Me._downButton = New System.Windows.Forms.Button
    Me._upButton = New System.Windows.Forms.Button
    Me._helpButton = New System.Windows.Forms.Button
    Me._leftPanel = New System.Windows.Forms.Panel
    Me._topPanel = New System.Windows.Forms.Panel
    Me._bottomPanel = New System.Windows.Forms.Panel
    Me._templateCheckBox = New System.Windows.Forms.CheckBox
    Me._footerPanel = New System.Windows.Forms.Panel
    Me._preferredColumnComboBox = New System.Windows.Forms.ComboBox
    Me._preferredColumnLabel = New System.Windows.Forms.Label
    CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me._rightPanel.SuspendLayout()
    Me._leftPanel.SuspendLayout()
    Me._topPanel.SuspendLayout()
    Me._bottomPanel.SuspendLayout()
    Me._footerPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    '_cancelButton
    '
    Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me._cancelButton.Location = New System.Drawing.Point(388, 73)
    Me._cancelButton.Name = "_cancelButton"
    Me._cancelButton.Size = New System.Drawing.Size(80, 24)
    Me._cancelButton.TabIndex = 2
    Me._cancelButton.Text = "Cancel"
    Me._cancelButton.UseVisualStyleBackColor = True
    '
    '_okButton
    '
    Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._okButton.Location = New System.Drawing.Point(302, 73)
    Me._okButton.Name = "_okButton"
    Me._okButton.Size = New System.Drawing.Size(80, 24)
    Me._okButton.TabIndex = 1
    Me._okButton.Text = "OK"
    Me._okButton.UseVisualStyleBackColor = True
    '
    '_grid
    '
    Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
    Me._grid.Location = New System.Drawing.Point(0, 0)
    Me._grid.Name = "_grid"
    Me._grid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeIntoCode
    Me._grid.Size = New System.Drawing.Size(340, 449)
    Me._grid.SmartSizeBox = False
    Me._grid.TabIndex = 0
    Me._grid.Text = "GridControl1"
    Me._grid.UseRightToLeftCompatibleTextBox = True
    '
    '_rightPanel
    '
    Me._rightPanel.Controls.Add(Me._factoryButton)
    Me._rightPanel.Controls.Add(Me._templateButton)
    Me._rightPanel.Controls.Add(Me._hideAllButton)
    Me._rightPanel.Controls.Add(Me._showAllButton)
    Me._rightPanel.Controls.Add(Me._hideSelectedButton)
    Me._rightPanel.Controls.Add(Me._showSelectedButton)
    Me._rightPanel.Controls.Add(Me._downButton)
    Me._rightPanel.Controls.Add(Me._upButton)
    Me._rightPanel.Dock = System.Windows.Forms.DockStyle.Right
    Me._rightPanel.Location = New System.Drawing.Point(340, 0)
    Me._rightPanel.Name = "_rightPanel"
    Me._rightPanel.Size = New System.Drawing.Size(128, 449)
    Me._rightPanel.TabIndex = 0
    '
    '_factoryButton
    '
    Me._factoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._factoryButton.Location = New System.Drawing.Point(7, 330)
    Me._factoryButton.Name = "_factoryButton"
    Me._factoryButton.Size = New System.Drawing.Size(121, 24)
    Me._factoryButton.TabIndex = 7
    Me._factoryButton.Text = "Use De&fault Settings"
    Me._factoryButton.UseVisualStyleBackColor = True
    '
    '_templateButton
    '
    Me._templateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._templateButton.Location = New System.Drawing.Point(7, 300)
    Me._templateButton.Name = "_templateButton"
    Me._templateButton.Size = New System.Drawing.Size(121, 24)
    Me._templateButton.TabIndex = 6
    Me._templateButton.Text = "Use Column &Template"
    Me._templateButton.UseVisualStyleBackColor = True
    '
    '_hideAllButton
    '
    Me._hideAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._hideAllButton.Location = New System.Drawing.Point(7, 230)
    Me._hideAllButton.Name = "_hideAllButton"
    Me._hideAllButton.Size = New System.Drawing.Size(121, 24)
    Me._hideAllButton.TabIndex = 5
    Me._hideAllButton.Text = "Hid&e All"
    Me._hideAllButton.UseVisualStyleBackColor = True
    '
    '_showAllButton
    '
    Me._showAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._showAllButton.Location = New System.Drawing.Point(7, 200)
    Me._showAllButton.Name = "_showAllButton"
    Me._showAllButton.Size = New System.Drawing.Size(121, 24)
    Me._showAllButton.TabIndex = 4
    Me._showAllButton.Text = "Sho&w All"
    Me._showAllButton.UseVisualStyleBackColor = True
    '
    '_hideSelectedButton
    '
    Me._hideSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._hideSelectedButton.Location = New System.Drawing.Point(7, 130)
    Me._hideSelectedButton.Name = "_hideSelectedButton"
    Me._hideSelectedButton.Size = New System.Drawing.Size(121, 24)
    Me._hideSelectedButton.TabIndex = 3
    Me._hideSelectedButton.Text = "&Hide Selected"
    Me._hideSelectedButton.UseVisualStyleBackColor = True
    '
    '_showSelectedButton
    '
    Me._showSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._showSelectedButton.Location = New System.Drawing.Point(7, 100)
    Me._showSelectedButton.Name = "_showSelectedButton"
    Me._showSelectedButton.Size = New System.Drawing.Size(121, 24)
    Me._showSelectedButton.TabIndex = 2
    Me._showSelectedButton.Text = "&Show Selected"
    Me._showSelectedButton.UseVisualStyleBackColor = True
    '
    '_downButton
    '
    Me._downButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._downButton.Location = New System.Drawing.Point(7, 30)
    Me._downButton.Name = "_downButton"
    Me._downButton.Size = New System.Drawing.Size(121, 24)
    Me._downButton.TabIndex = 1
    Me._downButton.Text = "Move Selected &Down"
    Me._downButton.UseVisualStyleBackColor = True
    '
    '_upButton
    '
    Me._upButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._upButton.Location = New System.Drawing.Point(7, 0)
    Me._upButton.Name = "_upButton"
    Me._upButton.Size = New System.Drawing.Size(121, 24)
    Me._upButton.TabIndex = 0
    Me._upButton.Text = "Move Selected &Up"
    Me._upButton.UseVisualStyleBackColor = True
    '
    '_helpButton
    '
    Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me._helpButton.Location = New System.Drawing.Point(0, 73)
    Me._helpButton.Name = "_helpButton"
    Me._helpButton.Size = New System.Drawing.Size(80, 24)
    Me._helpButton.TabIndex = 4
    Me._helpButton.Text = "&Help"
    Me._helpButton.UseVisualStyleBackColor = True
    '
    '_leftPanel
    '
    Me._leftPanel.Controls.Add(Me._grid)
    Me._leftPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me._leftPanel.Location = New System.Drawing.Point(0, 0)
    Me._leftPanel.Name = "_leftPanel"
    Me._leftPanel.Size = New System.Drawing.Size(340, 449)
    Me._leftPanel.TabIndex = 2
    '
    '_topPanel
    '
    Me._topPanel.Controls.Add(Me._leftPanel)
    Me._topPanel.Controls.Add(Me._rightPanel)
    Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me._topPanel.Location = New System.Drawing.Point(8, 8)
    Me._topPanel.Name = "_topPanel"
    Me._topPanel.Size = New System.Drawing.Size(468, 449)
    Me._topPanel.TabIndex = 3
    '
    '_bottomPanel
    '
    Me._bottomPanel.Controls.Add(Me._templateCheckBox)
    Me._bottomPanel.Controls.Add(Me._footerPanel)
    Me._bottomPanel.Controls.Add(Me._helpButton)
    Me._bottomPanel.Controls.Add(Me._cancelButton)
    Me._bottomPanel.Controls.Add(Me._okButton)
    Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me._bottomPanel.Location = New System.Drawing.Point(8, 457)
    Me._bottomPanel.Name = "_bottomPanel"
    Me._bottomPanel.Size = New System.Drawing.Size(468, 97)
    Me._bottomPanel.TabIndex = 0
    '
    '_templateCheckBox
    '
    Me._templateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me._templateCheckBox.AutoSize = True
    Me._templateCheckBox.Location = New System.Drawing.Point(6, 42)
    Me._templateCheckBox.Name = "_templateCheckBox"
    Me._templateCheckBox.Size = New System.Drawing.Size(156, 17)
    Me._templateCheckBox.TabIndex = 0
    Me._templateCheckBox.Text = "S&ave Columns As Template"
    Me._templateCheckBox.UseVisualStyleBackColor = True
    '
    '_footerPanel
    '
    Me._footerPanel.Controls.Add(Me._preferredColumnComboBox)
    Me._footerPanel.Controls.Add(Me._preferredColumnLabel)
    Me._footerPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me._footerPanel.Location = New System.Drawing.Point(0, 0)
    Me._footerPanel.Name = "_footerPanel"
    Me._footerPanel.Size = New System.Drawing.Size(468, 36)
    Me._footerPanel.TabIndex = 3
    '
    '_preferredColumnComboBox
    '
    Me._preferredColumnComboBox.DisplayMember = "Name"
    Me._preferredColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me._preferredColumnComboBox.FormattingEnabled = True
    Me._preferredColumnComboBox.Location = New System.Drawing.Point(179, 11)
    Me._preferredColumnComboBox.Name = "_preferredColumnComboBox"
    Me._preferredColumnComboBox.Size = New System.Drawing.Size(161, 21)
    Me._preferredColumnComboBox.TabIndex = 1
    '
    '_preferredColumnLabel
    '
    Me._preferredColumnLabel.AutoSize = True
    Me._preferredColumnLabel.Location = New System.Drawing.Point(3, 14)
    Me._preferredColumnLabel.Name = "_preferredColumnLabel"
    Me._preferredColumnLabel.Size = New System.Drawing.Size(143, 13)
    Me._preferredColumnLabel.TabIndex = 0
    Me._preferredColumnLabel.Text = "&Column to use for data labels"
    '
    'ColumnDialog
    '
    Me.AcceptButton = Me._okButton
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me._cancelButton
    Me.ClientSize = New System.Drawing.Size(484, 562)
    Me.Controls.Add(Me._topPanel)
    Me.Controls.Add(Me._bottomPanel)
    Me.MinimumSize = New System.Drawing.Size(300, 500)
    Me.Name = "ColumnDialog"
    Me.Padding = New System.Windows.Forms.Padding(8)
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Table Columns"
    CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
    Me._rightPanel.ResumeLayout(False)
    Me._leftPanel.ResumeLayout(False)
    Me._topPanel.ResumeLayout(False)
    Me._bottomPanel.ResumeLayout(False)
    Me._bottomPanel.PerformLayout()
    Me._footerPanel.ResumeLayout(False)
    Me._footerPanel.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents _cancelButton As System.Windows.Forms.Button
  Private WithEvents _okButton As System.Windows.Forms.Button
  Private WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
  Private WithEvents _rightPanel As System.Windows.Forms.Panel
  Private WithEvents _upButton As System.Windows.Forms.Button
  Private WithEvents _downButton As System.Windows.Forms.Button
  Private WithEvents _showSelectedButton As System.Windows.Forms.Button
  Private WithEvents _hideSelectedButton As System.Windows.Forms.Button
  Private WithEvents _showAllButton As System.Windows.Forms.Button
  Private WithEvents _hideAllButton As System.Windows.Forms.Button
  Private WithEvents _helpButton As System.Windows.Forms.Button
  Private WithEvents _leftPanel As System.Windows.Forms.Panel
  Private WithEvents _topPanel As System.Windows.Forms.Panel
  Private WithEvents _bottomPanel As System.Windows.Forms.Panel
  Private WithEvents _preferredColumnLabel As System.Windows.Forms.Label
  Private WithEvents _footerPanel As System.Windows.Forms.Panel
  Private WithEvents _preferredColumnComboBox As System.Windows.Forms.ComboBox
  Private WithEvents _templateButton As System.Windows.Forms.Button
  Private WithEvents _templateCheckBox As System.Windows.Forms.CheckBox
  Private WithEvents _factoryButton As System.Windows.Forms.Button
End Class
