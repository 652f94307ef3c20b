<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterOriginControl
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
        Me._originLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        '_originLabel
        '
        Me._originLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._originLabel.Location = New System.Drawing.Point(0, 0)
        Me._originLabel.Name = "_originLabel"
        Me._originLabel.Size = New System.Drawing.Size(76, 26)
        Me._originLabel.TabIndex = 0
        Me._originLabel.Text = "<origin>"
        Me._originLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ParameterOriginControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me._originLabel)
        Me.Name = "ParameterOriginControl"
        Me.Size = New System.Drawing.Size(76, 26)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _originLabel As System.Windows.Forms.Label

End Class
