<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchKeysControl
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
        Me._keysCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me._editButton = New System.Windows.Forms.Button()
        Me._addButton = New System.Windows.Forms.Button()
        Me._deleteButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_keysCheckedListBox
        '
        Me._keysCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._keysCheckedListBox.FormattingEnabled = True
        Me._keysCheckedListBox.Location = New System.Drawing.Point(0, 0)
        Me._keysCheckedListBox.Name = "_keysCheckedListBox"
        Me._keysCheckedListBox.Size = New System.Drawing.Size(365, 289)
        Me._keysCheckedListBox.TabIndex = 0
        '
        '_editButton
        '
        Me._editButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._editButton.Enabled = False
        Me._editButton.Location = New System.Drawing.Point(81, 291)
        Me._editButton.Name = "_editButton"
        Me._editButton.Size = New System.Drawing.Size(75, 23)
        Me._editButton.TabIndex = 2
        Me._editButton.Text = "&Edit..."
        Me._editButton.UseVisualStyleBackColor = True
        '
        '_addButton
        '
        Me._addButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._addButton.Location = New System.Drawing.Point(0, 291)
        Me._addButton.Name = "_addButton"
        Me._addButton.Size = New System.Drawing.Size(75, 23)
        Me._addButton.TabIndex = 1
        Me._addButton.Text = "&Add..."
        Me._addButton.UseVisualStyleBackColor = True
        '
        '_deleteButton
        '
        Me._deleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._deleteButton.Enabled = False
        Me._deleteButton.Location = New System.Drawing.Point(162, 291)
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(75, 23)
        Me._deleteButton.TabIndex = 3
        Me._deleteButton.Text = "&Delete"
        Me._deleteButton.UseVisualStyleBackColor = True
        '
        'SearchKeysControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._deleteButton)
        Me.Controls.Add(Me._addButton)
        Me.Controls.Add(Me._editButton)
        Me.Controls.Add(Me._keysCheckedListBox)
        Me.Name = "SearchKeysControl"
        Me.Size = New System.Drawing.Size(365, 314)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _keysCheckedListBox As System.Windows.Forms.CheckedListBox
    Private WithEvents _editButton As System.Windows.Forms.Button
    Private WithEvents _addButton As System.Windows.Forms.Button
    Private WithEvents _deleteButton As System.Windows.Forms.Button

End Class
