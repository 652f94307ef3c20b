Option Strict On
Option Explicit On 

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvaluationRangeForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents _evaluationRangeControl As EvaluationRangeControl
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _parametersButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer .  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EvaluationRangeForm))
        Me._evaluationRangeControl = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.EvaluationRangeControl
        Me._closeButton = New System.Windows.Forms.Button
        Me._parametersButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_evaluationRangeControl
        '
        Me._evaluationRangeControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._evaluationRangeControl.Location = New System.Drawing.Point(3, 2)
        Me._evaluationRangeControl.Name = "_evaluationRangeControl"
        Me._evaluationRangeControl.Size = New System.Drawing.Size(762, 512)
        Me._evaluationRangeControl.TabIndex = 0
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Location = New System.Drawing.Point(690, 520)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 24)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_parametersButton
        '
        Me._parametersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._parametersButton.Location = New System.Drawing.Point(84, 520)
        Me._parametersButton.Name = "_parametersButton"
        Me._parametersButton.Size = New System.Drawing.Size(100, 24)
        Me._parametersButton.TabIndex = 2
        Me._parametersButton.Text = "Parameters..."
        Me._parametersButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(3, 520)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 24)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        'EvaluationRangeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(768, 552)
        Me.ControlBox = False
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._parametersButton)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me._evaluationRangeControl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(776, 560)
        Me.Name = "EvaluationRangeForm"
        Me.ShowInTaskbar = False
        Me.Text = "Advanced settings"
        Me.ResumeLayout(False)

    End Sub

End Class
