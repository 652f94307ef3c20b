<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThumbnailScaleControl
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._autoRadioButton = New System.Windows.Forms.RadioButton()
        Me._scaleLabel = New System.Windows.Forms.Label()
        Me._individualRadioButton = New System.Windows.Forms.RadioButton()
        Me._manualPanel = New System.Windows.Forms.Panel()
        Me._maxUnitLabel = New System.Windows.Forms.Label()
        Me._minUnitLabel = New System.Windows.Forms.Label()
        Me._maxTextBox = New System.Windows.Forms.TextBox()
        Me._minTextBox = New System.Windows.Forms.TextBox()
        Me._maxLabel = New System.Windows.Forms.Label()
        Me._minLabel = New System.Windows.Forms.Label()
        Me._manualRadioButton = New System.Windows.Forms.RadioButton()
        Me._manualPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_autoRadioButton
        '
        Me._autoRadioButton.AutoSize = True
        Me._autoRadioButton.Location = New System.Drawing.Point(51, 21)
        Me._autoRadioButton.Name = "_autoRadioButton"
        Me._autoRadioButton.Size = New System.Drawing.Size(110, 17)
        Me._autoRadioButton.TabIndex = 2
        Me._autoRadioButton.TabStop = True
        Me._autoRadioButton.Text = "Same for all (&auto)"
        Me._autoRadioButton.UseVisualStyleBackColor = True
        '
        '_scaleLabel
        '
        Me._scaleLabel.AutoSize = True
        Me._scaleLabel.Location = New System.Drawing.Point(0, 0)
        Me._scaleLabel.Name = "_scaleLabel"
        Me._scaleLabel.Size = New System.Drawing.Size(49, 13)
        Me._scaleLabel.TabIndex = 0
        Me._scaleLabel.Text = "{0} scale"
        '
        '_individualRadioButton
        '
        Me._individualRadioButton.AutoSize = True
        Me._individualRadioButton.Location = New System.Drawing.Point(51, -2)
        Me._individualRadioButton.Name = "_individualRadioButton"
        Me._individualRadioButton.Size = New System.Drawing.Size(100, 17)
        Me._individualRadioButton.TabIndex = 1
        Me._individualRadioButton.TabStop = True
        Me._individualRadioButton.Text = "&Individual (auto)"
        Me._individualRadioButton.UseVisualStyleBackColor = True
        '
        '_manualPanel
        '
        Me._manualPanel.Controls.Add(Me._maxUnitLabel)
        Me._manualPanel.Controls.Add(Me._minUnitLabel)
        Me._manualPanel.Controls.Add(Me._maxTextBox)
        Me._manualPanel.Controls.Add(Me._minTextBox)
        Me._manualPanel.Controls.Add(Me._maxLabel)
        Me._manualPanel.Controls.Add(Me._minLabel)
        Me._manualPanel.Location = New System.Drawing.Point(45, 67)
        Me._manualPanel.Name = "_manualPanel"
        Me._manualPanel.Size = New System.Drawing.Size(126, 55)
        Me._manualPanel.TabIndex = 4
        '
        '_maxUnitLabel
        '
        Me._maxUnitLabel.AutoSize = True
        Me._maxUnitLabel.Location = New System.Drawing.Point(97, 32)
        Me._maxUnitLabel.Name = "_maxUnitLabel"
        Me._maxUnitLabel.Size = New System.Drawing.Size(27, 13)
        Me._maxUnitLabel.TabIndex = 5
        Me._maxUnitLabel.Text = "({0})"
        '
        '_minUnitLabel
        '
        Me._minUnitLabel.AutoSize = True
        Me._minUnitLabel.Location = New System.Drawing.Point(97, 6)
        Me._minUnitLabel.Name = "_minUnitLabel"
        Me._minUnitLabel.Size = New System.Drawing.Size(27, 13)
        Me._minUnitLabel.TabIndex = 2
        Me._minUnitLabel.Text = "({0})"
        '
        '_maxTextBox
        '
        Me._maxTextBox.Location = New System.Drawing.Point(33, 29)
        Me._maxTextBox.Name = "_maxTextBox"
        Me._maxTextBox.Size = New System.Drawing.Size(60, 20)
        Me._maxTextBox.TabIndex = 4
        '
        '_minTextBox
        '
        Me._minTextBox.Location = New System.Drawing.Point(33, 3)
        Me._minTextBox.Name = "_minTextBox"
        Me._minTextBox.Size = New System.Drawing.Size(60, 20)
        Me._minTextBox.TabIndex = 1
        '
        '_maxLabel
        '
        Me._maxLabel.AutoSize = True
        Me._maxLabel.Location = New System.Drawing.Point(3, 32)
        Me._maxLabel.Name = "_maxLabel"
        Me._maxLabel.Size = New System.Drawing.Size(27, 13)
        Me._maxLabel.TabIndex = 3
        Me._maxLabel.Text = "Ma&x"
        '
        '_minLabel
        '
        Me._minLabel.AutoSize = True
        Me._minLabel.Location = New System.Drawing.Point(3, 6)
        Me._minLabel.Name = "_minLabel"
        Me._minLabel.Size = New System.Drawing.Size(24, 13)
        Me._minLabel.TabIndex = 0
        Me._minLabel.Text = "Mi&n"
        '
        '_manualRadioButton
        '
        Me._manualRadioButton.AutoSize = True
        Me._manualRadioButton.Location = New System.Drawing.Point(51, 44)
        Me._manualRadioButton.Name = "_manualRadioButton"
        Me._manualRadioButton.Size = New System.Drawing.Size(123, 17)
        Me._manualRadioButton.TabIndex = 3
        Me._manualRadioButton.TabStop = True
        Me._manualRadioButton.Text = "Same for all (&manual)"
        Me._manualRadioButton.UseVisualStyleBackColor = True
        '
        'ThumbnailScaleControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._autoRadioButton)
        Me.Controls.Add(Me._scaleLabel)
        Me.Controls.Add(Me._individualRadioButton)
        Me.Controls.Add(Me._manualPanel)
        Me.Controls.Add(Me._manualRadioButton)
        Me.Name = "ThumbnailScaleControl"
        Me.Size = New System.Drawing.Size(171, 125)
        Me._manualPanel.ResumeLayout(False)
        Me._manualPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _scaleLabel As System.Windows.Forms.Label
    Private WithEvents _individualRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _autoRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _manualRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _minLabel As System.Windows.Forms.Label
    Private WithEvents _minTextBox As System.Windows.Forms.TextBox
    Private WithEvents _maxLabel As System.Windows.Forms.Label
    Private WithEvents _maxTextBox As System.Windows.Forms.TextBox
    Private WithEvents _manualPanel As System.Windows.Forms.Panel
    Private WithEvents _maxUnitLabel As System.Windows.Forms.Label
    Private WithEvents _minUnitLabel As System.Windows.Forms.Label
End Class
