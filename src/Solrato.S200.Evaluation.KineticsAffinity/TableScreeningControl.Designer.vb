<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableScreeningControl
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
        Me._backgroundPanel = New System.Windows.Forms.Panel
        Me._tableView = New Solrato.S200.Evaluation.KineticsAffinity.SelectionViewUserControl
        Me._backgroundPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_backgroundPanel
        '
        Me._backgroundPanel.Controls.Add(Me._tableView)
        Me._backgroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._backgroundPanel.Location = New System.Drawing.Point(0, 0)
        Me._backgroundPanel.Name = "_backgroundPanel"
        Me._backgroundPanel.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me._backgroundPanel.Size = New System.Drawing.Size(500, 500)
        Me._backgroundPanel.TabIndex = 2
        '
        '_tableView
        '
        Me._tableView.Columns = Nothing
        Me._tableView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tableView.IsKaKd = False
        Me._tableView.IsKd = False
        Me._tableView.KinData = Nothing
        Me._tableView.Location = New System.Drawing.Point(0, 2)
        Me._tableView.Name = "_tableView"
        Me._tableView.Size = New System.Drawing.Size(500, 498)
        Me._tableView.TabIndex = 1
        '
        'TableScreeningControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._backgroundPanel)
        Me.Name = "TableScreeningControl"
        Me.Size = New System.Drawing.Size(500, 500)
        Me._backgroundPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _tableView As SelectionViewUserControl
    Private WithEvents _backgroundPanel As System.Windows.Forms.Panel
End Class
