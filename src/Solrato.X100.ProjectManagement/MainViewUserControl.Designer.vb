<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainViewUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainViewUserControl))
        Me._newKineticsWorkflowButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me._newBindingWorkflowButton = New System.Windows.Forms.Button
        Me._runWizardButton = New System.Windows.Forms.Button
        Me._runManualRunButton = New System.Windows.Forms.Button
        Me._advancedRunsGroupBox = New System.Windows.Forms.GroupBox
        Me._hideAdvancedRunsButton = New System.Windows.Forms.Button
        Me._advancedRunsButton = New System.Windows.Forms.Button
        Me._viewDataControl = New Solrato.X100.ProjectManagement.DataUserControl
        Me.GroupBox1.SuspendLayout()
        Me._advancedRunsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_newKineticsWorkflowButton
        '
        Me._newKineticsWorkflowButton.Image = CType(resources.GetObject("_newKineticsWorkflowButton.Image"), System.Drawing.Image)
        Me._newKineticsWorkflowButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._newKineticsWorkflowButton.Location = New System.Drawing.Point(6, 19)
        Me._newKineticsWorkflowButton.Name = "_newKineticsWorkflowButton"
        Me._newKineticsWorkflowButton.Size = New System.Drawing.Size(160, 33)
        Me._newKineticsWorkflowButton.TabIndex = 0
        Me._newKineticsWorkflowButton.Text = "&Kinetics/Affinity..."
        Me._newKineticsWorkflowButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._newKineticsWorkflowButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._newBindingWorkflowButton)
        Me.GroupBox1.Controls.Add(Me._newKineticsWorkflowButton)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(340, 60)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Create Assay Workflow"
        '
        '_newBindingWorkflowButton
        '
        Me._newBindingWorkflowButton.Image = CType(resources.GetObject("_newBindingWorkflowButton.Image"), System.Drawing.Image)
        Me._newBindingWorkflowButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._newBindingWorkflowButton.Location = New System.Drawing.Point(172, 19)
        Me._newBindingWorkflowButton.Name = "_newBindingWorkflowButton"
        Me._newBindingWorkflowButton.Size = New System.Drawing.Size(160, 33)
        Me._newBindingWorkflowButton.TabIndex = 2
        Me._newBindingWorkflowButton.Text = "&Binding Analysis..."
        Me._newBindingWorkflowButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._newBindingWorkflowButton.UseVisualStyleBackColor = True
        '
        '_runWizardButton
        '
        Me._runWizardButton.Image = CType(resources.GetObject("_runWizardButton.Image"), System.Drawing.Image)
        Me._runWizardButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._runWizardButton.Location = New System.Drawing.Point(6, 19)
        Me._runWizardButton.Name = "_runWizardButton"
        Me._runWizardButton.Size = New System.Drawing.Size(140, 33)
        Me._runWizardButton.TabIndex = 0
        Me._runWizardButton.Text = "Wizards..."
        Me._runWizardButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._runWizardButton.UseVisualStyleBackColor = True
        '
        '_runManualRunButton
        '
        Me._runManualRunButton.Image = CType(resources.GetObject("_runManualRunButton.Image"), System.Drawing.Image)
        Me._runManualRunButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._runManualRunButton.Location = New System.Drawing.Point(152, 19)
        Me._runManualRunButton.Name = "_runManualRunButton"
        Me._runManualRunButton.Size = New System.Drawing.Size(125, 33)
        Me._runManualRunButton.TabIndex = 1
        Me._runManualRunButton.Text = "&Manual Run..."
        Me._runManualRunButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._runManualRunButton.UseVisualStyleBackColor = True
        '
        '_advancedRunsGroupBox
        '
        Me._advancedRunsGroupBox.Controls.Add(Me._hideAdvancedRunsButton)
        Me._advancedRunsGroupBox.Controls.Add(Me._runWizardButton)
        Me._advancedRunsGroupBox.Controls.Add(Me._runManualRunButton)
        Me._advancedRunsGroupBox.Location = New System.Drawing.Point(349, 5)
        Me._advancedRunsGroupBox.Name = "_advancedRunsGroupBox"
        Me._advancedRunsGroupBox.Size = New System.Drawing.Size(322, 60)
        Me._advancedRunsGroupBox.TabIndex = 2
        Me._advancedRunsGroupBox.TabStop = False
        Me._advancedRunsGroupBox.Text = "Other Options"
        Me._advancedRunsGroupBox.Visible = False
        '
        '_hideAdvancedRunsButton
        '
        Me._hideAdvancedRunsButton.Image = CType(resources.GetObject("_hideAdvancedRunsButton.Image"), System.Drawing.Image)
        Me._hideAdvancedRunsButton.Location = New System.Drawing.Point(283, 19)
        Me._hideAdvancedRunsButton.Name = "_hideAdvancedRunsButton"
        Me._hideAdvancedRunsButton.Size = New System.Drawing.Size(33, 33)
        Me._hideAdvancedRunsButton.TabIndex = 3
        Me._hideAdvancedRunsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me._hideAdvancedRunsButton.UseVisualStyleBackColor = True
        '
        '_advancedRunsButton
        '
        Me._advancedRunsButton.Image = CType(resources.GetObject("_advancedRunsButton.Image"), System.Drawing.Image)
        Me._advancedRunsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._advancedRunsButton.Location = New System.Drawing.Point(349, 24)
        Me._advancedRunsButton.Name = "_advancedRunsButton"
        Me._advancedRunsButton.Size = New System.Drawing.Size(116, 33)
        Me._advancedRunsButton.TabIndex = 1
        Me._advancedRunsButton.Text = "&Other Options"
        Me._advancedRunsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me._advancedRunsButton.UseVisualStyleBackColor = True
        '
        '_viewDataControl
        '
        Me._viewDataControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._viewDataControl.Location = New System.Drawing.Point(3, 83)
        Me._viewDataControl.Name = "_viewDataControl"
        Me._viewDataControl.Size = New System.Drawing.Size(1116, 476)
        Me._viewDataControl.TabIndex = 3
        '
        'MainViewUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._viewDataControl)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me._advancedRunsButton)
        Me.Controls.Add(Me._advancedRunsGroupBox)
        Me.Name = "MainViewUserControl"
        Me.Padding = New System.Windows.Forms.Padding(0, 80, 0, 0)
        Me.Size = New System.Drawing.Size(1122, 562)
        Me.GroupBox1.ResumeLayout(False)
        Me._advancedRunsGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _newKineticsWorkflowButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents _newBindingWorkflowButton As System.Windows.Forms.Button
    Friend WithEvents _runWizardButton As System.Windows.Forms.Button
    Friend WithEvents _runManualRunButton As System.Windows.Forms.Button
    Friend WithEvents _advancedRunsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _advancedRunsButton As System.Windows.Forms.Button
    Friend WithEvents _hideAdvancedRunsButton As System.Windows.Forms.Button
    Friend WithEvents _viewDataControl As Solrato.X100.ProjectManagement.DataUserControl

End Class
