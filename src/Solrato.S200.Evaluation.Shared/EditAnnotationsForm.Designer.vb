<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditAnnotationsForm
    Inherits System.Windows.Forms.Form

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
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._globalSaveCheckBox = New System.Windows.Forms.CheckBox()
        Me._deleteButton = New System.Windows.Forms.Button()
        Me._addCommentButton = New System.Windows.Forms.Button()
        Me._addAnnotationButton = New System.Windows.Forms.Button()
        Me._annotationsTreeView = New System.Windows.Forms.TreeView()
        Me._usePreferenceSettingsButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(238, 418)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(95, 24)
        Me._cancelButton.TabIndex = 8
        Me._cancelButton.Text = "&Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._okButton.Location = New System.Drawing.Point(137, 418)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(95, 24)
        Me._okButton.TabIndex = 7
        Me._okButton.Text = "&OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(11, 418)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(95, 24)
        Me._helpButton.TabIndex = 6
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_globalSaveCheckBox
        '
        Me._globalSaveCheckBox.AutoSize = True
        Me._globalSaveCheckBox.Location = New System.Drawing.Point(11, 385)
        Me._globalSaveCheckBox.Name = "_globalSaveCheckBox"
        Me._globalSaveCheckBox.Size = New System.Drawing.Size(172, 17)
        Me._globalSaveCheckBox.TabIndex = 5
        Me._globalSaveCheckBox.Text = "Save Annotations As Template"
        Me._globalSaveCheckBox.UseVisualStyleBackColor = True
        '
        '_deleteButton
        '
        Me._deleteButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._deleteButton.Location = New System.Drawing.Point(238, 71)
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(95, 24)
        Me._deleteButton.TabIndex = 3
        Me._deleteButton.Text = "&Delete"
        Me._deleteButton.UseVisualStyleBackColor = True
        '
        '_addCommentButton
        '
        Me._addCommentButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._addCommentButton.Location = New System.Drawing.Point(238, 41)
        Me._addCommentButton.Name = "_addCommentButton"
        Me._addCommentButton.Size = New System.Drawing.Size(95, 24)
        Me._addCommentButton.TabIndex = 2
        Me._addCommentButton.Text = "Add &Comment"
        Me._addCommentButton.UseVisualStyleBackColor = True
        '
        '_addAnnotationButton
        '
        Me._addAnnotationButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._addAnnotationButton.Location = New System.Drawing.Point(238, 11)
        Me._addAnnotationButton.Name = "_addAnnotationButton"
        Me._addAnnotationButton.Size = New System.Drawing.Size(95, 24)
        Me._addAnnotationButton.TabIndex = 1
        Me._addAnnotationButton.Text = "Add &Annotation"
        Me._addAnnotationButton.UseVisualStyleBackColor = True
        '
        '_annotationsTreeView
        '
        Me._annotationsTreeView.Location = New System.Drawing.Point(11, 11)
        Me._annotationsTreeView.Name = "_annotationsTreeView"
        Me._annotationsTreeView.Size = New System.Drawing.Size(221, 368)
        Me._annotationsTreeView.TabIndex = 0
        '
        '_usePreferenceSettingsButton
        '
        Me._usePreferenceSettingsButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._usePreferenceSettingsButton.Location = New System.Drawing.Point(238, 122)
        Me._usePreferenceSettingsButton.Name = "_usePreferenceSettingsButton"
        Me._usePreferenceSettingsButton.Size = New System.Drawing.Size(95, 36)
        Me._usePreferenceSettingsButton.TabIndex = 4
        Me._usePreferenceSettingsButton.Text = "Use Annotation &Template"
        Me._usePreferenceSettingsButton.UseVisualStyleBackColor = True
        '
        'EditAnnotationsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 453)
        Me.Controls.Add(Me._usePreferenceSettingsButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._globalSaveCheckBox)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._deleteButton)
        Me.Controls.Add(Me._addCommentButton)
        Me.Controls.Add(Me._annotationsTreeView)
        Me.Controls.Add(Me._addAnnotationButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditAnnotationsForm"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage Custom Annotation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _annotationsTreeView As System.Windows.Forms.TreeView
    Private WithEvents _addCommentButton As System.Windows.Forms.Button
    Private WithEvents _addAnnotationButton As System.Windows.Forms.Button
    Private WithEvents _deleteButton As System.Windows.Forms.Button
    Friend WithEvents _globalSaveCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _usePreferenceSettingsButton As System.Windows.Forms.Button
End Class
