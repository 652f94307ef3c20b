<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParallelFitDialog
    Inherits System.Windows.Forms.Form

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._progressBar = New System.Windows.Forms.ProgressBar()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._backgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me._closingWorker = New System.ComponentModel.BackgroundWorker()
        Me._calculatingLabel = New System.Windows.Forms.Label()
        Me._progressLabel = New System.Windows.Forms.Label()
        Me._helpButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_progressBar
        '
        Me._progressBar.Location = New System.Drawing.Point(6, 40)
        Me._progressBar.Name = "_progressBar"
        Me._progressBar.Size = New System.Drawing.Size(400, 23)
        Me._progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me._progressBar.TabIndex = 3
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(326, 76)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 0
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_calculatingLabel
        '
        Me._calculatingLabel.AutoSize = True
        Me._calculatingLabel.Location = New System.Drawing.Point(6, 14)
        Me._calculatingLabel.Name = "_calculatingLabel"
        Me._calculatingLabel.Size = New System.Drawing.Size(101, 13)
        Me._calculatingLabel.TabIndex = 1
        Me._calculatingLabel.Text = "Calculating results..."
        '
        '_progressLabel
        '
        Me._progressLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._progressLabel.Location = New System.Drawing.Point(159, 14)
        Me._progressLabel.Name = "_progressLabel"
        Me._progressLabel.Size = New System.Drawing.Size(247, 13)
        Me._progressLabel.TabIndex = 2
        Me._progressLabel.Text = "{0} done    {1} remaining"
        Me._progressLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._progressLabel.Visible = False
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(6, 76)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 4
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        'ParallelFitDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(412, 108)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._progressLabel)
        Me.Controls.Add(Me._calculatingLabel)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._progressBar)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParallelFitDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Kinetics / Affinity"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _progressBar As System.Windows.Forms.ProgressBar
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _backgroundWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents _closingWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents _calculatingLabel As System.Windows.Forms.Label
    Private WithEvents _progressLabel As System.Windows.Forms.Label
    Private WithEvents _helpButton As System.Windows.Forms.Button
End Class
