Partial Friend Class PrintAbortDialog
  Inherits CloseableBaseForm

  ' Clean up any resources being used.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not components Is Nothing Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private WithEvents _cancelButton As System.Windows.Forms.Button
  Private WithEvents _progressBar As System.Windows.Forms.ProgressBar
  Private WithEvents _messageLabel As System.Windows.Forms.Label
  Private WithEvents _startPrintingTimer As System.Windows.Forms.Timer
  Private components As System.ComponentModel.IContainer

  ' Required method for Designer support - do not modify
  ' the contents of this method with the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me._messageLabel = New System.Windows.Forms.Label()
    Me._cancelButton = New System.Windows.Forms.Button()
    Me._progressBar = New System.Windows.Forms.ProgressBar()
    Me._startPrintingTimer = New System.Windows.Forms.Timer(Me.components)
    Me.SuspendLayout()
    '
    '_messageLabel
    '
    Me._messageLabel.Location = New System.Drawing.Point(8, 8)
    Me._messageLabel.Name = "_messageLabel"
    Me._messageLabel.Size = New System.Drawing.Size(184, 16)
    Me._messageLabel.TabIndex = 0
    Me._messageLabel.Text = "Printing..."
    '
    '_cancelButton
    '
    Me._cancelButton.Location = New System.Drawing.Point(64, 48)
    Me._cancelButton.Name = "_cancelButton"
    Me._cancelButton.TabIndex = 1
    Me._cancelButton.Text = "&Cancel"
    '
    '_progressBar
    '
    Me._progressBar.Location = New System.Drawing.Point(8, 24)
    Me._progressBar.Name = "_progressBar"
    Me._progressBar.Size = New System.Drawing.Size(184, 16)
    Me._progressBar.TabIndex = 2
    Me._progressBar.Value = 25
    '
    '_startPrintingTimer
    '
    Me._startPrintingTimer.Interval = 1
    '
    'PrintAbortDialog
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(200, 79)
    Me.ControlBox = False
    Me.Controls.Add(Me._progressBar)
    Me.Controls.Add(Me._cancelButton)
    Me.Controls.Add(Me._messageLabel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "PrintAbortDialog"
    Me.ShowInTaskbar = False
    Me.Text = "Printing"
    Me.ResumeLayout(False)

  End Sub
End Class
