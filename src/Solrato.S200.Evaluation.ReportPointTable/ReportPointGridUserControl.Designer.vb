Option Strict On
Option Explicit On 


Partial Class ReportPointGridUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _reportPointGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._reportPointGrid = New Syncfusion.Windows.Forms.Grid.GridDataBoundGrid()
        CType(Me._reportPointGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_reportPointGrid
        '
        Me._reportPointGrid.AllowDragSelectedCols = True
        Me._reportPointGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reportPointGrid.Location = New System.Drawing.Point(0, 0)
        Me._reportPointGrid.Name = "_reportPointGrid"
        Me._reportPointGrid.OptimizeInsertRemoveCells = True
        Me._reportPointGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me._reportPointGrid.Size = New System.Drawing.Size(760, 536)
        Me._reportPointGrid.SortBehavior = Syncfusion.Windows.Forms.Grid.GridSortBehavior.DoubleClick
        Me._reportPointGrid.TabIndex = 2
        Me._reportPointGrid.Text = "GridDataBoundGrid"
        Me._reportPointGrid.UseListChangedEvent = True
        '
        'ReportPointGridUserControl
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.AllowDrop = True
        Me.Controls.Add(Me._reportPointGrid)
        Me.Name = "ReportPointGridUserControl"
        Me.Size = New System.Drawing.Size(760, 536)
        CType(Me._reportPointGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
