Partial Public Class TextBoxDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
    Friend WithEvents _textBox As System.Windows.Forms.TextBox
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._textBox = New System.Windows.Forms.TextBox
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._closeButton = New System.Windows.Forms.Button
        Me._buttonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_textBox
        '
        Me._textBox.BackColor = System.Drawing.SystemColors.Window
        Me._textBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._textBox.Location = New System.Drawing.Point(3, 3)
        Me._textBox.Multiline = True
        Me._textBox.Name = "_textBox"
        Me._textBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me._textBox.Size = New System.Drawing.Size(394, 343)
        Me._textBox.TabIndex = 0
        Me._textBox.Text = ""
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 346)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(394, 32)
        Me._buttonPanel.TabIndex = 1
        '
        '_closeButton
        '
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(96, 8)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 24)
        Me._closeButton.TabIndex = 0
        Me._closeButton.Text = "Close"
        '
        'TextBoxDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(400, 381)
        Me.Controls.Add(Me._textBox)
        Me.Controls.Add(Me._buttonPanel)
        Me.DockPadding.All = 3
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextBoxDialog"
        Me.ShowInTaskbar = False
        Me.Text = "TextBoxDialog"
        Me._buttonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
