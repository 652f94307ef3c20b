<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CutOffSettingsDialog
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
        Me._noStDevTextBox = New System.Windows.Forms.TextBox
        Me._automaticPanel = New System.Windows.Forms.Panel
        Me._levelTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me._modalFormFooterControl = New ModalFormFooterControl
        Me._automaticPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "No. of SD"
        '
        '_noStDevTextBox
        '
        Me._noStDevTextBox.Location = New System.Drawing.Point(77, 11)
        Me._noStDevTextBox.Name = "_noStDevTextBox"
        Me._noStDevTextBox.Size = New System.Drawing.Size(67, 20)
        Me._noStDevTextBox.TabIndex = 2
        '
        '_automaticPanel
        '
        Me._automaticPanel.Controls.Add(Me._levelTextBox)
        Me._automaticPanel.Controls.Add(Me.Label2)
        Me._automaticPanel.Controls.Add(Me.Label1)
        Me._automaticPanel.Controls.Add(Me._noStDevTextBox)
        Me._automaticPanel.Location = New System.Drawing.Point(12, 12)
        Me._automaticPanel.Name = "_automaticPanel"
        Me._automaticPanel.Size = New System.Drawing.Size(156, 73)
        Me._automaticPanel.TabIndex = 6
        '
        '_levelTextBox
        '
        Me._levelTextBox.Location = New System.Drawing.Point(77, 37)
        Me._levelTextBox.Name = "_levelTextBox"
        Me._levelTextBox.Size = New System.Drawing.Size(67, 20)
        Me._levelTextBox.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Response"
        '
        '_modalFormFooterControl
        '
        Me._modalFormFooterControl.CancelIsEnabled = True
        Me._modalFormFooterControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._modalFormFooterControl.Location = New System.Drawing.Point(0, 96)
        Me._modalFormFooterControl.MinimumSize = New System.Drawing.Size(0, 30)
        Me._modalFormFooterControl.Name = "_modalFormFooterControl"
        Me._modalFormFooterControl.OkButtonText = "&OK"
        Me._modalFormFooterControl.OkIsEnabled = True
        Me._modalFormFooterControl.Size = New System.Drawing.Size(303, 34)
        Me._modalFormFooterControl.TabIndex = 7
        '
        'CutOffSettingsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(303, 130)
        Me.Controls.Add(Me._modalFormFooterControl)
        Me.Controls.Add(Me._automaticPanel)
        Me.Name = "CutOffSettingsDialog"
        Me.Text = "Cut-off Settings"
        Me._automaticPanel.ResumeLayout(False)
        Me._automaticPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _noStDevTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _automaticPanel As System.Windows.Forms.Panel
    Friend WithEvents _levelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _modalFormFooterControl As Solrato.S200.Evaluation.Plot.ModalFormFooterControl

End Class
