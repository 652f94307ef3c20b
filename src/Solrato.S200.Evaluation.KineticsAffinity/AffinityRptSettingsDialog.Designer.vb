Partial Class AffinityRptSettingsDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents _label1 As System.Windows.Forms.Label
    Friend WithEvents _label2 As System.Windows.Forms.Label
    Friend WithEvents _relativeCb As System.Windows.Forms.ComboBox
    Friend WithEvents _label3 As System.Windows.Forms.Label
    Friend WithEvents _windowCb As System.Windows.Forms.ComboBox
    Friend WithEvents _label4 As System.Windows.Forms.Label
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _applyToControl As ApplyToControl
    Friend WithEvents _positionTextBox As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._label1 = New System.Windows.Forms.Label
        Me._positionTextBox = New System.Windows.Forms.TextBox
        Me._label2 = New System.Windows.Forms.Label
        Me._relativeCb = New System.Windows.Forms.ComboBox
        Me._label3 = New System.Windows.Forms.Label
        Me._windowCb = New System.Windows.Forms.ComboBox
        Me._label4 = New System.Windows.Forms.Label
        Me._helpButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._applyToControl = New Solrato.S200.Evaluation.KineticsAffinity.ApplyToControl
        Me.SuspendLayout()
        '
        '_label1
        '
        Me._label1.AutoSize = True
        Me._label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._label1.Location = New System.Drawing.Point(8, 16)
        Me._label1.Name = "_label1"
        Me._label1.Size = New System.Drawing.Size(218, 16)
        Me._label1.TabIndex = 2
        Me._label1.Text = "Calculate response at &position"
        '
        '_positionTextBox
        '
        Me._positionTextBox.Location = New System.Drawing.Point(232, 15)
        Me._positionTextBox.Name = "_positionTextBox"
        Me._positionTextBox.Size = New System.Drawing.Size(40, 20)
        Me._positionTextBox.TabIndex = 3
        Me._positionTextBox.Text = "_positionTextBox"
        '
        '_label2
        '
        Me._label2.Location = New System.Drawing.Point(278, 18)
        Me._label2.Name = "_label2"
        Me._label2.Size = New System.Drawing.Size(48, 16)
        Me._label2.TabIndex = 4
        Me._label2.Text = "s&econds"
        '
        '_relativeCb
        '
        Me._relativeCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._relativeCb.Location = New System.Drawing.Point(333, 15)
        Me._relativeCb.Name = "_relativeCb"
        Me._relativeCb.Size = New System.Drawing.Size(124, 21)
        Me._relativeCb.TabIndex = 5
        '
        '_label3
        '
        Me._label3.Location = New System.Drawing.Point(8, 48)
        Me._label3.Name = "_label3"
        Me._label3.Size = New System.Drawing.Size(66, 16)
        Me._label3.TabIndex = 6
        Me._label3.Text = "with &window"
        '
        '_windowCb
        '
        Me._windowCb.Location = New System.Drawing.Point(80, 44)
        Me._windowCb.Name = "_windowCb"
        Me._windowCb.Size = New System.Drawing.Size(48, 21)
        Me._windowCb.TabIndex = 7
        '
        '_label4
        '
        Me._label4.Location = New System.Drawing.Point(136, 48)
        Me._label4.Name = "_label4"
        Me._label4.Size = New System.Drawing.Size(48, 16)
        Me._label4.TabIndex = 8
        Me._label4.Text = "seconds."
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(8, 198)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 25)
        Me._helpButton.TabIndex = 10
        Me._helpButton.Text = "&Help"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(294, 198)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 25)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(382, 198)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        '
        '_applyToControl
        '
        Me._applyToControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._applyToControl.ApplyTo = Solrato.S200.Evaluation.KineticsAffinity.ApplyTo.Selected
        Me._applyToControl.Location = New System.Drawing.Point(8, 81)
        Me._applyToControl.Name = "_applyToControl"
        Me._applyToControl.Size = New System.Drawing.Size(454, 102)
        Me._applyToControl.TabIndex = 9
        '
        'AffinityRptSettingsDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(469, 227)
        Me.Controls.Add(Me._applyToControl)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._label4)
        Me.Controls.Add(Me._windowCb)
        Me.Controls.Add(Me._label3)
        Me.Controls.Add(Me._relativeCb)
        Me.Controls.Add(Me._label2)
        Me.Controls.Add(Me._positionTextBox)
        Me.Controls.Add(Me._label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AffinityRptSettingsDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Report Point Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
