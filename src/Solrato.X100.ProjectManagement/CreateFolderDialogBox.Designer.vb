<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateFolderDialogBox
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
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _projectNameLabel As System.Windows.Forms.Label
    Private WithEvents _projectNameTextBox As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._projectNameLabel = New System.Windows.Forms.Label
        Me._projectNameTextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(282, 78)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 3
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(363, 78)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 4
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 78)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 2
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_projectNameLabel
        '
        Me._projectNameLabel.AutoSize = True
        Me._projectNameLabel.Location = New System.Drawing.Point(12, 32)
        Me._projectNameLabel.Name = "_projectNameLabel"
        Me._projectNameLabel.Size = New System.Drawing.Size(68, 13)
        Me._projectNameLabel.TabIndex = 0
        Me._projectNameLabel.Text = "Folder name:"
        '
        '_projectNameTextBox
        '
        Me._projectNameTextBox.Location = New System.Drawing.Point(90, 29)
        Me._projectNameTextBox.Name = "_projectNameTextBox"
        Me._projectNameTextBox.Size = New System.Drawing.Size(265, 20)
        Me._projectNameTextBox.TabIndex = 1
        '
        'CreateFolderDialogBox
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(450, 113)
        Me.Controls.Add(Me._projectNameTextBox)
        Me.Controls.Add(Me._projectNameLabel)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateFolderDialogBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Folder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
