<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupQuestionUserControl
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._questionLabel = New System.Windows.Forms.Label
        Me._answersComboBox = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        '_questionLabel
        '
        Me._questionLabel.AutoSize = True
        Me._questionLabel.Location = New System.Drawing.Point(0, 6)
        Me._questionLabel.Name = "_questionLabel"
        Me._questionLabel.Size = New System.Drawing.Size(61, 13)
        Me._questionLabel.TabIndex = 0
        Me._questionLabel.Text = "<Question>"
        '
        '_answersComboBox
        '
        Me._answersComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._answersComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._answersComboBox.FormattingEnabled = True
        Me._answersComboBox.Location = New System.Drawing.Point(150, 3)
        Me._answersComboBox.Name = "_answersComboBox"
        Me._answersComboBox.Size = New System.Drawing.Size(199, 21)
        Me._answersComboBox.TabIndex = 1
        '
        'SetupQuestionUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._answersComboBox)
        Me.Controls.Add(Me._questionLabel)
        Me.Name = "SetupQuestionUserControl"
        Me.Size = New System.Drawing.Size(353, 27)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents _questionLabel As System.Windows.Forms.Label
    Private WithEvents _answersComboBox As System.Windows.Forms.ComboBox

End Class
