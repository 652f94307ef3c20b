<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModalFormFooterControl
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
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(315, 0)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(229, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 25)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(0, 0)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 25)
        Me._helpButton.TabIndex = 2
        Me._helpButton.Text = "&Help"
        '
        'ModalFormFooterControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._helpButton)
        Me.Name = "ModalFormFooterControl"
        Me.Size = New System.Drawing.Size(395, 25)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _helpButton As System.Windows.Forms.Button

End Class
