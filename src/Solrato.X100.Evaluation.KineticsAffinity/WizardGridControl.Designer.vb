Partial Class WizardGridControl
    Inherits System.Windows.Forms.UserControl

#Region " Dispose "
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer
    Private WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.HScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Disabled
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.RowCount = 1
        Me._grid.Size = New System.Drawing.Size(408, 336)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 0
        Me._grid.Text = "GridControl1"
        Me._grid.VScrollBehavior = Syncfusion.Windows.Forms.Grid.GridScrollbarMode.Enabled
        '
        'WizardGridControl
        '
        Me.Controls.Add(Me._grid)
        Me.Name = "WizardGridControl"
        Me.Size = New System.Drawing.Size(408, 336)
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
