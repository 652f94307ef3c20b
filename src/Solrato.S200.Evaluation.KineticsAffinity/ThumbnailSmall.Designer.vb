<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThumbnailSmall
    Inherits Solrato.S200.Evaluation.Shared.FlowLayoutSelectionItem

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
        Me._chartPictureBox = New System.Windows.Forms.PictureBox
        CType(Me._chartPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_chartPictureBox
        '
        Me._chartPictureBox.Location = New System.Drawing.Point(3, 3)
        Me._chartPictureBox.Name = "_chartPictureBox"
        Me._chartPictureBox.Size = New System.Drawing.Size(142, 95)
        Me._chartPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._chartPictureBox.TabIndex = 0
        Me._chartPictureBox.TabStop = False
        '
        'ThumbnailSmall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._chartPictureBox)
        Me.Name = "ThumbnailSmall"
        Me.Size = New System.Drawing.Size(148, 101)
        CType(Me._chartPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents _chartPictureBox As System.Windows.Forms.PictureBox

End Class
