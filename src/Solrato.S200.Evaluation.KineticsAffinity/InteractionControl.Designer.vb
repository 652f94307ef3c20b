Partial Class InteractionControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _plusLabel As System.Windows.Forms.Label
    Friend WithEvents _pictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _kaTextBox As System.Windows.Forms.TextBox
    Private WithEvents _kdTextBox As System.Windows.Forms.TextBox
    Private WithEvents _R1Cb As System.Windows.Forms.ComboBox
    Private WithEvents _R3Cb As System.Windows.Forms.ComboBox
    Private WithEvents _R2Cb As System.Windows.Forms.ComboBox
    Friend WithEvents _numberLabel As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InteractionControl))
        Me._R1Cb = New System.Windows.Forms.ComboBox()
        Me._R3Cb = New System.Windows.Forms.ComboBox()
        Me._R2Cb = New System.Windows.Forms.ComboBox()
        Me._plusLabel = New System.Windows.Forms.Label()
        Me._pictureBox = New System.Windows.Forms.PictureBox()
        Me._kaTextBox = New System.Windows.Forms.TextBox()
        Me._kdTextBox = New System.Windows.Forms.TextBox()
        Me._numberLabel = New System.Windows.Forms.Label()
        CType(Me._pictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_R1Cb
        '
        Me._R1Cb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._R1Cb.Location = New System.Drawing.Point(32, 4)
        Me._R1Cb.Name = "_R1Cb"
        Me._R1Cb.Size = New System.Drawing.Size(64, 21)
        Me._R1Cb.TabIndex = 0
        '
        '_R3Cb
        '
        Me._R3Cb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._R3Cb.Location = New System.Drawing.Point(240, 4)
        Me._R3Cb.Name = "_R3Cb"
        Me._R3Cb.Size = New System.Drawing.Size(64, 21)
        Me._R3Cb.TabIndex = 1
        '
        '_R2Cb
        '
        Me._R2Cb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._R2Cb.Location = New System.Drawing.Point(120, 4)
        Me._R2Cb.Name = "_R2Cb"
        Me._R2Cb.Size = New System.Drawing.Size(64, 21)
        Me._R2Cb.TabIndex = 2
        '
        '_plusLabel
        '
        Me._plusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._plusLabel.Location = New System.Drawing.Point(100, 6)
        Me._plusLabel.Name = "_plusLabel"
        Me._plusLabel.Size = New System.Drawing.Size(16, 16)
        Me._plusLabel.TabIndex = 3
        Me._plusLabel.Text = "+"
        Me._plusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_pictureBox
        '
        Me._pictureBox.Image = CType(resources.GetObject("_pictureBox.Image"), System.Drawing.Image)
        Me._pictureBox.Location = New System.Drawing.Point(200, 8)
        Me._pictureBox.Name = "_pictureBox"
        Me._pictureBox.Size = New System.Drawing.Size(24, 16)
        Me._pictureBox.TabIndex = 4
        Me._pictureBox.TabStop = False
        '
        '_kaTextBox
        '
        Me._kaTextBox.Location = New System.Drawing.Point(352, 5)
        Me._kaTextBox.Name = "_kaTextBox"
        Me._kaTextBox.Size = New System.Drawing.Size(70, 20)
        Me._kaTextBox.TabIndex = 5
        '
        '_kdTextBox
        '
        Me._kdTextBox.Location = New System.Drawing.Point(440, 5)
        Me._kdTextBox.Name = "_kdTextBox"
        Me._kdTextBox.Size = New System.Drawing.Size(70, 20)
        Me._kdTextBox.TabIndex = 6
        '
        '_numberLabel
        '
        Me._numberLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._numberLabel.Location = New System.Drawing.Point(5, 8)
        Me._numberLabel.Name = "_numberLabel"
        Me._numberLabel.Size = New System.Drawing.Size(19, 16)
        Me._numberLabel.TabIndex = 7
        Me._numberLabel.Text = "5"
        Me._numberLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InteractionControl
        '
        Me.Controls.Add(Me._numberLabel)
        Me.Controls.Add(Me._kdTextBox)
        Me.Controls.Add(Me._kaTextBox)
        Me.Controls.Add(Me._pictureBox)
        Me.Controls.Add(Me._plusLabel)
        Me.Controls.Add(Me._R2Cb)
        Me.Controls.Add(Me._R3Cb)
        Me.Controls.Add(Me._R1Cb)
        Me.Name = "InteractionControl"
        Me.Size = New System.Drawing.Size(528, 26)
        CType(Me._pictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
