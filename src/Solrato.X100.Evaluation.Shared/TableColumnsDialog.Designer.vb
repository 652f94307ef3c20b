Option Explicit On 

Partial Public Class TableColumnsDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_MoveUp As System.Windows.Forms.Button
    Friend WithEvents Button_MoveDown As System.Windows.Forms.Button
    Friend WithEvents Button_Help As System.Windows.Forms.Button
    Friend WithEvents ListView_Columns As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableColumnsDialog))
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_MoveUp = New System.Windows.Forms.Button()
        Me.Button_MoveDown = New System.Windows.Forms.Button()
        Me.Button_Help = New System.Windows.Forms.Button()
        Me.ListView_Columns = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        Me.Button_OK.Location = New System.Drawing.Point(160, 384)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(75, 23)
        Me.Button_OK.TabIndex = 4
        Me.Button_OK.Text = "OK"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Location = New System.Drawing.Point(240, 384)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_Cancel.TabIndex = 5
        Me.Button_Cancel.Text = "Cancel"
        '
        'Button_MoveUp
        '
        Me.Button_MoveUp.Location = New System.Drawing.Point(240, 8)
        Me.Button_MoveUp.Name = "Button_MoveUp"
        Me.Button_MoveUp.Size = New System.Drawing.Size(75, 23)
        Me.Button_MoveUp.TabIndex = 1
        Me.Button_MoveUp.Text = "Move &Up"
        '
        'Button_MoveDown
        '
        Me.Button_MoveDown.Location = New System.Drawing.Point(240, 40)
        Me.Button_MoveDown.Name = "Button_MoveDown"
        Me.Button_MoveDown.Size = New System.Drawing.Size(75, 23)
        Me.Button_MoveDown.TabIndex = 2
        Me.Button_MoveDown.Text = "Move &Down"
        '
        'Button_Help
        '
        Me.Button_Help.Location = New System.Drawing.Point(8, 384)
        Me.Button_Help.Name = "Button_Help"
        Me.Button_Help.Size = New System.Drawing.Size(75, 23)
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
        Me.ListView_Columns.MultiSelect = False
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
        'TableColumnsDialog
        '
        Me.AcceptButton = Me.Button_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(324, 416)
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

End Class
