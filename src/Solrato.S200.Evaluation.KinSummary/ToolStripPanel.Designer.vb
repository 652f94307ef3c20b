<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolStripPanel
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Designer
    Private WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents _settingsButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _panel As System.Windows.Forms.Panel
    Private WithEvents _toolsDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents _separator As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _showSelectedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _hideSelectedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _showAllMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _hideAllMenuItem As System.Windows.Forms.ToolStripMenuItem

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ToolStripPanel))
        Me._toolStrip = New System.Windows.Forms.ToolStrip()
        Me._settingsButton = New System.Windows.Forms.ToolStripButton()
        Me._panel = New System.Windows.Forms.Panel()
        Me._toolsDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me._showSelectedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._hideSelectedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._showAllMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._hideAllMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._separator = New System.Windows.Forms.ToolStripSeparator()
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_toolStrip
        '
        Me._toolStrip.BackColor = System.Drawing.Color.Transparent
        Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._settingsButton, Me._toolsDropDownButton})
        Me._toolStrip.Location = New System.Drawing.Point(0, 0)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(250, 25)
        Me._toolStrip.TabIndex = 0
        Me._toolStrip.Text = "ToolStrip"
        '
        '_settingsButton
        '
        Me._settingsButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._settingsButton.Image = CType(resources.GetObject("_settingsButton.Image"), System.Drawing.Image)
        Me._settingsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._settingsButton.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me._settingsButton.Name = "_settingsButton"
        Me._settingsButton.Size = New System.Drawing.Size(119, 22)
        Me._settingsButton.Text = "Table Columns..."
        '
        '_panel
        '
        Me._panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._panel.Location = New System.Drawing.Point(0, 25)
        Me._panel.Name = "_panel"
        Me._panel.Size = New System.Drawing.Size(250, 225)
        Me._panel.TabIndex = 1
        '
        '_toolsDropDownButton
        '
        Me._toolsDropDownButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._toolsDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._toolsDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._showSelectedMenuItem, Me._hideSelectedMenuItem, Me._separator, Me._showAllMenuItem, Me._hideAllMenuItem})
        Me._toolsDropDownButton.Image = CType(resources.GetObject("_toolsDropDownButton.Image"), System.Drawing.Image)
        Me._toolsDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._toolsDropDownButton.Name = "_toolsDropDownButton"
        Me._toolsDropDownButton.Size = New System.Drawing.Size(49, 22)
        Me._toolsDropDownButton.Text = "Tools"
        Me._toolsDropDownButton.Visible = False
        '
        '_showSelectedMenuItem
        '
        Me._showSelectedMenuItem.Name = "_showSelectedMenuItem"
        Me._showSelectedMenuItem.Size = New System.Drawing.Size(152, 22)
        Me._showSelectedMenuItem.Text = "Show Selected"
        '
        '_hideSelectedMenuItem
        '
        Me._hideSelectedMenuItem.Name = "_hideSelectedMenuItem"
        Me._hideSelectedMenuItem.Size = New System.Drawing.Size(152, 22)
        Me._hideSelectedMenuItem.Text = "Hide Selected"
        '
        '_showAllMenuItem
        '
        Me._showAllMenuItem.Name = "_showAllMenuItem"
        Me._showAllMenuItem.Size = New System.Drawing.Size(152, 22)
        Me._showAllMenuItem.Text = "Show All"
        '
        '_hideAllMenuItem
        '
        Me._hideAllMenuItem.Name = "_hideAllMenuItem"
        Me._hideAllMenuItem.Size = New System.Drawing.Size(152, 22)
        Me._hideAllMenuItem.Text = "Hide All"
        '
        '_separator
        '
        Me._separator.Name = "_separator"
        Me._separator.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._panel)
        Me.Controls.Add(Me._toolStrip)
        Me.Name = "ToolStripPanel"
        Me.Size = New System.Drawing.Size(250, 250)
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
