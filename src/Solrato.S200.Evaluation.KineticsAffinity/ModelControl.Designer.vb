<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModelControl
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
        Me._modelLabel = New System.Windows.Forms.Label()
        Me._descriptionLabel = New System.Windows.Forms.Label()
        Me._descriptionTextBox = New System.Windows.Forms.TextBox()
        Me._modelComboBox = New System.Windows.Forms.ComboBox()
        Me._deleteButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_modelLabel
        '
        Me._modelLabel.AutoSize = True
        Me._modelLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._modelLabel.Location = New System.Drawing.Point(-2, 3)
        Me._modelLabel.Name = "_modelLabel"
        Me._modelLabel.Size = New System.Drawing.Size(45, 15)
        Me._modelLabel.TabIndex = 0
        Me._modelLabel.Text = "Fitting:"
        '
        '_descriptionLabel
        '
        Me._descriptionLabel.AutoSize = True
        Me._descriptionLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._descriptionLabel.Location = New System.Drawing.Point(324, 3)
        Me._descriptionLabel.Name = "_descriptionLabel"
        Me._descriptionLabel.Size = New System.Drawing.Size(74, 15)
        Me._descriptionLabel.TabIndex = 4
        Me._descriptionLabel.Text = "Description:"
        '
        '_descriptionTextBox
        '
        Me._descriptionTextBox.AcceptsReturn = True
        Me._descriptionTextBox.Location = New System.Drawing.Point(400, 1)
        Me._descriptionTextBox.Multiline = True
        Me._descriptionTextBox.Name = "_descriptionTextBox"
        Me._descriptionTextBox.Size = New System.Drawing.Size(152, 32)
        Me._descriptionTextBox.TabIndex = 5
        '
        '_modelComboBox
        '
        Me._modelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._modelComboBox.FormattingEnabled = True
        Me._modelComboBox.Location = New System.Drawing.Point(47, 0)
        Me._modelComboBox.Name = "_modelComboBox"
        Me._modelComboBox.Size = New System.Drawing.Size(214, 21)
        Me._modelComboBox.TabIndex = 1
        '
        '_deleteButton
        '
        Me._deleteButton.Location = New System.Drawing.Point(263, -1)
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(48, 24)
        Me._deleteButton.TabIndex = 3
        Me._deleteButton.Text = "Delete"
        Me._deleteButton.UseVisualStyleBackColor = True
        '
        'ModelControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._deleteButton)
        Me.Controls.Add(Me._modelComboBox)
        Me.Controls.Add(Me._descriptionTextBox)
        Me.Controls.Add(Me._descriptionLabel)
        Me.Controls.Add(Me._modelLabel)
        Me.Name = "ModelControl"
        Me.Size = New System.Drawing.Size(563, 38)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents _modelLabel As System.Windows.Forms.Label
    Private WithEvents _descriptionLabel As System.Windows.Forms.Label
    Private WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
    Private WithEvents _modelComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _deleteButton As System.Windows.Forms.Button
End Class
