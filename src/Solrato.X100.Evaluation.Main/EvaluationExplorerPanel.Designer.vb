Option Strict On
Option Explicit On

Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvaluationExplorerPanel
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    '
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EvaluationExplorerPanel))
        Me._pinToolStrip = New System.Windows.Forms.ToolStrip
        Me._panelTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel
        Me._hideButton = New System.Windows.Forms.ToolStripButton
        Me._lockButton = New System.Windows.Forms.ToolStripButton
        Me._editRemoveButtonToolStrip = New System.Windows.Forms.ToolStrip
        Me._removeToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._editToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._removeDisabledToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._editDisabledToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._popUpBaseMenu = New System.Windows.Forms.ContextMenu
        Me._treeviewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._treeview = New System.Windows.Forms.TreeView
        Me._rightPanel = New System.Windows.Forms.Panel
        Me._toolStripsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._pinToolStrip.SuspendLayout()
        Me._editRemoveButtonToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_pinToolStrip
        '
        Me._pinToolStrip.AutoSize = False
        Me._pinToolStrip.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me._pinToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._pinToolStrip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me._pinToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._panelTitleToolStripLabel, Me._hideButton, Me._lockButton})
        Me._pinToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me._pinToolStrip.Location = New System.Drawing.Point(0, 0)
        Me._pinToolStrip.Name = "_pinToolStrip"
        Me._pinToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me._pinToolStrip.Size = New System.Drawing.Size(166, 21)
        Me._pinToolStrip.TabIndex = 0
        Me._pinToolStrip.Text = "ToolStrip1"
        '
        '_panelTitleToolStripLabel
        '
        Me._panelTitleToolStripLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me._panelTitleToolStripLabel.Name = "_panelTitleToolStripLabel"
        Me._panelTitleToolStripLabel.Size = New System.Drawing.Size(100, 18)
        Me._panelTitleToolStripLabel.Text = "Evaluation Explorer"
        '
        '_hideButton
        '
        Me._hideButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._hideButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._hideButton.Image = CType(resources.GetObject("_hideButton.Image"), System.Drawing.Image)
        Me._hideButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me._hideButton.Name = "_hideButton"
        Me._hideButton.Size = New System.Drawing.Size(23, 18)
        Me._hideButton.Text = "Lock"
        '
        '_lockButton
        '
        Me._lockButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me._lockButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._lockButton.Image = CType(resources.GetObject("_lockButton.Image"), System.Drawing.Image)
        Me._lockButton.ImageTransparentColor = System.Drawing.Color.Transparent
        Me._lockButton.Name = "_lockButton"
        Me._lockButton.Size = New System.Drawing.Size(23, 18)
        Me._lockButton.Text = "Hide"
        '
        '_editRemoveButtonToolStrip
        '
        Me._editRemoveButtonToolStrip.AutoSize = False
        Me._editRemoveButtonToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._editRemoveButtonToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._removeToolStripButton, Me._editToolStripButton, Me._removeDisabledToolStripButton, Me._editDisabledToolStripButton})
        Me._editRemoveButtonToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me._editRemoveButtonToolStrip.Location = New System.Drawing.Point(0, 21)
        Me._editRemoveButtonToolStrip.Name = "_editRemoveButtonToolStrip"
        Me._editRemoveButtonToolStrip.Size = New System.Drawing.Size(166, 25)
        Me._editRemoveButtonToolStrip.TabIndex = 1
        Me._editRemoveButtonToolStrip.Text = "ToolStrip2"
        '
        '_removeToolStripButton
        '
        Me._removeToolStripButton.Image = CType(resources.GetObject("_removeToolStripButton.Image"), System.Drawing.Image)
        Me._removeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._removeToolStripButton.Name = "_removeToolStripButton"
        Me._removeToolStripButton.Size = New System.Drawing.Size(66, 22)
        Me._removeToolStripButton.Text = "Remove"
        '
        '_editToolStripButton
        '
        Me._editToolStripButton.Image = CType(resources.GetObject("_editToolStripButton.Image"), System.Drawing.Image)
        Me._editToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._editToolStripButton.Name = "_editToolStripButton"
        Me._editToolStripButton.Size = New System.Drawing.Size(45, 22)
        Me._editToolStripButton.Text = "Edit"
        '
        '_removeDisabledToolStripButton
        '
        Me._removeDisabledToolStripButton.Image = CType(resources.GetObject("_removeDisabledToolStripButton.Image"), System.Drawing.Image)
        Me._removeDisabledToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._removeDisabledToolStripButton.Name = "_removeDisabledToolStripButton"
        Me._removeDisabledToolStripButton.Size = New System.Drawing.Size(66, 20)
        Me._removeDisabledToolStripButton.Text = "Remove"
        '
        '_editDisabledToolStripButton
        '
        Me._editDisabledToolStripButton.Image = CType(resources.GetObject("_editDisabledToolStripButton.Image"), System.Drawing.Image)
        Me._editDisabledToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._editDisabledToolStripButton.Name = "_editDisabledToolStripButton"
        Me._editDisabledToolStripButton.Size = New System.Drawing.Size(45, 20)
        Me._editDisabledToolStripButton.Text = "Edit"
        '
        '_treeviewImageList
        '
        Me._treeviewImageList.ImageStream = CType(resources.GetObject("_treeviewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._treeviewImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._treeviewImageList.Images.SetKeyName(0, "")
        Me._treeviewImageList.Images.SetKeyName(1, "")
        '
        '_treeview
        '
        Me._treeview.BackColor = System.Drawing.SystemColors.Window
        Me._treeview.ContextMenu = Me._popUpBaseMenu
        Me._treeview.Dock = System.Windows.Forms.DockStyle.Fill
        Me._treeview.HideSelection = False
        Me._treeview.ImageIndex = 0
        Me._treeview.ImageList = Me._treeviewImageList
        Me._treeview.LabelEdit = True
        Me._treeview.Location = New System.Drawing.Point(0, 46)
        Me._treeview.Name = "_treeview"
        Me._treeview.SelectedImageIndex = 0
        Me._treeview.ShowRootLines = False
        Me._treeview.Size = New System.Drawing.Size(166, 436)
        Me._treeview.TabIndex = 3
        '
        '_rightPanel
        '
        Me._rightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._rightPanel.Location = New System.Drawing.Point(166, 0)
        Me._rightPanel.Name = "_rightPanel"
        Me._rightPanel.Size = New System.Drawing.Size(5, 482)
        Me._rightPanel.TabIndex = 4
        '
        '_toolStripsImageList
        '
        Me._toolStripsImageList.ImageStream = CType(resources.GetObject("_toolStripsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._toolStripsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._toolStripsImageList.Images.SetKeyName(0, "Explorer.ico")
        '
        'EvaluationExplorerPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._treeview)
        Me.Controls.Add(Me._editRemoveButtonToolStrip)
        Me.Controls.Add(Me._pinToolStrip)
        Me.Controls.Add(Me._rightPanel)
        Me.Name = "EvaluationExplorerPanel"
        Me.Size = New System.Drawing.Size(171, 482)
        Me._pinToolStrip.ResumeLayout(False)
        Me._pinToolStrip.PerformLayout()
        Me._editRemoveButtonToolStrip.ResumeLayout(False)
        Me._editRemoveButtonToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _pinToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _panelTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _editRemoveButtonToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _hideButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _lockButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _removeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _editToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _removeDisabledToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _editDisabledToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _popUpBaseMenu As System.Windows.Forms.ContextMenu
    Private WithEvents _treeviewImageList As System.Windows.Forms.ImageList
    Private WithEvents _treeview As System.Windows.Forms.TreeView
    Friend WithEvents _rightPanel As System.Windows.Forms.Panel
    Friend WithEvents _toolStripsImageList As System.Windows.Forms.ImageList
    Friend WithEvents _explorerTitleToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _toolBarToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents _hideToolStripButton As System.Windows.Forms.ToolStripButton

End Class
