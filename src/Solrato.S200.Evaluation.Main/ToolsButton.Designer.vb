<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolsButton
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
        Me._customButton = New Solrato.S200.Evaluation.Main.CustomButton()
        Me.SuspendLayout()
        '
        '_customButton
        '
        Me._customButton.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._customButton.Location = New System.Drawing.Point(0, 0)
        Me._customButton.Name = "_customButton"
        Me._customButton.Size = New System.Drawing.Size(Me._WIDTH, Me._HEIGHT)
        Me._customButton.TabIndex = 0
        Me._customButton.Text = "ToolsButton"
        '
        'ToolsButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._customButton)
        Me.Name = "ToolsButton"
        Me.Size = New System.Drawing.Size(Me._WIDTH, Me._HEIGHT)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _customButton As CustomButton
End Class
