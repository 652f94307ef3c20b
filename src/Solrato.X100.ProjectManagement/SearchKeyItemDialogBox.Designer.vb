<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchKeyItemDialogBox
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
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
        Me._nameTextBox = New System.Windows.Forms.TextBox()
        Me._projectNameLabel = New System.Windows.Forms.Label()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._descriptionTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        '_nameTextBox
        '
        Me._nameTextBox.Location = New System.Drawing.Point(15, 25)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(265, 20)
        Me._nameTextBox.TabIndex = 1
        '
        '_projectNameLabel
        '
        Me._projectNameLabel.AutoSize = True
        Me._projectNameLabel.Location = New System.Drawing.Point(12, 9)
        Me._projectNameLabel.Name = "_projectNameLabel"
        Me._projectNameLabel.Size = New System.Drawing.Size(64, 13)
        Me._projectNameLabel.TabIndex = 0
        Me._projectNameLabel.Text = "Search key:"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(205, 122)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 5
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(124, 122)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 4
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_descriptionTextBox
        '
        Me._descriptionTextBox.Location = New System.Drawing.Point(15, 64)
        Me._descriptionTextBox.Multiline = True
        Me._descriptionTextBox.Name = "_descriptionTextBox"
        Me._descriptionTextBox.Size = New System.Drawing.Size(265, 52)
        Me._descriptionTextBox.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Description:"
        '
        'SearchKeyItemDialogBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 157)
        Me.Controls.Add(Me._descriptionTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._nameTextBox)
        Me.Controls.Add(Me._projectNameLabel)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SearchKeyItemDialogBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Search Key"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Private WithEvents _projectNameLabel As System.Windows.Forms.Label
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
    Private WithEvents Label1 As System.Windows.Forms.Label
End Class
