<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RankingSettingsDialog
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me._nameTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._levelTextBox = New System.Windows.Forms.TextBox()
        Me._valueTextBox = New System.Windows.Forms.TextBox()
        Me._modalFormFooterControl = New Solrato.S200.Evaluation.Plot.ModalFormFooterControl()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name"
        '
        '_nameTextBox
        '
        Me._nameTextBox.Location = New System.Drawing.Point(74, 24)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(150, 20)
        Me._nameTextBox.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Response"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Value"
        '
        '_levelTextBox
        '
        Me._levelTextBox.Location = New System.Drawing.Point(74, 50)
        Me._levelTextBox.Name = "_levelTextBox"
        Me._levelTextBox.Size = New System.Drawing.Size(79, 20)
        Me._levelTextBox.TabIndex = 5
        '
        '_valueTextBox
        '
        Me._valueTextBox.Location = New System.Drawing.Point(74, 76)
        Me._valueTextBox.Name = "_valueTextBox"
        Me._valueTextBox.Size = New System.Drawing.Size(79, 20)
        Me._valueTextBox.TabIndex = 6
        '
        '_modalFormFooterControl
        '
        Me._modalFormFooterControl.CancelIsEnabled = True
        Me._modalFormFooterControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._modalFormFooterControl.Location = New System.Drawing.Point(0, 113)
        Me._modalFormFooterControl.MinimumSize = New System.Drawing.Size(0, 30)
        Me._modalFormFooterControl.Name = "_modalFormFooterControl"
        Me._modalFormFooterControl.OkButtonText = "&OK"
        Me._modalFormFooterControl.OkIsEnabled = True
        Me._modalFormFooterControl.Size = New System.Drawing.Size(303, 34)
        Me._modalFormFooterControl.TabIndex = 7
        '
        'RankingSettingsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(303, 147)
        Me.Controls.Add(Me._modalFormFooterControl)
        Me.Controls.Add(Me._valueTextBox)
        Me.Controls.Add(Me._levelTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me._nameTextBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RankingSettingsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ranking Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _levelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _valueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _modalFormFooterControl As ModalFormFooterControl

End Class
