Partial Public Class ConcentrationAnalysisForm

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents _concentrationAnalysisUserControl1 As ConcentrationAnalysisUserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._concentrationAnalysisUserControl1 = New ConcentrationAnalysisUserControl()
        Me.SuspendLayout()
        '
        '_concentrationAnalysisUserControl1
        '
        Me._concentrationAnalysisUserControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._concentrationAnalysisUserControl1.BackColor = System.Drawing.SystemColors.Control
        Me._concentrationAnalysisUserControl1.Location = New System.Drawing.Point(3, 3)
        Me._concentrationAnalysisUserControl1.Name = "_concentrationAnalysisUserControl1"
        Me._concentrationAnalysisUserControl1.Size = New System.Drawing.Size(786, 567)
        Me._concentrationAnalysisUserControl1.TabIndex = 0
        '
        'ConcentrationAnalysisForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me._concentrationAnalysisUserControl1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConcentrationAnalysisForm"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "ConcentrationAnalysisForm"
        Me.ResumeLayout(False)

    End Sub

End Class
