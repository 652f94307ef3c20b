<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CaptionDialog
    Inherits System.Windows.Forms.Form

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
        Me._OK_Button = New System.Windows.Forms.Button
        Me._cancel_Button = New System.Windows.Forms.Button
        Me._systemCaptionCB = New System.Windows.Forms.CheckBox
        Me._customCaptionCB = New System.Windows.Forms.CheckBox
        Me._captionTextBox = New System.Windows.Forms.TextBox
        Me._customCaptionTextBox = New System.Windows.Forms.TextBox
        Me._helpButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_OK_Button
        '
        Me._OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._OK_Button.Location = New System.Drawing.Point(212, 136)
        Me._OK_Button.Name = "_OK_Button"
        Me._OK_Button.Size = New System.Drawing.Size(67, 23)
        Me._OK_Button.TabIndex = 0
        Me._OK_Button.Text = "&OK"
        '
        '_cancel_Button
        '
        Me._cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancel_Button.Location = New System.Drawing.Point(285, 136)
        Me._cancel_Button.Name = "_cancel_Button"
        Me._cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me._cancel_Button.TabIndex = 1
        Me._cancel_Button.Text = "Cancel"
        '
        '_systemCaptionCB
        '
        Me._systemCaptionCB.AutoSize = True
        Me._systemCaptionCB.Location = New System.Drawing.Point(31, 23)
        Me._systemCaptionCB.Name = "_systemCaptionCB"
        Me._systemCaptionCB.Size = New System.Drawing.Size(98, 17)
        Me._systemCaptionCB.TabIndex = 1
        Me._systemCaptionCB.Text = "System caption"
        Me._systemCaptionCB.UseVisualStyleBackColor = True
        '
        '_customCaptionCB
        '
        Me._customCaptionCB.AutoSize = True
        Me._customCaptionCB.Location = New System.Drawing.Point(30, 78)
        Me._customCaptionCB.Name = "_customCaptionCB"
        Me._customCaptionCB.Size = New System.Drawing.Size(99, 17)
        Me._customCaptionCB.TabIndex = 2
        Me._customCaptionCB.Text = "Custom caption"
        Me._customCaptionCB.UseVisualStyleBackColor = True
        '
        '_captionTextBox
        '
        Me._captionTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._captionTextBox.Location = New System.Drawing.Point(52, 46)
        Me._captionTextBox.MaxLength = 5000
        Me._captionTextBox.Name = "_captionTextBox"
        Me._captionTextBox.Size = New System.Drawing.Size(303, 20)
        Me._captionTextBox.TabIndex = 3
        '
        '_customCaptionTextBox
        '
        Me._customCaptionTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._customCaptionTextBox.Location = New System.Drawing.Point(49, 101)
        Me._customCaptionTextBox.MaxLength = 50
        Me._customCaptionTextBox.Name = "_customCaptionTextBox"
        Me._customCaptionTextBox.Size = New System.Drawing.Size(303, 20)
        Me._customCaptionTextBox.TabIndex = 4
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(31, 136)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(67, 23)
        Me._helpButton.TabIndex = 5
        Me._helpButton.Text = "&Help"
        '
        'CaptionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancel_Button
        Me.ClientSize = New System.Drawing.Size(367, 171)
        Me.Controls.Add(Me._cancel_Button)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._OK_Button)
        Me.Controls.Add(Me._customCaptionTextBox)
        Me.Controls.Add(Me._captionTextBox)
        Me.Controls.Add(Me._customCaptionCB)
        Me.Controls.Add(Me._systemCaptionCB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 203)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(373, 203)
        Me.Name = "CaptionDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Chart caption"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _OK_Button As System.Windows.Forms.Button
    Friend WithEvents _cancel_Button As System.Windows.Forms.Button
    Friend WithEvents _systemCaptionCB As System.Windows.Forms.CheckBox
    Friend WithEvents _customCaptionCB As System.Windows.Forms.CheckBox
    Friend WithEvents _captionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _customCaptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button
End Class
