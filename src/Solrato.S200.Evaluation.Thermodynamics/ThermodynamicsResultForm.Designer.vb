Partial Class ThermodynamicsResultForm
    Inherits Solrato.S200.Evaluation.EvaluationManagement.MDIChildBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _resultTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents _thermodynamicsUserControl As ThermodynamicsUserControl
    Friend WithEvents _importEvaluationsUserControl As ImportEvaluationsUserControl
    Friend WithEvents _overViewUserControl As OverViewUserControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._resultTabControl = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me._importEvaluationsUserControl = New ImportEvaluationsUserControl
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me._overViewUserControl = New OverViewUserControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me._thermodynamicsUserControl = New ThermodynamicsUserControl
        Me._resultTabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        '_resultTabControl
        '
        Me._resultTabControl.Controls.Add(Me.TabPage1)
        Me._resultTabControl.Controls.Add(Me.TabPage2)
        Me._resultTabControl.Controls.Add(Me.TabPage3)
        Me._resultTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._resultTabControl.Location = New System.Drawing.Point(0, 0)
        Me._resultTabControl.Name = "_resultTabControl"
        Me._resultTabControl.SelectedIndex = 0
        Me._resultTabControl.Size = New System.Drawing.Size(794, 568)
        Me._resultTabControl.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me._importEvaluationsUserControl)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(786, 542)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Kinetic & Affinity Data"
        '
        '_importEvaluationsUserControl
        '
        Me._importEvaluationsUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._importEvaluationsUserControl.Location = New System.Drawing.Point(0, 0)
        Me._importEvaluationsUserControl.Name = "_importEvaluationsUserControl"
        Me._importEvaluationsUserControl.Size = New System.Drawing.Size(786, 542)
        Me._importEvaluationsUserControl.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me._overViewUserControl)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(786, 542)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Thermodynamic Overview"
        '
        '_overViewUserControl
        '
        Me._overViewUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._overViewUserControl.Location = New System.Drawing.Point(0, 0)
        Me._overViewUserControl.Name = "_overViewUserControl"
        Me._overViewUserControl.Size = New System.Drawing.Size(786, 542)
        Me._overViewUserControl.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me._thermodynamicsUserControl)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(786, 542)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "Thermodynamic Evaluation"
        '
        '_thermodynamicsUserControl
        '
        Me._thermodynamicsUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._thermodynamicsUserControl.Location = New System.Drawing.Point(0, 0)
        Me._thermodynamicsUserControl.Name = "_thermodynamicsUserControl"
        Me._thermodynamicsUserControl.Size = New System.Drawing.Size(786, 542)
        Me._thermodynamicsUserControl.TabIndex = 1
        '
        'ThermodynamicsResultForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(794, 568)
        Me.Controls.Add(Me._resultTabControl)
        Me.Name = "ThermodynamicsResultForm"
        Me.ShowInTaskbar = False
        Me.Text = "ThermodynamicsResultForm"
        Me._resultTabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
