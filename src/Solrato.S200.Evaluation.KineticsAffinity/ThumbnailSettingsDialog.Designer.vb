<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ThumbnailSettingsDialog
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
        Me._helpButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._tabControl = New System.Windows.Forms.TabControl
        Me._respVsConcTabPage = New System.Windows.Forms.TabPage
        Me._respVsConcControl = New ThumbnailSettingsControl
        Me._sensorgramTabPage = New System.Windows.Forms.TabPage
        Me._sensorgramControl = New ThumbnailSettingsControl
        Me._tabControl.SuspendLayout()
        Me._respVsConcTabPage.SuspendLayout()
        Me._sensorgramTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(4, 302)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(249, 302)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 24)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(335, 302)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_tabControl
        '
        Me._tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tabControl.Controls.Add(Me._respVsConcTabPage)
        Me._tabControl.Controls.Add(Me._sensorgramTabPage)
        Me._tabControl.Location = New System.Drawing.Point(4, 4)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(411, 292)
        Me._tabControl.TabIndex = 2
        '
        '_respVsConcTabPage
        '
        Me._respVsConcTabPage.Controls.Add(Me._respVsConcControl)
        Me._respVsConcTabPage.Location = New System.Drawing.Point(4, 22)
        Me._respVsConcTabPage.Name = "_respVsConcTabPage"
        Me._respVsConcTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._respVsConcTabPage.Size = New System.Drawing.Size(403, 266)
        Me._respVsConcTabPage.TabIndex = 0
        Me._respVsConcTabPage.Text = "Resp vs Conc thumbnails"
        Me._respVsConcTabPage.UseVisualStyleBackColor = True
        '
        '_respVsConcControl
        '
        Me._respVsConcControl.BackColor = System.Drawing.SystemColors.Control
        Me._respVsConcControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._respVsConcControl.Location = New System.Drawing.Point(3, 3)
        Me._respVsConcControl.Name = "_respVsConcControl"
        Me._respVsConcControl.Size = New System.Drawing.Size(397, 260)
        Me._respVsConcControl.TabIndex = 0
        '
        '_sensorgramTabPage
        '
        Me._sensorgramTabPage.Controls.Add(Me._sensorgramControl)
        Me._sensorgramTabPage.Location = New System.Drawing.Point(4, 22)
        Me._sensorgramTabPage.Name = "_sensorgramTabPage"
        Me._sensorgramTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._sensorgramTabPage.Size = New System.Drawing.Size(403, 246)
        Me._sensorgramTabPage.TabIndex = 1
        Me._sensorgramTabPage.Text = "Sensorgram thumbnails"
        Me._sensorgramTabPage.UseVisualStyleBackColor = True
        '
        '_sensorgramControl
        '
        Me._sensorgramControl.BackColor = System.Drawing.SystemColors.Control
        Me._sensorgramControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sensorgramControl.Location = New System.Drawing.Point(3, 3)
        Me._sensorgramControl.Name = "_sensorgramControl"
        Me._sensorgramControl.Size = New System.Drawing.Size(397, 240)
        Me._sensorgramControl.TabIndex = 0
        '
        'ThumbnailSettingsDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(418, 331)
        Me.Controls.Add(Me._tabControl)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._helpButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ThumbnailSettingsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Display Settings"
        Me._tabControl.ResumeLayout(False)
        Me._respVsConcTabPage.ResumeLayout(False)
        Me._sensorgramTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _tabControl As System.Windows.Forms.TabControl
    Private WithEvents _respVsConcTabPage As System.Windows.Forms.TabPage
    Private WithEvents _sensorgramTabPage As System.Windows.Forms.TabPage
    Private WithEvents _respVsConcControl As Solrato.S200.Evaluation.KineticsAffinity.ThumbnailSettingsControl
    Private WithEvents _sensorgramControl As Solrato.S200.Evaluation.KineticsAffinity.ThumbnailSettingsControl
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button

End Class
