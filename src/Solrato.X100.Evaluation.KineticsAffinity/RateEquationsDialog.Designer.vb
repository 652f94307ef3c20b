Partial Friend Class RateEquationsDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _textBox As System.Windows.Forms.TextBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._textBox = New System.Windows.Forms.TextBox()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._buttonPanel.SuspendLayout()
        Me.SuspendLayout()
        Me._textBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._textBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._textBox.Location = New System.Drawing.Point(3, 3)
        Me._textBox.Multiline = True
        Me._textBox.Name = "_textBox"
        Me._textBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me._textBox.Size = New System.Drawing.Size(286, 237)
        Me._textBox.TabIndex = 0
        Me._textBox.Text = "TextBox1"
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 240)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(286, 30)
        Me._buttonPanel.TabIndex = 1
        Me._closeButton.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me._closeButton.Location = New System.Drawing.Point(206, 5)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 24)
        Me._closeButton.TabIndex = 0
        Me._closeButton.Text = "Close"
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "Help"
        Me.AcceptButton = Me._closeButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me._textBox)
        Me.Controls.Add(Me._buttonPanel)
        Me.DockPadding.All = 3
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RateEquationsDialog"
        Me.ShowInTaskbar = False
        Me.Text = "RateEquationsDialog"
        Me._buttonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
