Partial Class SensitivityDialog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    '****************************************************************
    '* protected Dispose
    '****************************************************************
    '* Description: Dispose method
    '****************************************************************
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents _helpButtonButton As Button
    Private WithEvents _okButton As Button
    Private WithEvents _cancelButton As Button
    Private WithEvents GroupBox1 As GroupBox
    Private WithEvents _slopeTrackBar As TrackBar
    Private WithEvents _slowDissTrackBar As TrackBar
    Private WithEvents _rmaxTrackBar As TrackBar
    Private WithEvents Label2 As Label
    Private WithEvents Label3 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label

    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._helpButtonButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._rmaxTrackBar = New System.Windows.Forms.TrackBar()
        Me._slowDissTrackBar = New System.Windows.Forms.TrackBar()
        Me._slopeTrackBar = New System.Windows.Forms.TrackBar()
        Me.GroupBox1.SuspendLayout()
        CType(Me._rmaxTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._slowDissTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._slopeTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_helpButtonButton
        '
        Me._helpButtonButton.Location = New System.Drawing.Point(11, 190)
        Me._helpButtonButton.Name = "_helpButtonButton"
        Me._helpButtonButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButtonButton.TabIndex = 3
        Me._helpButtonButton.Text = "&Help"
        '
        '_cancelButton
        '
        Me._cancelButton.Location = New System.Drawing.Point(217, 190)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Location = New System.Drawing.Point(129, 190)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me._rmaxTrackBar)
        Me.GroupBox1.Controls.Add(Me._slowDissTrackBar)
        Me.GroupBox1.Controls.Add(Me._slopeTrackBar)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 172)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sensitivity"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(22, 126)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "R > Rmax"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Slow diss"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Slope"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(244, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "High"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(108, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Low"
        '
        '_rmaxTrackBar
        '
        Me._rmaxTrackBar.Location = New System.Drawing.Point(107, 119)
        Me._rmaxTrackBar.Name = "_rmaxTrackBar"
        Me._rmaxTrackBar.Size = New System.Drawing.Size(163, 45)
        Me._rmaxTrackBar.TabIndex = 7
        '
        '_slowDissTrackBar
        '
        Me._slowDissTrackBar.Location = New System.Drawing.Point(107, 77)
        Me._slowDissTrackBar.Name = "_slowDissTrackBar"
        Me._slowDissTrackBar.Size = New System.Drawing.Size(163, 45)
        Me._slowDissTrackBar.TabIndex = 5
        '
        '_slopeTrackBar
        '
        Me._slopeTrackBar.Location = New System.Drawing.Point(107, 38)
        Me._slopeTrackBar.Name = "_slopeTrackBar"
        Me._slopeTrackBar.Size = New System.Drawing.Size(163, 45)
        Me._slopeTrackBar.TabIndex = 3
        '
        'SensitivityDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(308, 220)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me._helpButtonButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SensitivityDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Binding Behavior Sensitivity"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me._rmaxTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._slowDissTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._slopeTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
