<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SingleLicenseAgreementDialog
    Inherits System.Windows.Forms.Form

    'Form1 overrides dispose to clean up the component list.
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
        Me._licenseTextbox = New System.Windows.Forms.RichTextBox
        Me._closeButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_licenseTextbox
        '
        Me._licenseTextbox.Location = New System.Drawing.Point(12, 12)
        Me._licenseTextbox.Name = "_licenseTextbox"
        Me._licenseTextbox.ReadOnly = True
        Me._licenseTextbox.Size = New System.Drawing.Size(651, 422)
        Me._licenseTextbox.TabIndex = 7
        Me._licenseTextbox.Text = ""
        '
        '_closeButton
        '
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(588, 440)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 8
        Me._closeButton.Text = "&Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'SingleLicenseAgreementDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(675, 475)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me._licenseTextbox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SingleLicenseAgreementDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Title"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _licenseTextbox As System.Windows.Forms.RichTextBox
    Friend WithEvents _closeButton As System.Windows.Forms.Button
End Class
