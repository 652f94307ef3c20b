Partial Class CutOffListControl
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
        Me._info1Label = New System.Windows.Forms.Label
        Me._info2Label = New System.Windows.Forms.Label
        Me._cutOffControl = New Solrato.S200.Evaluation.Plot.CutOffControl
        Me.SuspendLayout()
        '
        '_info1Label
        '
        Me._info1Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._info1Label.AutoSize = True
        Me._info1Label.Location = New System.Drawing.Point(374, 9)
        Me._info1Label.Name = "_info1Label"
        Me._info1Label.Size = New System.Drawing.Size(252, 13)
        Me._info1Label.TabIndex = 6
        Me._info1Label.Text = "Above cut-off: {0} points of total included {1} ({2} %)"
        '
        '_info2Label
        '
        Me._info2Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._info2Label.AutoSize = True
        Me._info2Label.Location = New System.Drawing.Point(374, 27)
        Me._info2Label.Name = "_info2Label"
        Me._info2Label.Size = New System.Drawing.Size(220, 13)
        Me._info2Label.TabIndex = 7
        Me._info2Label.Text = "Above cut-off without binding behavior markers: {0} points"
        '
        '_cutOffControl
        '
        Me._cutOffControl.Checked = False
        Me._cutOffControl.CurveVisible = True
        Me._cutOffControl.IsReadOnly = False
        Me._cutOffControl.Level = Double.NaN
        Me._cutOffControl.Location = New System.Drawing.Point(12, 12)
        Me._cutOffControl.Name = "_cutOffControl"
        Me._cutOffControl.Size = New System.Drawing.Size(344, 25)
        Me._cutOffControl.TabIndex = 5
        '
        'CutOffListControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(660, 0)
        Me.Controls.Add(Me._info2Label)
        Me.Controls.Add(Me._info1Label)
        Me.Controls.Add(Me._cutOffControl)
        Me.Name = "CutOffListControl"
        Me.Size = New System.Drawing.Size(660, 50)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _cutOffControl As Global.Solrato.S200.Evaluation.Plot.CutOffControl
    Private WithEvents _info1Label As System.Windows.Forms.Label
    Private WithEvents _info2Label As System.Windows.Forms.Label

End Class
