<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ExportDataColumnDialog
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Dim GridBaseStyle1 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
    Dim GridBaseStyle2 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
    Dim GridBaseStyle3 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
    Dim GridBaseStyle4 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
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
    Me._applyToControl = New Solrato.S200.Evaluation.KineticsAffinity.ApplyToControl
    CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me._rightPanel.SuspendLayout()
    Me._leftPanel.SuspendLayout()
    Me._topPanel.SuspendLayout()
    Me._bottomPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    '_cancelButton
    '
    Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me._cancelButton.Location = New System.Drawing.Point(388, 176)
    Me._cancelButton.Name = "_cancelButton"
    Me._cancelButton.Size = New System.Drawing.Size(80, 24)
    Me._cancelButton.TabIndex = 1
    Me._cancelButton.Text = "Cancel"
    Me._cancelButton.UseVisualStyleBackColor = True
    '
    '_okButton
    '
    Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._okButton.Location = New System.Drawing.Point(302, 176)
    Me._okButton.Name = "_okButton"
    Me._okButton.Size = New System.Drawing.Size(80, 24)
    Me._okButton.TabIndex = 0
    Me._okButton.Text = "OK"
    Me._okButton.UseVisualStyleBackColor = True
    '
    '_grid
    '
    GridBaseStyle1.Name = "Header"
    GridBaseStyle1.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
    GridBaseStyle1.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
    GridBaseStyle1.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
    GridBaseStyle1.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
    GridBaseStyle1.StyleInfo.CellType = "Header"
    GridBaseStyle1.StyleInfo.Font.Bold = True
    GridBaseStyle1.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(CType(4, Syncfusion.Drawing.GradientStyle), System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
    GridBaseStyle1.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
    GridBaseStyle2.Name = "Standard"
    GridBaseStyle2.StyleInfo.Font.Facename = "Tahoma"
    GridBaseStyle2.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
    GridBaseStyle3.Name = "Column Header"
    GridBaseStyle3.StyleInfo.BaseStyle = "Header"
    GridBaseStyle3.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
    GridBaseStyle4.Name = "Row Header"
    GridBaseStyle4.StyleInfo.BaseStyle = "Header"
    GridBaseStyle4.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
    GridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(CType(3, Syncfusion.Drawing.GradientStyle), System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
    Me._grid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle1, GridBaseStyle2, GridBaseStyle3, GridBaseStyle4})
    Me._grid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
    Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
    Me._grid.Location = New System.Drawing.Point(0, 0)
    Me._grid.Name = "_grid"
    Me._grid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
    Me._grid.SerializeCellsBehavior = CType(2, Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior)
    Me._grid.Size = New System.Drawing.Size(340, 395)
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
    Me._rightPanel.Size = New System.Drawing.Size(128, 395)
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
    Me._helpButton.Location = New System.Drawing.Point(0, 176)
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
    Me._leftPanel.Size = New System.Drawing.Size(340, 395)
    Me._leftPanel.TabIndex = 2
    '
    '_topPanel
    '
    Me._topPanel.Controls.Add(Me._leftPanel)
    Me._topPanel.Controls.Add(Me._rightPanel)
    Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me._topPanel.Location = New System.Drawing.Point(8, 8)
    Me._topPanel.Name = "_topPanel"
    Me._topPanel.Size = New System.Drawing.Size(468, 395)
    Me._topPanel.TabIndex = 3
    '
    '_bottomPanel
    '
    Me._bottomPanel.Controls.Add(Me._applyToControl)
    Me._bottomPanel.Controls.Add(Me._templateCheckBox)
    Me._bottomPanel.Controls.Add(Me._helpButton)
    Me._bottomPanel.Controls.Add(Me._cancelButton)
    Me._bottomPanel.Controls.Add(Me._okButton)
    Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me._bottomPanel.Location = New System.Drawing.Point(8, 403)
    Me._bottomPanel.Name = "_bottomPanel"
    Me._bottomPanel.Size = New System.Drawing.Size(468, 200)
    Me._bottomPanel.TabIndex = 0
    '
    '_templateCheckBox
    '
    Me._templateCheckBox.AutoSize = True
    Me._templateCheckBox.Location = New System.Drawing.Point(6, 11)
    Me._templateCheckBox.Name = "_templateCheckBox"
    Me._templateCheckBox.Size = New System.Drawing.Size(156, 17)
    Me._templateCheckBox.TabIndex = 2
    Me._templateCheckBox.Text = "S&ave Columns As Template"
    Me._templateCheckBox.UseVisualStyleBackColor = True
    '
    '_applyToControl
    '
    Me._applyToControl.ApplyTo = Solrato.S200.Evaluation.KineticsAffinity.ApplyTo.None
    Me._applyToControl.CustomLabelText = ""
    Me._applyToControl.Location = New System.Drawing.Point(6, 39)
    Me._applyToControl.Name = "_applyToControl"
    Me._applyToControl.Size = New System.Drawing.Size(459, 132)
    Me._applyToControl.TabIndex = 3
    '
    'ExportDataColumnDialog
    '
    Me.AcceptButton = Me._okButton
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me._cancelButton
    Me.ClientSize = New System.Drawing.Size(484, 611)
    Me.Controls.Add(Me._topPanel)
    Me.Controls.Add(Me._bottomPanel)
    Me.MinimumSize = New System.Drawing.Size(300, 500)
    Me.Name = "ExportDataColumnDialog"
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
  Private WithEvents _templateButton As System.Windows.Forms.Button
  Private WithEvents _templateCheckBox As System.Windows.Forms.CheckBox
  Private WithEvents _factoryButton As System.Windows.Forms.Button
  Private WithEvents _applyToControl As ApplyToControl
End Class
