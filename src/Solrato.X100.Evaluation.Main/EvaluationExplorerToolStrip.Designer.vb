<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvaluationExplorerToolStrip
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

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EvaluationExplorerToolStrip))
        Me._evaluationToolStrip = New System.Windows.Forms.ToolStrip()
        Me._evaluationExplorerToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me._panelTimer = New System.Windows.Forms.Timer(Me.components)
        Me._mouseLeaveTimer = New System.Windows.Forms.Timer(Me.components)
        Me._hideButtonTimer = New System.Windows.Forms.Timer(Me.components)
        Me._evaluationToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_evaluationToolStrip
        '
        Me._evaluationToolStrip.AutoSize = False
        Me._evaluationToolStrip.Dock = System.Windows.Forms.DockStyle.Left
        Me._evaluationToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._evaluationExplorerToolStripLabel})
        Me._evaluationToolStrip.Location = New System.Drawing.Point(0, 0)
        Me._evaluationToolStrip.Name = "_evaluationToolStrip"
        Me._evaluationToolStrip.Size = New System.Drawing.Size(20, 495)
        Me._evaluationToolStrip.TabIndex = 1
        Me._evaluationToolStrip.Text = "ToolStrip1"
        Me._evaluationToolStrip.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
        '
        '_evaluationExplorerToolStripLabel
        '
        Me._evaluationExplorerToolStripLabel.Image = CType(resources.GetObject("_evaluationExplorerToolStripLabel.Image"), System.Drawing.Image)
        Me._evaluationExplorerToolStripLabel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me._evaluationExplorerToolStripLabel.Name = "_evaluationExplorerToolStripLabel"
        Me._evaluationExplorerToolStripLabel.Padding = New System.Windows.Forms.Padding(5)
        Me._evaluationExplorerToolStripLabel.Size = New System.Drawing.Size(18, 126)
        Me._evaluationExplorerToolStripLabel.Text = "Evaluation Explorer"
        Me._evaluationExplorerToolStripLabel.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
        Me._evaluationExplorerToolStripLabel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_panelTimer
        '
        Me._panelTimer.Interval = 20
        '
        '_mouseLeaveTimer
        '
        Me._mouseLeaveTimer.Interval = 20
        '
        '_hideButtonTimer
        '
        Me._hideButtonTimer.Interval = 20
        '
        'EvaluationExplorerToolStrip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._evaluationToolStrip)
        Me.Name = "EvaluationExplorerToolStrip"
        Me.Size = New System.Drawing.Size(25, 495)
        Me._evaluationToolStrip.ResumeLayout(False)
        Me._evaluationToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _evaluationToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _panelTimer As System.Windows.Forms.Timer
    Friend WithEvents _mouseLeaveTimer As System.Windows.Forms.Timer
    Friend WithEvents _hideButtonTimer As System.Windows.Forms.Timer
    Friend WithEvents _evaluationExplorerToolStripLabel As System.Windows.Forms.ToolStripLabel

End Class
