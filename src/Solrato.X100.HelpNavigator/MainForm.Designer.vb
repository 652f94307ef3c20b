<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me._contentWebBrowser = New System.Windows.Forms.WebBrowser()
        Me._toolStrip = New System.Windows.Forms.ToolStrip()
        Me._tutorialToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._showTopicTimer = New System.Windows.Forms.Timer(Me.components)
        Me._backwardToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._forwardToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._printToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_contentWebBrowser
        '
        Me._contentWebBrowser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._contentWebBrowser.IsWebBrowserContextMenuEnabled = False
        Me._contentWebBrowser.Location = New System.Drawing.Point(0, 28)
        Me._contentWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me._contentWebBrowser.Name = "_contentWebBrowser"
        Me._contentWebBrowser.Size = New System.Drawing.Size(490, 651)
        Me._contentWebBrowser.TabIndex = 0
        '
        '_toolStrip
        '
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._tutorialToolStripButton, Me._backwardToolStripButton, Me._forwardToolStripButton, Me._printToolStripButton})
        Me._toolStrip.Location = New System.Drawing.Point(0, 0)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(490, 25)
        Me._toolStrip.TabIndex = 0
        Me._toolStrip.Text = "On Top"
        '
        '_tutorialToolStripButton
        '
        Me._tutorialToolStripButton.CheckOnClick = True
        Me._tutorialToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._tutorialToolStripButton.Image = CType(resources.GetObject("_tutorialToolStripButton.Image"), System.Drawing.Image)
        Me._tutorialToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._tutorialToolStripButton.Name = "_tutorialToolStripButton"
        Me._tutorialToolStripButton.Size = New System.Drawing.Size(74, 22)
        Me._tutorialToolStripButton.Text = "Start Tutorial"
        '
        '_backwardToolStripButton
        '
        Me._backwardToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._backwardToolStripButton.Image = CType(resources.GetObject("_backwardToolStripButton.Image"), System.Drawing.Image)
        Me._backwardToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._backwardToolStripButton.Name = "_backwardToolStripButton"
        Me._backwardToolStripButton.Size = New System.Drawing.Size(27, 22)
        Me._backwardToolStripButton.Text = "<<"
        '
        '_forwardToolStripButton
        '
        Me._forwardToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._forwardToolStripButton.Image = CType(resources.GetObject("_forwardToolStripButton.Image"), System.Drawing.Image)
        Me._forwardToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._forwardToolStripButton.Name = "_forwardToolStripButton"
        Me._forwardToolStripButton.Size = New System.Drawing.Size(27, 22)
        Me._forwardToolStripButton.Text = ">>"
        '
        '_printToolStripButton
        '
        Me._printToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._printToolStripButton.Image = CType(resources.GetObject("_printToolStripButton.Image"), System.Drawing.Image)
        Me._printToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._printToolStripButton.Name = "_printToolStripButton"
        Me._printToolStripButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._printToolStripButton.Size = New System.Drawing.Size(33, 22)
        Me._printToolStripButton.Text = "&Print"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 676)
        Me.Controls.Add(Me._contentWebBrowser)
        Me.Controls.Add(Me._toolStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.ShowInTaskbar = False
        Me.Text = "Support Navigator"
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _contentWebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _tutorialToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _showTopicTimer As System.Windows.Forms.Timer
    Friend WithEvents _backwardToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _forwardToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _printToolStripButton As System.Windows.Forms.ToolStripButton

End Class
