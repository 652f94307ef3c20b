Partial Public Class ConcentrationAnalysisResultForm

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ConcentrationAnalysisUserControl1 As ConcentrationAnalysisUserControl


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ConcentrationAnalysisUserControl1 = New ConcentrationAnalysisUserControl()
        Me.SuspendLayout()
        '
        'ConcentrationAnalysisUserControl1
        '
        Me.ConcentrationAnalysisUserControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConcentrationAnalysisUserControl1.BackColor = System.Drawing.SystemColors.Control
        Me.ConcentrationAnalysisUserControl1.DockPadding.All = 3
        Me.ConcentrationAnalysisUserControl1.Location = New System.Drawing.Point(0, 0)
        Me.ConcentrationAnalysisUserControl1.Name = "ConcentrationAnalysisUserControl1"
        Me.ConcentrationAnalysisUserControl1.Size = New System.Drawing.Size(792, 573)
        Me.ConcentrationAnalysisUserControl1.TabIndex = 0
        '
        'ConcentrationAnalysisResultForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.ConcentrationAnalysisUserControl1)
        Me.Name = "ConcentrationAnalysisResultForm"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub

End Class
