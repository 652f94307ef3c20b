Imports Solrato.X100.Evaluation.Shared
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SeriesSelectBox : Inherits System.Windows.Forms.UserControl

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
        Me._sampleSeriesPreviousNext = New Solrato.X100.Evaluation.Shared.ItemPreviousNext
        Me.SuspendLayout()
        '
        '_sampleSeriesPreviousNext
        '
        Me._sampleSeriesPreviousNext.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sampleSeriesPreviousNext.Location = New System.Drawing.Point(0, 0)
        Me._sampleSeriesPreviousNext.Name = "_sampleSeriesPreviousNext"
        Me._sampleSeriesPreviousNext.Size = New System.Drawing.Size(300, 24)
        Me._sampleSeriesPreviousNext.TabIndex = 1
        '
        'SeriesSelectBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._sampleSeriesPreviousNext)
        Me.Name = "SeriesSelectBox"
        Me.Size = New System.Drawing.Size(300, 24)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _sampleSeriesPreviousNext As Solrato.X100.Evaluation.Shared.ItemPreviousNext
End Class
