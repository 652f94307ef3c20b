<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimpleSelectApplyToForm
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
    Me._applyToControl = New Solrato.S200.Evaluation.KineticsAffinity.ApplyToControl
    Me._modalFormFooterControl = New Solrato.S200.Evaluation.KineticsAffinity.ModalFormFooterControl
    Me.SuspendLayout()
    '
    '_applyToControl
    '
    Me._applyToControl.ApplyTo = Solrato.S200.Evaluation.KineticsAffinity.ApplyTo.Selected
    Me._applyToControl.Location = New System.Drawing.Point(6, 12)
    Me._applyToControl.Name = "_applyToControl"
    Me._applyToControl.Size = New System.Drawing.Size(315, 102)
    Me._applyToControl.TabIndex = 1
    '
    '_modalFormFooterControl
    '
    Me._modalFormFooterControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me._modalFormFooterControl.Location = New System.Drawing.Point(7, 128)
    Me._modalFormFooterControl.Name = "_modalFormFooterControl"
    Me._modalFormFooterControl.Size = New System.Drawing.Size(314, 25)
    Me._modalFormFooterControl.TabIndex = 0
    '
    'SimpleSelectApplyToForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(328, 160)
    Me.Controls.Add(Me._applyToControl)
    Me.Controls.Add(Me._modalFormFooterControl)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "SimpleSelectApplyToForm"
    Me.ShowInTaskbar = False
    Me.Text = "Fit"
    Me.ResumeLayout(False)

  End Sub
#Region "Controls"

  Friend WithEvents _modalFormFooterControl As Solrato.S200.Evaluation.KineticsAffinity.ModalFormFooterControl
  Private WithEvents _applyToControl As Solrato.S200.Evaluation.KineticsAffinity.ApplyToControl
#End Region

End Class
