Partial Class MasterCutDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _startMinusTrackBar As System.Windows.Forms.TrackBar
    Private WithEvents _startPlusTrackBar As System.Windows.Forms.TrackBar
    Private WithEvents _stopPlusTrackBar As System.Windows.Forms.TrackBar
    Private WithEvents _stopMinusTrackBar As System.Windows.Forms.TrackBar
    Private WithEvents _startMinusLabel As System.Windows.Forms.Label
    Private WithEvents _startPlusLabel As System.Windows.Forms.Label
    Private WithEvents _stopPlusLabel As System.Windows.Forms.Label
    Private WithEvents _stopMinusLabel As System.Windows.Forms.Label
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _label1 As System.Windows.Forms.Label
    Private WithEvents _label3 As System.Windows.Forms.Label
    Private WithEvents _label5 As System.Windows.Forms.Label
    Private WithEvents _label7 As System.Windows.Forms.Label
    Private WithEvents _label2 As System.Windows.Forms.Label
    Private WithEvents _label4 As System.Windows.Forms.Label
    Private WithEvents _label6 As System.Windows.Forms.Label
    Private WithEvents _label8 As System.Windows.Forms.Label
    Private WithEvents _previewChart As KinChartControl
    Private WithEvents _rangesPanel As System.Windows.Forms.Panel
    Private WithEvents _messageLabel As System.Windows.Forms.Label
    Private WithEvents _messagePanel As System.Windows.Forms.Panel


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._label1 = New System.Windows.Forms.Label()
        Me._startMinusLabel = New System.Windows.Forms.Label()
        Me._label3 = New System.Windows.Forms.Label()
        Me._startPlusLabel = New System.Windows.Forms.Label()
        Me._stopPlusLabel = New System.Windows.Forms.Label()
        Me._stopMinusLabel = New System.Windows.Forms.Label()
        Me._label5 = New System.Windows.Forms.Label()
        Me._label7 = New System.Windows.Forms.Label()
        Me._startMinusTrackBar = New System.Windows.Forms.TrackBar()
        Me._startPlusTrackBar = New System.Windows.Forms.TrackBar()
        Me._stopPlusTrackBar = New System.Windows.Forms.TrackBar()
        Me._stopMinusTrackBar = New System.Windows.Forms.TrackBar()
        Me._label2 = New System.Windows.Forms.Label()
        Me._label4 = New System.Windows.Forms.Label()
        Me._label6 = New System.Windows.Forms.Label()
        Me._label8 = New System.Windows.Forms.Label()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._previewChart = New KinChartControl()
        Me._rangesPanel = New System.Windows.Forms.Panel()
        Me._messageLabel = New System.Windows.Forms.Label()
        Me._messagePanel = New System.Windows.Forms.Panel()
        CType(Me._startMinusTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._startPlusTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._stopPlusTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._stopMinusTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._rangesPanel.SuspendLayout()
        Me._messagePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(698, 551)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Location = New System.Drawing.Point(613, 551)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 24)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        '
        '_label1
        '
        Me._label1.AutoSize = True
        Me._label1.Location = New System.Drawing.Point(3, 7)
        Me._label1.Name = "_label1"
        Me._label1.Size = New System.Drawing.Size(159, 13)
        Me._label1.TabIndex = 0
        Me._label1.Text = "Remove data &from injection start"
        '
        '_startMinusLabel
        '
        Me._startMinusLabel.AutoSize = True
        Me._startMinusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._startMinusLabel.Location = New System.Drawing.Point(176, 7)
        Me._startMinusLabel.Name = "_startMinusLabel"
        Me._startMinusLabel.Size = New System.Drawing.Size(27, 13)
        Me._startMinusLabel.TabIndex = 2
        Me._startMinusLabel.Text = "–0.0"
        '
        '_label3
        '
        Me._label3.AutoSize = True
        Me._label3.Location = New System.Drawing.Point(236, 7)
        Me._label3.Name = "_label3"
        Me._label3.Size = New System.Drawing.Size(81, 13)
        Me._label3.TabIndex = 4
        Me._label3.Text = "&to injection start"
        '
        '_startPlusLabel
        '
        Me._startPlusLabel.AutoSize = True
        Me._startPlusLabel.Location = New System.Drawing.Point(331, 7)
        Me._startPlusLabel.Name = "_startPlusLabel"
        Me._startPlusLabel.Size = New System.Drawing.Size(28, 13)
        Me._startPlusLabel.TabIndex = 6
        Me._startPlusLabel.Text = "+0.0"
        '
        '_stopPlusLabel
        '
        Me._stopPlusLabel.AutoSize = True
        Me._stopPlusLabel.Location = New System.Drawing.Point(664, 7)
        Me._stopPlusLabel.Name = "_stopPlusLabel"
        Me._stopPlusLabel.Size = New System.Drawing.Size(28, 13)
        Me._stopPlusLabel.TabIndex = 14
        Me._stopPlusLabel.Text = "+0.0"
        '
        '_stopMinusLabel
        '
        Me._stopMinusLabel.AutoSize = True
        Me._stopMinusLabel.Location = New System.Drawing.Point(514, 7)
        Me._stopMinusLabel.Name = "_stopMinusLabel"
        Me._stopMinusLabel.Size = New System.Drawing.Size(27, 13)
        Me._stopMinusLabel.TabIndex = 10
        Me._stopMinusLabel.Text = "–0.0"
        '
        '_label5
        '
        Me._label5.AutoSize = True
        Me._label5.Location = New System.Drawing.Point(389, 7)
        Me._label5.Name = "_label5"
        Me._label5.Size = New System.Drawing.Size(111, 13)
        Me._label5.TabIndex = 8
        Me._label5.Text = "and f&rom injection end"
        '
        '_label7
        '
        Me._label7.AutoSize = True
        Me._label7.Location = New System.Drawing.Point(571, 7)
        Me._label7.Name = "_label7"
        Me._label7.Size = New System.Drawing.Size(79, 13)
        Me._label7.TabIndex = 12
        Me._label7.Text = "t&o injection end"
        '
        '_startMinusTrackBar
        '
        Me._startMinusTrackBar.LargeChange = 10
        Me._startMinusTrackBar.Location = New System.Drawing.Point(122, 29)
        Me._startMinusTrackBar.Maximum = 0
        Me._startMinusTrackBar.Minimum = -50
        Me._startMinusTrackBar.Name = "_startMinusTrackBar"
        Me._startMinusTrackBar.Size = New System.Drawing.Size(147, 45)
        Me._startMinusTrackBar.TabIndex = 1
        Me._startMinusTrackBar.TickFrequency = 10
        Me._startMinusTrackBar.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        '_startPlusTrackBar
        '
        Me._startPlusTrackBar.LargeChange = 10
        Me._startPlusTrackBar.Location = New System.Drawing.Point(275, 29)
        Me._startPlusTrackBar.Maximum = 50
        Me._startPlusTrackBar.Name = "_startPlusTrackBar"
        Me._startPlusTrackBar.Size = New System.Drawing.Size(152, 45)
        Me._startPlusTrackBar.TabIndex = 5
        Me._startPlusTrackBar.TickFrequency = 10
        Me._startPlusTrackBar.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        '_stopPlusTrackBar
        '
        Me._stopPlusTrackBar.LargeChange = 10
        Me._stopPlusTrackBar.Location = New System.Drawing.Point(614, 29)
        Me._stopPlusTrackBar.Maximum = 50
        Me._stopPlusTrackBar.Name = "_stopPlusTrackBar"
        Me._stopPlusTrackBar.Size = New System.Drawing.Size(147, 45)
        Me._stopPlusTrackBar.TabIndex = 13
        Me._stopPlusTrackBar.TickFrequency = 10
        Me._stopPlusTrackBar.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        '_stopMinusTrackBar
        '
        Me._stopMinusTrackBar.LargeChange = 10
        Me._stopMinusTrackBar.Location = New System.Drawing.Point(461, 29)
        Me._stopMinusTrackBar.Maximum = 0
        Me._stopMinusTrackBar.Minimum = -50
        Me._stopMinusTrackBar.Name = "_stopMinusTrackBar"
        Me._stopMinusTrackBar.Size = New System.Drawing.Size(147, 45)
        Me._stopMinusTrackBar.TabIndex = 9
        Me._stopMinusTrackBar.TickFrequency = 10
        Me._stopMinusTrackBar.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        '_label2
        '
        Me._label2.AutoSize = True
        Me._label2.Location = New System.Drawing.Point(201, 7)
        Me._label2.Name = "_label2"
        Me._label2.Size = New System.Drawing.Size(18, 13)
        Me._label2.TabIndex = 3
        Me._label2.Text = "(s)"
        '
        '_label4
        '
        Me._label4.AutoSize = True
        Me._label4.Location = New System.Drawing.Point(357, 7)
        Me._label4.Name = "_label4"
        Me._label4.Size = New System.Drawing.Size(18, 13)
        Me._label4.TabIndex = 7
        Me._label4.Text = "(s)"
        '
        '_label6
        '
        Me._label6.AutoSize = True
        Me._label6.Location = New System.Drawing.Point(539, 7)
        Me._label6.Name = "_label6"
        Me._label6.Size = New System.Drawing.Size(18, 13)
        Me._label6.TabIndex = 11
        Me._label6.Text = "(s)"
        '
        '_label8
        '
        Me._label8.AutoSize = True
        Me._label8.Location = New System.Drawing.Point(690, 7)
        Me._label8.Name = "_label8"
        Me._label8.Size = New System.Drawing.Size(21, 13)
        Me._label8.TabIndex = 15
        Me._label8.Text = "(s)."
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 551)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 5
        Me._helpButton.Text = "&Help"
        '
        '_previewChart
        '
        Me._previewChart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._previewChart.Location = New System.Drawing.Point(12, 12)
        Me._previewChart.Name = "_previewChart"
        Me._previewChart.Size = New System.Drawing.Size(766, 375)
        Me._previewChart.TabIndex = 2
        '
        '_rangesPanel
        '
        Me._rangesPanel.Controls.Add(Me._label1)
        Me._rangesPanel.Controls.Add(Me._label8)
        Me._rangesPanel.Controls.Add(Me._label6)
        Me._rangesPanel.Controls.Add(Me._stopPlusTrackBar)
        Me._rangesPanel.Controls.Add(Me._label4)
        Me._rangesPanel.Controls.Add(Me._stopMinusTrackBar)
        Me._rangesPanel.Controls.Add(Me._label2)
        Me._rangesPanel.Controls.Add(Me._startPlusTrackBar)
        Me._rangesPanel.Controls.Add(Me._label3)
        Me._rangesPanel.Controls.Add(Me._startMinusTrackBar)
        Me._rangesPanel.Controls.Add(Me._startMinusLabel)
        Me._rangesPanel.Controls.Add(Me._startPlusLabel)
        Me._rangesPanel.Controls.Add(Me._stopPlusLabel)
        Me._rangesPanel.Controls.Add(Me._label7)
        Me._rangesPanel.Controls.Add(Me._stopMinusLabel)
        Me._rangesPanel.Controls.Add(Me._label5)
        Me._rangesPanel.Location = New System.Drawing.Point(12, 395)
        Me._rangesPanel.Name = "_rangesPanel"
        Me._rangesPanel.Size = New System.Drawing.Size(770, 84)
        Me._rangesPanel.TabIndex = 3
        '
        '_messageLabel
        '
        Me._messageLabel.AutoSize = True
        Me._messageLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._messageLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._messageLabel.Location = New System.Drawing.Point(4, 4)
        Me._messageLabel.Name = "_messageLabel"
        Me._messageLabel.Size = New System.Drawing.Size(365, 45)
        Me._messageLabel.TabIndex = 0
        Me._messageLabel.Text = "The selected ranges will be removed from all curves in all curve sets." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Status will be cleared" & _
            " for accepted curve sets." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Existing fits will be removed." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        '_messagePanel
        '
        Me._messagePanel.BackColor = System.Drawing.SystemColors.Info
        Me._messagePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._messagePanel.Controls.Add(Me._messageLabel)
        Me._messagePanel.Location = New System.Drawing.Point(12, 475)
        Me._messagePanel.Name = "_messagePanel"
        Me._messagePanel.Padding = New System.Windows.Forms.Padding(4)
        Me._messagePanel.Size = New System.Drawing.Size(766, 56)
        Me._messagePanel.TabIndex = 4
        '
        'MasterCutDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(790, 583)
        Me.Controls.Add(Me._messagePanel)
        Me.Controls.Add(Me._rangesPanel)
        Me.Controls.Add(Me._previewChart)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MasterCutDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remove Ranges"
        CType(Me._startMinusTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._startPlusTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._stopPlusTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._stopMinusTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me._rangesPanel.ResumeLayout(False)
        Me._rangesPanel.PerformLayout()
        Me._messagePanel.ResumeLayout(False)
        Me._messagePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
