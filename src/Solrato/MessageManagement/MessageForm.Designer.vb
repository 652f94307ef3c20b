Option Strict On

Namespace MessageManagement

  Partial Friend Class MessageForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
        If Not components Is Nothing Then
          components.Dispose()
        End If
      End If
      MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents iconImageList As System.Windows.Forms.ImageList
    Private _helpButton As System.Windows.Forms.Button
    Private _firstButton As System.Windows.Forms.Button
    Private _secondButton As System.Windows.Forms.Button
    Private _thirdButton As System.Windows.Forms.Button
    Private WithEvents _messageRichTextBox As System.Windows.Forms.RichTextBox
    Private WithEvents _levelPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _largeImageList As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MessageForm))
      Me._thirdButton = New System.Windows.Forms.Button
      Me._helpButton = New System.Windows.Forms.Button
      Me.iconImageList = New System.Windows.Forms.ImageList(Me.components)
      Me._messageRichTextBox = New System.Windows.Forms.RichTextBox
      Me._levelPictureBox = New System.Windows.Forms.PictureBox
      Me._largeImageList = New System.Windows.Forms.ImageList(Me.components)
      Me._secondButton = New System.Windows.Forms.Button
      Me._firstButton = New System.Windows.Forms.Button
      Me.SuspendLayout()
      '
      '_thirdButton
      '
      Me._thirdButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me._thirdButton.BackColor = System.Drawing.SystemColors.Control
      Me._thirdButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me._thirdButton.Location = New System.Drawing.Point(176, 96)
      Me._thirdButton.Name = "_thirdButton"
      Me._thirdButton.TabIndex = 0
      Me._thirdButton.Text = "Third"
      '
      '_helpButton
      '
      Me._helpButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me._helpButton.BackColor = System.Drawing.SystemColors.Control
      Me._helpButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me._helpButton.Location = New System.Drawing.Point(256, 96)
      Me._helpButton.Name = "_helpButton"
      Me._helpButton.TabIndex = 3
      Me._helpButton.Text = "&Help"
      '
      'iconImageList
      '
      Me.iconImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
      Me.iconImageList.ImageSize = New System.Drawing.Size(16, 16)
      Me.iconImageList.ImageStream = CType(resources.GetObject("iconImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
      Me.iconImageList.TransparentColor = System.Drawing.Color.Transparent
      '
      '_messageRichTextBox
      '
      Me._messageRichTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me._messageRichTextBox.BackColor = System.Drawing.SystemColors.Control
      Me._messageRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me._messageRichTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me._messageRichTextBox.Location = New System.Drawing.Point(56, 8)
      Me._messageRichTextBox.Name = "_messageRichTextBox"
      Me._messageRichTextBox.ReadOnly = True
      Me._messageRichTextBox.Size = New System.Drawing.Size(280, 72)
      Me._messageRichTextBox.TabIndex = 5
      Me._messageRichTextBox.Text = ""
      '
      '_levelPictureBox
      '
      Me._levelPictureBox.Location = New System.Drawing.Point(8, 16)
      Me._levelPictureBox.Name = "_levelPictureBox"
      Me._levelPictureBox.Size = New System.Drawing.Size(32, 32)
      Me._levelPictureBox.TabIndex = 6
      Me._levelPictureBox.TabStop = False
      '
      '_largeImageList
      '
      Me._largeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
      Me._largeImageList.ImageSize = New System.Drawing.Size(32, 32)
      Me._largeImageList.ImageStream = CType(resources.GetObject("_largeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
      Me._largeImageList.TransparentColor = System.Drawing.Color.Transparent
      '
      '_secondButton
      '
      Me._secondButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me._secondButton.BackColor = System.Drawing.SystemColors.Control
      Me._secondButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me._secondButton.Location = New System.Drawing.Point(96, 96)
      Me._secondButton.Name = "_secondButton"
      Me._secondButton.TabIndex = 7
      Me._secondButton.Text = "Second"
      '
      '_firstButton
      '
      Me._firstButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me._firstButton.BackColor = System.Drawing.SystemColors.Control
      Me._firstButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me._firstButton.Location = New System.Drawing.Point(16, 96)
      Me._firstButton.Name = "_firstButton"
      Me._firstButton.TabIndex = 8
      Me._firstButton.Text = "First"
      '
      'MessageForm
      '
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.ClientSize = New System.Drawing.Size(346, 135)
      Me.ControlBox = False
      Me.Controls.AddRange(New System.Windows.Forms.Control() {Me._firstButton, Me._secondButton, Me._levelPictureBox, Me._messageRichTextBox, Me._helpButton, Me._thirdButton})
      Me.ForeColor = System.Drawing.Color.Black
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "MessageForm"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "MessageForm"
      Me.ResumeLayout(False)

    End Sub

  End Class

End Namespace
