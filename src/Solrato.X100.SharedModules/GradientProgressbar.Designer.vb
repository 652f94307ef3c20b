<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GradientProgressbar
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
        Me._backgroundPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        '_backgroundPanel
        '
        Me._backgroundPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._backgroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._backgroundPanel.Location = New System.Drawing.Point(0, 0)
        Me._backgroundPanel.Name = "_backgroundPanel"
        Me._backgroundPanel.Size = New System.Drawing.Size(150, 215)
        Me._backgroundPanel.TabIndex = 0
        '
        'GradientProgressbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._backgroundPanel)
        Me.Name = "GradientProgressbar"
        Me.Size = New System.Drawing.Size(150, 215)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _backgroundPanel As System.Windows.Forms.Panel

End Class
