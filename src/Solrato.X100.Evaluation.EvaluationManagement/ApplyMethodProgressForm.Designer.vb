Partial Friend Class ApplyMethodProgressForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'required by Windows form Designer
	Private components As System.ComponentModel.IContainer

	'required by Windows form Designer
	Friend WithEvents _animationTimer As System.Windows.Forms.Timer
	Friend WithEvents _animationPictureBox As System.Windows.Forms.PictureBox
	Friend WithEvents _animationImageList As System.Windows.Forms.ImageList
	Friend WithEvents Label1 As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows form Designer
	'It can be modified using the Windows form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ApplyMethodProgressForm))
		Me._animationTimer = New System.Windows.Forms.Timer(Me.components)
		Me._animationPictureBox = New System.Windows.Forms.PictureBox
		Me._animationImageList = New System.Windows.Forms.ImageList(Me.components)
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'_animationTimer
		'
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
		Me._animationImageList.ImageSize = New System.Drawing.Size(32, 32)
		Me._animationImageList.ImageStream = CType(resources.GetObject("_animationImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me._animationImageList.TransparentColor = System.Drawing.Color.Transparent
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(96, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(96, 16)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Please wait..."
		'
		'ApplyMethodProgressForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(242, 63)
		Me.ControlBox = False
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me._animationPictureBox)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ApplyMethodProgressForm"
		Me.ShowInTaskbar = False
		Me.Text = "Applying Evaluation Method"
		Me.ResumeLayout(False)

	End Sub

End Class
