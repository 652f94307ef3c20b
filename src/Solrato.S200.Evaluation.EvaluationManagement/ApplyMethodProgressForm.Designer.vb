Partial Class ApplyMethodProgressForm

#Region "Component Designer Generated Code "

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents _animationTimer As System.Windows.Forms.Timer
  Friend WithEvents _animationPictureBox As System.Windows.Forms.PictureBox
  Friend WithEvents _animationImageList As System.Windows.Forms.ImageList
  Friend WithEvents _progressLabel As System.Windows.Forms.Label
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Private components As System.ComponentModel.IContainer
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplyMethodProgressForm))
    Me._animationTimer = New System.Windows.Forms.Timer(Me.components)
    Me._animationPictureBox = New System.Windows.Forms.PictureBox
    Me._animationImageList = New System.Windows.Forms.ImageList(Me.components)
    Me._progressLabel = New System.Windows.Forms.Label
    CType(Me._animationPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    '_animationPictureBox
    '
    Me._animationPictureBox.BackColor = System.Drawing.SystemColors.Control
    Me._animationPictureBox.Image = CType(resources.GetObject("_animationPictureBox.Image"), System.Drawing.Image)
    Me._animationPictureBox.Location = New System.Drawing.Point(16, 16)
    Me._animationPictureBox.Name = "_animationPictureBox"
    Me._animationPictureBox.Size = New System.Drawing.Size(32, 32)
    Me._animationPictureBox.TabIndex = 0
    Me._animationPictureBox.TabStop = False
    '
    '_animationImageList
    '
    Me._animationImageList.ImageStream = CType(resources.GetObject("_animationImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me._animationImageList.TransparentColor = System.Drawing.Color.Transparent
    Me._animationImageList.Images.SetKeyName(0, "")
    Me._animationImageList.Images.SetKeyName(1, "")
    Me._animationImageList.Images.SetKeyName(2, "")
    '
    '_progressLabel
    '
    Me._progressLabel.Location = New System.Drawing.Point(63, 24)
    Me._progressLabel.Name = "_progressLabel"
    Me._progressLabel.Size = New System.Drawing.Size(167, 24)
    Me._progressLabel.TabIndex = 1
    Me._progressLabel.Text = "_progressLabel"
    Me._progressLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'ApplyMethodProgressForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(242, 63)
    Me.ControlBox = False
    Me.Controls.Add(Me._progressLabel)
    Me.Controls.Add(Me._animationPictureBox)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ApplyMethodProgressForm"
    Me.ShowInTaskbar = False
    Me.Text = "Creating evaluation items"
    CType(Me._animationPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
