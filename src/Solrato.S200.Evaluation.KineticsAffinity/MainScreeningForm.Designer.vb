Partial Class MainScreeningForm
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
        Me._screeningControl = New MainScreeningControl
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._finishButton = New System.Windows.Forms.Button
        Me._bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_screeningControl
        '
        Me._screeningControl.AdjustmentSettings = Nothing
        Me._screeningControl.Columns = Nothing
        Me._screeningControl.CurrentItem = Nothing
        Me._screeningControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._screeningControl.KinData = Nothing
        Me._screeningControl.Location = New System.Drawing.Point(0, 0)
        Me._screeningControl.MainScreeningFormSettings = Nothing
        Me._screeningControl.Mode = Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Undefined
        Me._screeningControl.Name = "_screeningControl"
        Me._screeningControl.Settings = Nothing
        Me._screeningControl.Size = New System.Drawing.Size(1008, 699)
        Me._screeningControl.TabIndex = 1
        Me._screeningControl.ViewMode = Solrato.S200.Evaluation.KineticsAffinity.ScreeningViewMode.Edit
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._helpButton)
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._finishButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 699)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(1008, 31)
        Me._bottomPanel.TabIndex = 0
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(3, 4)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 2
        Me._helpButton.Text = "Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(925, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_finishButton
        '
        Me._finishButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._finishButton.Location = New System.Drawing.Point(839, 4)
        Me._finishButton.Name = "_finishButton"
        Me._finishButton.Size = New System.Drawing.Size(80, 24)
        Me._finishButton.TabIndex = 0
        Me._finishButton.Text = "&Finish"
        Me._finishButton.UseVisualStyleBackColor = True
        '
        'MainScreeningForm
        '
        Me.AcceptButton = Me._finishButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(1008, 730)
        Me.Controls.Add(Me._screeningControl)
        Me.Controls.Add(Me._bottomPanel)
        Me.Name = "MainScreeningForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MainScreeningForm"
        Me._bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents _screeningControl As MainScreeningControl
    Private WithEvents _bottomPanel As System.Windows.Forms.Panel
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _finishButton As System.Windows.Forms.Button
    Private WithEvents _helpButton As System.Windows.Forms.Button

End Class
