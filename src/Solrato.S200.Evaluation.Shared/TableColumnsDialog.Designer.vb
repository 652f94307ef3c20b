Partial Class TableColumnsDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_MoveUp As System.Windows.Forms.Button
    Friend WithEvents Button_MoveDown As System.Windows.Forms.Button
    Friend WithEvents Button_Help As System.Windows.Forms.Button
    Friend WithEvents ListView_Columns As System.Windows.Forms.ListView
    Friend WithEvents Button_ShowSelected As System.Windows.Forms.Button
    Friend WithEvents Button_HideSelected As System.Windows.Forms.Button
    Friend WithEvents Button_ShowAll As System.Windows.Forms.Button
    Friend WithEvents Button_HideAll As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableColumnsDialog))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.Button_MoveUp = New System.Windows.Forms.Button
        Me.Button_MoveDown = New System.Windows.Forms.Button
        Me.Button_Help = New System.Windows.Forms.Button
        Me.ListView_Columns = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.Button_ShowSelected = New System.Windows.Forms.Button
        Me.Button_HideSelected = New System.Windows.Forms.Button
        Me.Button_ShowAll = New System.Windows.Forms.Button
        Me.Button_HideAll = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button_OK
        '
        Me.Button_OK.Location = New System.Drawing.Point(146, 384)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(99, 23)
        Me.Button_OK.TabIndex = 4
        Me.Button_OK.Text = "OK"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Location = New System.Drawing.Point(251, 384)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(99, 23)
        Me.Button_Cancel.TabIndex = 5
        Me.Button_Cancel.Text = "Cancel"
        '
        'Button_MoveUp
        '
        Me.Button_MoveUp.Location = New System.Drawing.Point(251, 11)
        Me.Button_MoveUp.Name = "Button_MoveUp"
        Me.Button_MoveUp.Size = New System.Drawing.Size(99, 23)
        Me.Button_MoveUp.TabIndex = 1
        Me.Button_MoveUp.Text = "Move &Up"
        '
        'Button_MoveDown
        '
        Me.Button_MoveDown.Location = New System.Drawing.Point(251, 40)
        Me.Button_MoveDown.Name = "Button_MoveDown"
        Me.Button_MoveDown.Size = New System.Drawing.Size(99, 23)
        Me.Button_MoveDown.TabIndex = 2
        Me.Button_MoveDown.Text = "Move &Down"
        '
        'Button_Help
        '
        Me.Button_Help.Location = New System.Drawing.Point(8, 384)
        Me.Button_Help.Name = "Button_Help"
        Me.Button_Help.Size = New System.Drawing.Size(99, 23)
        Me.Button_Help.TabIndex = 3
        Me.Button_Help.Text = "&Help"
        '
        'ListView_Columns
        '
        Me.ListView_Columns.CheckBoxes = True
        Me.ListView_Columns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView_Columns.FullRowSelect = True
        Me.ListView_Columns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListView_Columns.HideSelection = False
        Me.ListView_Columns.Location = New System.Drawing.Point(8, 8)
        Me.ListView_Columns.MultiSelect = True
        Me.ListView_Columns.Name = "ListView_Columns"
        Me.ListView_Columns.Size = New System.Drawing.Size(224, 368)
        Me.ListView_Columns.TabIndex = 0
        Me.ListView_Columns.UseCompatibleStateImageBehavior = False
        Me.ListView_Columns.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 220
        '
        'Button_ShowSelected
        '
        Me.Button_ShowSelected.Location = New System.Drawing.Point(251, 109)
        Me.Button_ShowSelected.Name = "buttonShowSelected"
        Me.Button_ShowSelected.Size = New System.Drawing.Size(99, 23)
        Me.Button_ShowSelected.TabIndex = 6
        Me.Button_ShowSelected.Text = "&Show Selected"
        '
        'Button_HideSelected
        '
        Me.Button_HideSelected.Location = New System.Drawing.Point(251, 138)
        Me.Button_HideSelected.Name = "buttonHideSelected"
        Me.Button_HideSelected.Size = New System.Drawing.Size(99, 23)
        Me.Button_HideSelected.TabIndex = 7
        Me.Button_HideSelected.Text = "&Hide Selected"
        '
        'Button_ShowAll
        '
        Me.Button_ShowAll.Location = New System.Drawing.Point(251, 208)
        Me.Button_ShowAll.Name = "buttonShowAll"
        Me.Button_ShowAll.Size = New System.Drawing.Size(99, 23)
        Me.Button_ShowAll.TabIndex = 8
        Me.Button_ShowAll.Text = "Sho&w All"
        '
        'Button_HideAll
        '
        Me.Button_HideAll.Location = New System.Drawing.Point(251, 237)
        Me.Button_HideAll.Name = "buttonHideAll"
        Me.Button_HideAll.Size = New System.Drawing.Size(99, 23)
        Me.Button_HideAll.TabIndex = 9
        Me.Button_HideAll.Text = "Hid&e All"
        '
        'TableColumnsDialog
        '
        Me.AcceptButton = Me.Button_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(362, 416)
        Me.Controls.Add(Me.Button_HideAll)
        Me.Controls.Add(Me.Button_ShowAll)
        Me.Controls.Add(Me.Button_HideSelected)
        Me.Controls.Add(Me.Button_ShowSelected)
        Me.Controls.Add(Me.ListView_Columns)
        Me.Controls.Add(Me.Button_Help)
        Me.Controls.Add(Me.Button_MoveUp)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_MoveDown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TableColumnsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Table Columns"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
