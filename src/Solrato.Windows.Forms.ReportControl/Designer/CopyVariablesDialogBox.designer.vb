Namespace Designer

Partial Class CopyVariablesDialogBox
    Inherits System.Windows.Forms.Form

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

    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _sectionComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _copyButton As System.Windows.Forms.Button
    Private WithEvents _variablesRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _columnVariablesRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _variablesListBox As System.Windows.Forms.ListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._sectionComboBox = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me._variablesRadioButton = New System.Windows.Forms.RadioButton
        Me._columnVariablesRadioButton = New System.Windows.Forms.RadioButton
        Me._variablesListBox = New System.Windows.Forms.ListBox
        Me._cancelButton = New System.Windows.Forms.Button
        Me._copyButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_sectionComboBox
        '
        Me._sectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._sectionComboBox.Location = New System.Drawing.Point(104, 8)
        Me._sectionComboBox.Name = "_sectionComboBox"
        Me._sectionComboBox.Size = New System.Drawing.Size(232, 21)
        Me._sectionComboBox.Sorted = True
        Me._sectionComboBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&Report Section:"
        '
        '_variablesRadioButton
        '
        Me._variablesRadioButton.Location = New System.Drawing.Point(8, 40)
        Me._variablesRadioButton.Name = "_variablesRadioButton"
        Me._variablesRadioButton.TabIndex = 2
        Me._variablesRadioButton.Text = "Variables"
        '
        '_columnVariablesRadioButton
        '
        Me._columnVariablesRadioButton.Location = New System.Drawing.Point(168, 40)
        Me._columnVariablesRadioButton.Name = "_columnVariablesRadioButton"
        Me._columnVariablesRadioButton.Size = New System.Drawing.Size(144, 24)
        Me._columnVariablesRadioButton.TabIndex = 3
        Me._columnVariablesRadioButton.Text = "Column Variables"
        '
        '_variablesListBox
        '
        Me._variablesListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._variablesListBox.Location = New System.Drawing.Point(8, 72)
        Me._variablesListBox.Name = "_variablesListBox"
        Me._variablesListBox.Size = New System.Drawing.Size(328, 290)
        Me._variablesListBox.Sorted = True
        Me._variablesListBox.TabIndex = 4
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(264, 368)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.TabIndex = 6
        Me._cancelButton.Text = "Cancel"
        '
        '_copyButton
        '
        Me._copyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._copyButton.Location = New System.Drawing.Point(184, 368)
        Me._copyButton.Name = "_copyButton"
        Me._copyButton.TabIndex = 5
        Me._copyButton.Text = "&Copy"
        '
        'CopyVariablesDialogBox
        '
        Me.AcceptButton = Me._copyButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(344, 398)
        Me.Controls.Add(Me._copyButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._variablesListBox)
        Me.Controls.Add(Me._columnVariablesRadioButton)
        Me.Controls.Add(Me._variablesRadioButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._sectionComboBox)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(352, 432)
        Me.Name = "CopyVariablesDialogBox"
        Me.ShowInTaskbar = False
        Me.Text = "Copy Variables"
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
