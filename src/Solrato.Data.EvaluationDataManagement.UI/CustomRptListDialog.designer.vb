<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomRptListDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._customRptGroupBox = New System.Windows.Forms.GroupBox()
        Me._customRptListPanel = New System.Windows.Forms.Panel()
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl()
        Me._addEditDeletePanel = New System.Windows.Forms.Panel()
        Me._deleteButton = New System.Windows.Forms.Button()
        Me._editButton = New System.Windows.Forms.Button()
        Me._addButton = New System.Windows.Forms.Button()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._timer = New System.Windows.Forms.Timer(Me.components)
        Me._customRptGroupBox.SuspendLayout()
        Me._customRptListPanel.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._addEditDeletePanel.SuspendLayout()
        Me._buttonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_customRptGroupBox
        '
        Me._customRptGroupBox.Controls.Add(Me._customRptListPanel)
        Me._customRptGroupBox.Controls.Add(Me._addEditDeletePanel)
        Me._customRptGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._customRptGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._customRptGroupBox.Name = "_customRptGroupBox"
        Me._customRptGroupBox.Size = New System.Drawing.Size(554, 439)
        Me._customRptGroupBox.TabIndex = 0
        Me._customRptGroupBox.TabStop = False
        Me._customRptGroupBox.Text = "Custom Report Points"
        '
        '_customRptListPanel
        '
        Me._customRptListPanel.Controls.Add(Me._grid)
        Me._customRptListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._customRptListPanel.Location = New System.Drawing.Point(3, 16)
        Me._customRptListPanel.Name = "_customRptListPanel"
        Me._customRptListPanel.Size = New System.Drawing.Size(548, 389)
        Me._customRptListPanel.TabIndex = 1
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.SerializeAsRangeStylesIntoCode
        Me._grid.Size = New System.Drawing.Size(548, 389)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 0
        Me._grid.Text = "GridControl1"
        '
        '_addEditDeletePanel
        '
        Me._addEditDeletePanel.Controls.Add(Me._deleteButton)
        Me._addEditDeletePanel.Controls.Add(Me._editButton)
        Me._addEditDeletePanel.Controls.Add(Me._addButton)
        Me._addEditDeletePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._addEditDeletePanel.Location = New System.Drawing.Point(3, 405)
        Me._addEditDeletePanel.Name = "_addEditDeletePanel"
        Me._addEditDeletePanel.Size = New System.Drawing.Size(548, 31)
        Me._addEditDeletePanel.TabIndex = 0
        '
        '_deleteButton
        '
        Me._deleteButton.Location = New System.Drawing.Point(166, 3)
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(75, 23)
        Me._deleteButton.TabIndex = 2
        Me._deleteButton.Text = "&Delete"
        Me._deleteButton.UseVisualStyleBackColor = True
        '
        '_editButton
        '
        Me._editButton.Location = New System.Drawing.Point(85, 3)
        Me._editButton.Name = "_editButton"
        Me._editButton.Size = New System.Drawing.Size(75, 23)
        Me._editButton.TabIndex = 1
        Me._editButton.Text = "&Edit..."
        Me._editButton.UseVisualStyleBackColor = True
        '
        '_addButton
        '
        Me._addButton.Location = New System.Drawing.Point(4, 3)
        Me._addButton.Name = "_addButton"
        Me._addButton.Size = New System.Drawing.Size(75, 23)
        Me._addButton.TabIndex = 0
        Me._addButton.Text = "&Add..."
        Me._addButton.UseVisualStyleBackColor = True
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 439)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(554, 30)
        Me._buttonPanel.TabIndex = 1
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(470, 3)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "&Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(3, 3)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        'CustomRptListDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 469)
        Me.Controls.Add(Me._customRptGroupBox)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomRptListDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Custom"
        Me._customRptGroupBox.ResumeLayout(False)
        Me._customRptListPanel.ResumeLayout(False)
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._addEditDeletePanel.ResumeLayout(False)
        Me._buttonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _customRptGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _customRptListPanel As System.Windows.Forms.Panel
    Friend WithEvents _addEditDeletePanel As System.Windows.Forms.Panel
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _deleteButton As System.Windows.Forms.Button
    Friend WithEvents _editButton As System.Windows.Forms.Button
    Friend WithEvents _addButton As System.Windows.Forms.Button
    Friend WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _timer As System.Windows.Forms.Timer
End Class
