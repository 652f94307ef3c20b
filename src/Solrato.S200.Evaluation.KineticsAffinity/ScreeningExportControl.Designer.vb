Imports Solrato.S200.Evaluation.Shared

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScreeningExportControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me._tableView = New SelectionViewUserControl
        Me.SuspendLayout()
        '
        '_tableView
        '
        Me._tableView.Columns = Nothing
        Me._tableView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tableView.IsKaKd = False
        Me._tableView.KinData = Nothing
        Me._tableView.Location = New System.Drawing.Point(0, 0)
        Me._tableView.Name = "_tableView"
        Me._tableView.Size = New System.Drawing.Size(150, 150)
        Me._tableView.TabIndex = 0
        '
        'ScreeningExportControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._tableView)
        Me.Name = "ScreeningExportControl"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _tableView As SelectionViewUserControl

End Class
