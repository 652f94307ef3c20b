<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupRecommendationUserControl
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
        Me._allKitsComboBox = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me._allChipsComboBox = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me._userSelectionRadioButton = New System.Windows.Forms.RadioButton
        Me._recommendationRadioButton = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        '_allKitsComboBox
        '
        Me._allKitsComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._allKitsComboBox.FormattingEnabled = True
        Me._allKitsComboBox.Location = New System.Drawing.Point(100, 76)
        Me._allKitsComboBox.Name = "_allKitsComboBox"
        Me._allKitsComboBox.Size = New System.Drawing.Size(344, 21)
        Me._allKitsComboBox.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Kit:"
        '
        '_allChipsComboBox
        '
        Me._allChipsComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._allChipsComboBox.FormattingEnabled = True
        Me._allChipsComboBox.Location = New System.Drawing.Point(100, 49)
        Me._allChipsComboBox.Name = "_allChipsComboBox"
        Me._allChipsComboBox.Size = New System.Drawing.Size(344, 21)
        Me._allChipsComboBox.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Chip type:"
        '
        '_userSelectionRadioButton
        '
        Me._userSelectionRadioButton.AutoSize = True
        Me._userSelectionRadioButton.Location = New System.Drawing.Point(3, 26)
        Me._userSelectionRadioButton.Name = "_userSelectionRadioButton"
        Me._userSelectionRadioButton.Size = New System.Drawing.Size(109, 17)
        Me._userSelectionRadioButton.TabIndex = 5
        Me._userSelectionRadioButton.TabStop = True
        Me._userSelectionRadioButton.Text = "Other chip and kit"
        Me._userSelectionRadioButton.UseVisualStyleBackColor = True
        '
        '_recommendationRadioButton
        '
        Me._recommendationRadioButton.AutoSize = True
        Me._recommendationRadioButton.Location = New System.Drawing.Point(3, 3)
        Me._recommendationRadioButton.Name = "_recommendationRadioButton"
        Me._recommendationRadioButton.Size = New System.Drawing.Size(186, 17)
        Me._recommendationRadioButton.TabIndex = 0
        Me._recommendationRadioButton.TabStop = True
        Me._recommendationRadioButton.Text = "Recommended: CM5 with GST-kit"
        Me._recommendationRadioButton.UseVisualStyleBackColor = True
        '
        'SetupRecommendationUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._allKitsComboBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._recommendationRadioButton)
        Me.Controls.Add(Me._allChipsComboBox)
        Me.Controls.Add(Me._userSelectionRadioButton)
        Me.Controls.Add(Me.Label2)
        Me.Name = "SetupRecommendationUserControl"
        Me.Size = New System.Drawing.Size(454, 116)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _recommendationRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _allKitsComboBox As System.Windows.Forms.ComboBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents _allChipsComboBox As System.Windows.Forms.ComboBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents _userSelectionRadioButton As System.Windows.Forms.RadioButton

End Class
