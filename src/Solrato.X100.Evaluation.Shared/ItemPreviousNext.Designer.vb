Partial Public Class ItemPreviousNext
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ItemPreviousNext))
        Me._nextButton = New System.Windows.Forms.Button()
        Me._dropDownButton = New System.Windows.Forms.Button()
        Me._previousButton = New System.Windows.Forms.Button()
        Me._dropDownClickTimer = New System.Windows.Forms.Timer(Me.components)
        Me._panel = New System.Windows.Forms.Panel()
        Me._textBoxPanel = New System.Windows.Forms.Panel()
        Me._textBox = New System.Windows.Forms.TextBox()
        Me._panel.SuspendLayout()
        Me._textBoxPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_nextButton
        '
        Me._nextButton.BackColor = System.Drawing.SystemColors.Control
        Me._nextButton.Dock = System.Windows.Forms.DockStyle.Right
        Me._nextButton.Image = CType(resources.GetObject("_nextButton.Image"), System.Drawing.Image)
        Me._nextButton.Location = New System.Drawing.Point(252, 0)
        Me._nextButton.Name = "_nextButton"
        Me._nextButton.Size = New System.Drawing.Size(24, 20)
        Me._nextButton.TabIndex = 4
        Me._nextButton.UseVisualStyleBackColor = False
        '
        '_dropDownButton
        '
        Me._dropDownButton.BackColor = System.Drawing.SystemColors.Control
        Me._dropDownButton.Dock = System.Windows.Forms.DockStyle.Right
        Me._dropDownButton.Image = CType(resources.GetObject("_dropDownButton.Image"), System.Drawing.Image)
        Me._dropDownButton.Location = New System.Drawing.Point(228, 0)
        Me._dropDownButton.Name = "_dropDownButton"
        Me._dropDownButton.Size = New System.Drawing.Size(24, 20)
        Me._dropDownButton.TabIndex = 3
        Me._dropDownButton.UseVisualStyleBackColor = False
        '
        '_previousButton
        '
        Me._previousButton.BackColor = System.Drawing.SystemColors.Control
        Me._previousButton.Dock = System.Windows.Forms.DockStyle.Left
        Me._previousButton.Image = CType(resources.GetObject("_previousButton.Image"), System.Drawing.Image)
        Me._previousButton.Location = New System.Drawing.Point(0, 0)
        Me._previousButton.Name = "_previousButton"
        Me._previousButton.Size = New System.Drawing.Size(24, 20)
        Me._previousButton.TabIndex = 0
        Me._previousButton.UseVisualStyleBackColor = False
        '
        '_dropDownClickTimer
        '
        Me._dropDownClickTimer.Interval = 1
        '
        '_panel
        '
        Me._panel.BackColor = System.Drawing.SystemColors.Window
        Me._panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._panel.Controls.Add(Me._textBoxPanel)
        Me._panel.Controls.Add(Me._dropDownButton)
        Me._panel.Controls.Add(Me._previousButton)
        Me._panel.Controls.Add(Me._nextButton)
        Me._panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._panel.Location = New System.Drawing.Point(0, 0)
        Me._panel.Name = "_panel"
        Me._panel.Size = New System.Drawing.Size(280, 24)
        Me._panel.TabIndex = 13
        '
        '_textBoxPanel
        '
        Me._textBoxPanel.Controls.Add(Me._textBox)
        Me._textBoxPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._textBoxPanel.Location = New System.Drawing.Point(24, 0)
        Me._textBoxPanel.Name = "_textBoxPanel"
        Me._textBoxPanel.Size = New System.Drawing.Size(204, 20)
        Me._textBoxPanel.TabIndex = 1
        '
        '_textBox
        '
        Me._textBox.BackColor = System.Drawing.Color.White
        Me._textBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._textBox.Cursor = System.Windows.Forms.Cursors.Arrow
        Me._textBox.Location = New System.Drawing.Point(32, 4)
        Me._textBox.Name = "_textBox"
        Me._textBox.ReadOnly = True
        Me._textBox.Size = New System.Drawing.Size(160, 13)
        Me._textBox.TabIndex = 2
        Me._textBox.TabStop = False
        '
        'ItemPreviousNext
        '
        Me.Controls.Add(Me._panel)
        Me.Name = "ItemPreviousNext"
        Me.Size = New System.Drawing.Size(280, 24)
        Me._panel.ResumeLayout(False)
        Me._textBoxPanel.ResumeLayout(False)
        Me._textBoxPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _nextButton As System.Windows.Forms.Button
    Friend WithEvents _dropDownButton As System.Windows.Forms.Button
    Friend WithEvents _previousButton As System.Windows.Forms.Button
    Private WithEvents _dropDownClickTimer As System.Windows.Forms.Timer
    Private WithEvents _panel As System.Windows.Forms.Panel
    Friend WithEvents _textBox As System.Windows.Forms.TextBox
    Private WithEvents _textBoxPanel As System.Windows.Forms.Panel

End Class
