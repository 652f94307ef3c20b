Imports Solrato.Windows.Forms


Partial Class NewFolderDialogBox
    Inherits CloseableBaseForm

    ' Clean up any resources being used.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Private WithEvents _nameLabel As System.Windows.Forms.Label
    Private WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._nameLabel = New System.Windows.Forms.Label()
        Me._nameTextBox = New System.Windows.Forms.TextBox()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_nameLabel
        '
        Me._nameLabel.Location = New System.Drawing.Point(8, 50)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(56, 16)
        Me._nameLabel.TabIndex = 0
        Me._nameLabel.Text = "&Name:"
        '
        '_nameTextBox
        '
        Me._nameTextBox.Location = New System.Drawing.Point(64, 48)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(264, 20)
        Me._nameTextBox.TabIndex = 1
        Me._nameTextBox.Text = ""
        '
        '_okButton
        '
        Me._okButton.Location = New System.Drawing.Point(344, 16)
        Me._okButton.Name = "_okButton"
        Me._okButton.TabIndex = 2
        Me._okButton.Text = "OK"
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(344, 48)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Text = "Cancel"
        '
        'NewFolderDialogBox
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(432, 86)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._nameTextBox)
        Me.Controls.Add(Me._nameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewFolderDialogBox"
        Me.ShowInTaskbar = False
        Me.Text = "New Folder"
        Me.ResumeLayout(False)

    End Sub

End Class
