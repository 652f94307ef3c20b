<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EulaDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label
        Me._licenseAgreementLabel = New System.Windows.Forms.Label
        Me._acceptCheckBox = New System.Windows.Forms.CheckBox
        Me._dontShowAtStartupCheckBox = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me._acceptButton = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me._licenseTextbox = New System.Windows.Forms.RichTextBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please read the license agreement carefully"
        '
        '_licenseAgreementLabel
        '
        Me._licenseAgreementLabel.AutoSize = True
        Me._licenseAgreementLabel.Location = New System.Drawing.Point(12, 40)
        Me._licenseAgreementLabel.Name = "_licenseAgreementLabel"
        Me._licenseAgreementLabel.Size = New System.Drawing.Size(115, 13)
        Me._licenseAgreementLabel.TabIndex = 1
        Me._licenseAgreementLabel.Text = "License agreement for "
        '
        '_acceptCheckBox
        '
        Me._acceptCheckBox.AutoSize = True
        Me._acceptCheckBox.Location = New System.Drawing.Point(12, 436)
        Me._acceptCheckBox.Name = "_acceptCheckBox"
        Me._acceptCheckBox.Size = New System.Drawing.Size(272, 17)
        Me._acceptCheckBox.TabIndex = 3
        Me._acceptCheckBox.Text = "I accept the terms of all supplied license agreements"
        Me._acceptCheckBox.UseVisualStyleBackColor = True
        '
        '_dontShowAtStartupCheckBox
        '
        Me._dontShowAtStartupCheckBox.AutoSize = True
        Me._dontShowAtStartupCheckBox.Location = New System.Drawing.Point(12, 459)
        Me._dontShowAtStartupCheckBox.Name = "_dontShowAtStartupCheckBox"
        Me._dontShowAtStartupCheckBox.Size = New System.Drawing.Size(155, 17)
        Me._dontShowAtStartupCheckBox.TabIndex = 4
        Me._dontShowAtStartupCheckBox.Text = "Do not show this at start-up"
        Me._dontShowAtStartupCheckBox.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me._acceptButton, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 482)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(680, 46)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        '_acceptButton
        '
        Me._acceptButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._acceptButton.Location = New System.Drawing.Point(237, 3)
        Me._acceptButton.Name = "_acceptButton"
        Me._acceptButton.Size = New System.Drawing.Size(100, 37)
        Me._acceptButton.TabIndex = 0
        Me._acceptButton.TabStop = False
        Me._acceptButton.Text = "Accept"
        Me._acceptButton.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(343, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 37)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Close"
        Me.Button2.UseVisualStyleBackColor = True
        '
        '_licenseTextbox
        '
        Me._licenseTextbox.DetectUrls = False
        Me._licenseTextbox.Location = New System.Drawing.Point(12, 56)
        Me._licenseTextbox.Name = "_licenseTextbox"
        Me._licenseTextbox.ReadOnly = True
        Me._licenseTextbox.Size = New System.Drawing.Size(680, 374)
        Me._licenseTextbox.TabIndex = 6
        Me._licenseTextbox.Text = ""
        '
        'EulaDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 529)
        Me.Controls.Add(Me._licenseTextbox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me._dontShowAtStartupCheckBox)
        Me.Controls.Add(Me._acceptCheckBox)
        Me.Controls.Add(Me._licenseAgreementLabel)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EulaDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Software License Agreement"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _licenseAgreementLabel As System.Windows.Forms.Label
    Friend WithEvents _acceptCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _dontShowAtStartupCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _licenseTextbox As System.Windows.Forms.RichTextBox
    Private WithEvents _acceptButton As System.Windows.Forms.Button
    Private WithEvents Button2 As System.Windows.Forms.Button
End Class
