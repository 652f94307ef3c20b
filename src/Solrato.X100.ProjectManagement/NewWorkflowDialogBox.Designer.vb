<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewWorkflowDialogBox
    Inherits Solrato.Windows.Forms.CloseableBaseForm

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
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._questionsLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me._ligandNameLabel = New System.Windows.Forms.Label()
        Me._previewGroupBox = New System.Windows.Forms.GroupBox()
        Me._ligandNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._capturePanel = New System.Windows.Forms.Panel()
        Me._captureNameTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me._recommendationGroupBox = New System.Windows.Forms.GroupBox()
        Me._overviewGroupBox = New System.Windows.Forms.GroupBox()
        Me._overviewControl = New Solrato.X100.ProjectManagement.LigandAttachementOverviewControl()
        Me._setupRecommendationUserControl = New Solrato.X100.ProjectManagement.SetupRecommendationUserControl()
        Me._workflowPreviewControl = New Solrato.X100.ProjectManagement.WorkflowControl()
        Me._previewGroupBox.SuspendLayout()
        Me._capturePanel.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me._recommendationGroupBox.SuspendLayout()
        Me._overviewGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(246, 567)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 20
        Me._okButton.Text = "&Continue"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(327, 567)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 21
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(12, 567)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 19
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_questionsLayoutPanel
        '
        Me._questionsLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me._questionsLayoutPanel.Location = New System.Drawing.Point(9, 46)
        Me._questionsLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._questionsLayoutPanel.Name = "_questionsLayoutPanel"
        Me._questionsLayoutPanel.Size = New System.Drawing.Size(376, 88)
        Me._questionsLayoutPanel.TabIndex = 5
        '
        '_ligandNameLabel
        '
        Me._ligandNameLabel.AutoSize = True
        Me._ligandNameLabel.Location = New System.Drawing.Point(6, 22)
        Me._ligandNameLabel.Name = "_ligandNameLabel"
        Me._ligandNameLabel.Size = New System.Drawing.Size(71, 13)
        Me._ligandNameLabel.TabIndex = 3
        Me._ligandNameLabel.Text = "&Ligand name:"
        '
        '_previewGroupBox
        '
        Me._previewGroupBox.Controls.Add(Me._workflowPreviewControl)
        Me._previewGroupBox.Location = New System.Drawing.Point(408, 12)
        Me._previewGroupBox.Name = "_previewGroupBox"
        Me._previewGroupBox.Size = New System.Drawing.Size(369, 547)
        Me._previewGroupBox.TabIndex = 22
        Me._previewGroupBox.TabStop = False
        Me._previewGroupBox.Text = "Preview of recommended Assay Workflow"
        '
        '_ligandNameTextBox
        '
        Me._ligandNameTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._ligandNameTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me._ligandNameTextBox.Location = New System.Drawing.Point(122, 19)
        Me._ligandNameTextBox.MaxLength = 20
        Me._ligandNameTextBox.Name = "_ligandNameTextBox"
        Me._ligandNameTextBox.Size = New System.Drawing.Size(263, 20)
        Me._ligandNameTextBox.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Capturing molecule:"
        '
        '_capturePanel
        '
        Me._capturePanel.Controls.Add(Me._captureNameTextBox)
        Me._capturePanel.Controls.Add(Me.Label5)
        Me._capturePanel.Location = New System.Drawing.Point(9, 202)
        Me._capturePanel.Name = "_capturePanel"
        Me._capturePanel.Size = New System.Drawing.Size(376, 29)
        Me._capturePanel.TabIndex = 18
        Me._capturePanel.Visible = False
        '
        '_captureNameTextBox
        '
        Me._captureNameTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._captureNameTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me._captureNameTextBox.BackColor = System.Drawing.SystemColors.Control
        Me._captureNameTextBox.Location = New System.Drawing.Point(113, 3)
        Me._captureNameTextBox.MaxLength = 20
        Me._captureNameTextBox.Name = "_captureNameTextBox"
        Me._captureNameTextBox.Size = New System.Drawing.Size(263, 20)
        Me._captureNameTextBox.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me._questionsLayoutPanel)
        Me.GroupBox2.Controls.Add(Me._ligandNameLabel)
        Me.GroupBox2.Controls.Add(Me._ligandNameTextBox)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(391, 154)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ligand details"
        '
        '_recommendationGroupBox
        '
        Me._recommendationGroupBox.Controls.Add(Me._setupRecommendationUserControl)
        Me._recommendationGroupBox.Controls.Add(Me._capturePanel)
        Me._recommendationGroupBox.Location = New System.Drawing.Point(12, 172)
        Me._recommendationGroupBox.Name = "_recommendationGroupBox"
        Me._recommendationGroupBox.Size = New System.Drawing.Size(391, 237)
        Me._recommendationGroupBox.TabIndex = 25
        Me._recommendationGroupBox.TabStop = False
        Me._recommendationGroupBox.Text = "Ligand attachment approach"
        Me._recommendationGroupBox.Visible = False
        '
        '_overviewGroupBox
        '
        Me._overviewGroupBox.Controls.Add(Me._overviewControl)
        Me._overviewGroupBox.Location = New System.Drawing.Point(12, 415)
        Me._overviewGroupBox.Name = "_overviewGroupBox"
        Me._overviewGroupBox.Size = New System.Drawing.Size(391, 144)
        Me._overviewGroupBox.TabIndex = 26
        Me._overviewGroupBox.TabStop = False
        Me._overviewGroupBox.Text = "Assay overview"
        Me._overviewGroupBox.Visible = False
        '
        '_overviewControl
        '
        Me._overviewControl.Location = New System.Drawing.Point(9, 16)
        Me._overviewControl.Name = "_overviewControl"
        Me._overviewControl.ShowHeader = False
        Me._overviewControl.Size = New System.Drawing.Size(376, 122)
        Me._overviewControl.TabIndex = 23
        Me._overviewControl.Visible = False
        '
        '_setupRecommendationUserControl
        '
        Me._setupRecommendationUserControl.AllChips = Nothing
        Me._setupRecommendationUserControl.Location = New System.Drawing.Point(9, 19)
        Me._setupRecommendationUserControl.Name = "_setupRecommendationUserControl"
        Me._setupRecommendationUserControl.Recommendation = Nothing
        Me._setupRecommendationUserControl.Size = New System.Drawing.Size(371, 171)
        Me._setupRecommendationUserControl.TabIndex = 8
        '
        '_workflowPreviewControl
        '
        Me._workflowPreviewControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._workflowPreviewControl.BackColor = System.Drawing.SystemColors.Window
        Me._workflowPreviewControl.Location = New System.Drawing.Point(6, 30)
        Me._workflowPreviewControl.Name = "_workflowPreviewControl"
        Me._workflowPreviewControl.Size = New System.Drawing.Size(357, 511)
        Me._workflowPreviewControl.TabIndex = 0
        '
        'NewWorkflowDialogBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(789, 602)
        Me.Controls.Add(Me._overviewGroupBox)
        Me.Controls.Add(Me._recommendationGroupBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me._previewGroupBox)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewWorkflowDialogBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Assay Workflow - $(Purpose)"
        Me._previewGroupBox.ResumeLayout(False)
        Me._capturePanel.ResumeLayout(False)
        Me._capturePanel.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me._recommendationGroupBox.ResumeLayout(False)
        Me._overviewGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _questionsLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents _setupRecommendationUserControl As SetupRecommendationUserControl
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _workflowPreviewControl As WorkflowControl
    Private WithEvents _ligandNameLabel As System.Windows.Forms.Label
    Private WithEvents _previewGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _ligandNameTextBox As System.Windows.Forms.TextBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents _capturePanel As System.Windows.Forms.Panel
    Private WithEvents _captureNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents _overviewControl As LigandAttachementOverviewControl
    Private WithEvents _recommendationGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _overviewGroupBox As System.Windows.Forms.GroupBox
End Class
