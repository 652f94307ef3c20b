<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenDialogBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpenDialogBox))
        Me._helpButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._openButton = New System.Windows.Forms.Button()
        Me._filesImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._dataDeluxListView = New Solrato.X100.SharedModules.DeluxListView()
        Me._evaluateButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 462)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 1
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(586, 462)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_openButton
        '
        Me._openButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._openButton.Location = New System.Drawing.Point(508, 462)
        Me._openButton.Name = "_openButton"
        Me._openButton.Size = New System.Drawing.Size(75, 23)
        Me._openButton.TabIndex = 2
        Me._openButton.Text = "&Open"
        Me._openButton.UseVisualStyleBackColor = True
        '
        '_filesImageList
        '
        Me._filesImageList.ImageStream = CType(resources.GetObject("_filesImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._filesImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._filesImageList.Images.SetKeyName(0, "Workflow.ico")
        Me._filesImageList.Images.SetKeyName(1, "blr.ico")
        Me._filesImageList.Images.SetKeyName(2, "blw.ico")
        Me._filesImageList.Images.SetKeyName(3, "bme.ico")
        '
        '_dataDeluxListView
        '
        Me._dataDeluxListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._dataDeluxListView.FullRowSelect = True
        Me._dataDeluxListView.HideSelection = False
        Me._dataDeluxListView.Location = New System.Drawing.Point(12, 12)
        Me._dataDeluxListView.MultiSelect = False
        Me._dataDeluxListView.Name = "_dataDeluxListView"
        Me._dataDeluxListView.Size = New System.Drawing.Size(649, 444)
        Me._dataDeluxListView.SmallImageList = Me._filesImageList
        Me._dataDeluxListView.TabIndex = 0
        Me._dataDeluxListView.UseCompatibleStateImageBehavior = False
        Me._dataDeluxListView.View = System.Windows.Forms.View.Details
        '
        '_evaluateButton
        '
        Me._evaluateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._evaluateButton.Location = New System.Drawing.Point(431, 462)
        Me._evaluateButton.Name = "_evaluateButton"
        Me._evaluateButton.Size = New System.Drawing.Size(75, 23)
        Me._evaluateButton.TabIndex = 4
        Me._evaluateButton.Text = "&Evaluate"
        Me._evaluateButton.UseVisualStyleBackColor = True
        '
        'SimpleOpenDialogBox
        '
        Me.AcceptButton = Me._openButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(673, 497)
        Me.Controls.Add(Me._evaluateButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._openButton)
        Me.Controls.Add(Me._dataDeluxListView)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 500)
        Me.Name = "SimpleOpenDialogBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Open"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _dataDeluxListView As Solrato.X100.SharedModules.DeluxListView
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _openButton As System.Windows.Forms.Button
    Friend WithEvents _filesImageList As System.Windows.Forms.ImageList
    Private WithEvents _evaluateButton As System.Windows.Forms.Button
End Class
