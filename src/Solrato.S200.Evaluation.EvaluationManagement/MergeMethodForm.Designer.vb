<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MergeMethodForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._okButton = New System.Windows.Forms.Button()
        Me._descriptionLabel = New System.Windows.Forms.Label()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._skipButton = New System.Windows.Forms.Button()
        Me._treeView = New System.Windows.Forms.TreeView()
        Me._imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(224, 331)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 2
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_descriptionLabel
        '
        Me._descriptionLabel.AutoSize = True
        Me._descriptionLabel.Location = New System.Drawing.Point(12, 9)
        Me._descriptionLabel.Name = "_descriptionLabel"
        Me._descriptionLabel.Size = New System.Drawing.Size(264, 13)
        Me._descriptionLabel.TabIndex = 4
        Me._descriptionLabel.Text = "Select the {0} evaluation to be included in the method."
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 331)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 1
        Me._helpButton.Text = "Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_skipButton
        '
        Me._skipButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._skipButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._skipButton.Location = New System.Drawing.Point(305, 331)
        Me._skipButton.Name = "_skipButton"
        Me._skipButton.Size = New System.Drawing.Size(75, 23)
        Me._skipButton.TabIndex = 3
        Me._skipButton.Text = "Skip"
        Me._skipButton.UseVisualStyleBackColor = True
        '
        '_treeView
        '
        Me._treeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._treeView.HideSelection = False
        Me._treeView.ImageIndex = 0
        Me._treeView.ImageList = Me._imageList
        Me._treeView.Location = New System.Drawing.Point(12, 36)
        Me._treeView.Name = "_treeView"
        Me._treeView.SelectedImageIndex = 0
        Me._treeView.ShowPlusMinus = False
        Me._treeView.Size = New System.Drawing.Size(368, 289)
        Me._treeView.TabIndex = 0
        '
        '_imageList
        '
        Me._imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me._imageList.ImageSize = New System.Drawing.Size(16, 16)
        Me._imageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'MergeMethodForm
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._skipButton
        Me.ClientSize = New System.Drawing.Size(392, 366)
        Me.ControlBox = False
        Me.Controls.Add(Me._treeView)
        Me.Controls.Add(Me._skipButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._descriptionLabel)
        Me.Controls.Add(Me._okButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "MergeMethodForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save Evaluation Method"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _descriptionLabel As System.Windows.Forms.Label
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _skipButton As System.Windows.Forms.Button
    Private WithEvents _treeView As System.Windows.Forms.TreeView
    Private WithEvents _imageList As System.Windows.Forms.ImageList
End Class
