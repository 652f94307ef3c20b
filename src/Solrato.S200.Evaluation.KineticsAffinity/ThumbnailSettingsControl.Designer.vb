<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThumbnailSettingsControl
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
        Me._showFitsCheckBox = New System.Windows.Forms.CheckBox
        Me._titleLabel = New System.Windows.Forms.Label
        Me._xLogCheckBox = New System.Windows.Forms.CheckBox
        Me._yScaleControl = New ThumbnailScaleControl
        Me._xScaleControl = New ThumbnailScaleControl
        Me.SuspendLayout()
        '
        '_showFitsCheckBox
        '
        Me._showFitsCheckBox.AutoSize = True
        Me._showFitsCheckBox.Location = New System.Drawing.Point(19, 203)
        Me._showFitsCheckBox.Name = "_showFitsCheckBox"
        Me._showFitsCheckBox.Size = New System.Drawing.Size(267, 17)
        Me._showFitsCheckBox.TabIndex = 3
        Me._showFitsCheckBox.Text = "Show curve &fits in {0} thumbnails if fits are available"
        Me._showFitsCheckBox.UseVisualStyleBackColor = True
        '
        '_titleLabel
        '
        Me._titleLabel.AutoSize = True
        Me._titleLabel.Location = New System.Drawing.Point(16, 17)
        Me._titleLabel.Name = "_titleLabel"
        Me._titleLabel.Size = New System.Drawing.Size(119, 13)
        Me._titleLabel.TabIndex = 0
        Me._titleLabel.Text = "Scale for {0} thumbnails"
        '
        '_xLogCheckBox
        '
        Me._xLogCheckBox.AutoSize = True
        Me._xLogCheckBox.Location = New System.Drawing.Point(19, 223)
        Me._xLogCheckBox.Name = "_xLogCheckBox"
        Me._xLogCheckBox.Size = New System.Drawing.Size(172, 17)
        Me._xLogCheckBox.TabIndex = 4
        Me._xLogCheckBox.Text = "Use &logarithmic scale on X-axis"
        Me._xLogCheckBox.UseVisualStyleBackColor = True
        Me._xLogCheckBox.Visible = False
        '
        '_yScaleControl
        '
        Me._yScaleControl.Location = New System.Drawing.Point(201, 56)
        Me._yScaleControl.Name = "_yScaleControl"
        Me._yScaleControl.Size = New System.Drawing.Size(171, 125)
        Me._yScaleControl.TabIndex = 2
        '
        '_xScaleControl
        '
        Me._xScaleControl.Location = New System.Drawing.Point(16, 56)
        Me._xScaleControl.Name = "_xScaleControl"
        Me._xScaleControl.Size = New System.Drawing.Size(171, 125)
        Me._xScaleControl.TabIndex = 1
        '
        'ThumbnailSettingsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._xLogCheckBox)
        Me.Controls.Add(Me._titleLabel)
        Me.Controls.Add(Me._yScaleControl)
        Me.Controls.Add(Me._xScaleControl)
        Me.Controls.Add(Me._showFitsCheckBox)
        Me.Name = "ThumbnailSettingsControl"
        Me.Size = New System.Drawing.Size(390, 263)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _titleLabel As System.Windows.Forms.Label
    Private WithEvents _showFitsCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _xScaleControl As Solrato.S200.Evaluation.KineticsAffinity.ThumbnailScaleControl
    Private WithEvents _yScaleControl As Solrato.S200.Evaluation.KineticsAffinity.ThumbnailScaleControl
    Private WithEvents _xLogCheckBox As System.Windows.Forms.CheckBox

End Class
