<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QCResultControl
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
        Me._label = New System.Windows.Forms.Label
        Me._pictureLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        '_label
        '
        Me._label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._label.Location = New System.Drawing.Point(30, 0)
        Me._label.Name = "_label"
        Me._label.Size = New System.Drawing.Size(623, 32)
        Me._label.TabIndex = 1
        Me._label.Text = "_label"
        Me._label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_pictureLabel
        '
        Me._pictureLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._pictureLabel.Location = New System.Drawing.Point(0, 0)
        Me._pictureLabel.Name = "_pictureLabel"
        Me._pictureLabel.Size = New System.Drawing.Size(30, 32)
        Me._pictureLabel.TabIndex = 2
        '
        'QCResultControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._label)
        Me.Controls.Add(Me._pictureLabel)
        Me.Name = "QCResultControl"
        Me.Size = New System.Drawing.Size(653, 32)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _label As System.Windows.Forms.Label
    Friend WithEvents _pictureLabel As System.Windows.Forms.Label

End Class
