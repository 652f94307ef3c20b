<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowActionUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            RemoveHandler _action.ResultsUpdated, AddressOf _action_ResultsUpdated
            RemoveHandler _projectManager.ProjectItemUpdated, AddressOf _projectManager_ProjectItemUpdated
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkflowActionUserControl))
        Me._mainPanel = New System.Windows.Forms.Panel
        Me._allFilesLinkLabel = New System.Windows.Forms.LinkLabel
        Me._resultsLabel = New System.Windows.Forms.Label
        Me._boxPanel = New System.Windows.Forms.Panel
        Me._enterValuesButton = New System.Windows.Forms.Button
        Me._statusPictureBox = New System.Windows.Forms.PictureBox
        Me._runButton = New System.Windows.Forms.Button
        Me._boxTitleLabel = New System.Windows.Forms.Label
        Me._fileLinkLabel = New System.Windows.Forms.LinkLabel
        Me._groupPanel = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me._settingsHeaderLabel = New System.Windows.Forms.Label
        Me._groupLabel = New System.Windows.Forms.Label
        Me._commentToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._mainPanel.SuspendLayout()
        Me._boxPanel.SuspendLayout()
        CType(Me._statusPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._groupPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_mainPanel
        '
        Me._mainPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._mainPanel.Controls.Add(Me._allFilesLinkLabel)
        Me._mainPanel.Controls.Add(Me._resultsLabel)
        Me._mainPanel.Controls.Add(Me._boxPanel)
        Me._mainPanel.Controls.Add(Me._fileLinkLabel)
        Me._mainPanel.Location = New System.Drawing.Point(0, 31)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Size = New System.Drawing.Size(896, 80)
        Me._mainPanel.TabIndex = 8
        '
        '_allFilesLinkLabel
        '
        Me._allFilesLinkLabel.ImageKey = "(none)"
        Me._allFilesLinkLabel.Location = New System.Drawing.Point(720, 24)
        Me._allFilesLinkLabel.Name = "_allFilesLinkLabel"
        Me._allFilesLinkLabel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me._allFilesLinkLabel.Size = New System.Drawing.Size(104, 22)
        Me._allFilesLinkLabel.TabIndex = 62
        Me._allFilesLinkLabel.TabStop = True
        Me._allFilesLinkLabel.Text = "All results..."
        Me._allFilesLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_resultsLabel
        '
        Me._resultsLabel.Location = New System.Drawing.Point(464, 3)
        Me._resultsLabel.Name = "_resultsLabel"
        Me._resultsLabel.Size = New System.Drawing.Size(238, 77)
        Me._resultsLabel.TabIndex = 15
        Me._resultsLabel.Text = "<results from run>"
        '
        '_boxPanel
        '
        Me._boxPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._boxPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._boxPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._boxPanel.Controls.Add(Me._enterValuesButton)
        Me._boxPanel.Controls.Add(Me._statusPictureBox)
        Me._boxPanel.Controls.Add(Me._runButton)
        Me._boxPanel.Controls.Add(Me._boxTitleLabel)
        Me._boxPanel.Location = New System.Drawing.Point(98, 3)
        Me._boxPanel.Name = "_boxPanel"
        Me._boxPanel.Size = New System.Drawing.Size(323, 74)
        Me._boxPanel.TabIndex = 61
        '
        '_enterValuesButton
        '
        Me._enterValuesButton.Location = New System.Drawing.Point(185, 27)
        Me._enterValuesButton.Name = "_enterValuesButton"
        Me._enterValuesButton.Size = New System.Drawing.Size(120, 32)
        Me._enterValuesButton.TabIndex = 54
        Me._enterValuesButton.Text = "Enter known values..."
        Me._enterValuesButton.UseVisualStyleBackColor = True
        '
        '_statusPictureBox
        '
        Me._statusPictureBox.Image = CType(resources.GetObject("_statusPictureBox.Image"), System.Drawing.Image)
        Me._statusPictureBox.Location = New System.Drawing.Point(9, 27)
        Me._statusPictureBox.Name = "_statusPictureBox"
        Me._statusPictureBox.Size = New System.Drawing.Size(40, 32)
        Me._statusPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me._statusPictureBox.TabIndex = 59
        Me._statusPictureBox.TabStop = False
        '
        '_runButton
        '
        Me._runButton.Image = CType(resources.GetObject("_runButton.Image"), System.Drawing.Image)
        Me._runButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._runButton.Location = New System.Drawing.Point(59, 27)
        Me._runButton.Name = "_runButton"
        Me._runButton.Size = New System.Drawing.Size(120, 32)
        Me._runButton.TabIndex = 53
        Me._runButton.Text = "&Run to find out..."
        Me._runButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._runButton.UseVisualStyleBackColor = True
        '
        '_boxTitleLabel
        '
        Me._boxTitleLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._boxTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boxTitleLabel.Location = New System.Drawing.Point(56, 3)
        Me._boxTitleLabel.Name = "_boxTitleLabel"
        Me._boxTitleLabel.Size = New System.Drawing.Size(262, 69)
        Me._boxTitleLabel.TabIndex = 15
        Me._boxTitleLabel.Text = "pH of Immobilization coupling buffer"
        '
        '_fileLinkLabel
        '
        Me._fileLinkLabel.Image = CType(resources.GetObject("_fileLinkLabel.Image"), System.Drawing.Image)
        Me._fileLinkLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._fileLinkLabel.Location = New System.Drawing.Point(717, 2)
        Me._fileLinkLabel.Name = "_fileLinkLabel"
        Me._fileLinkLabel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me._fileLinkLabel.Size = New System.Drawing.Size(179, 22)
        Me._fileLinkLabel.TabIndex = 5
        Me._fileLinkLabel.TabStop = True
        Me._fileLinkLabel.Text = "LinkLabel1"
        Me._fileLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_groupPanel
        '
        Me._groupPanel.Controls.Add(Me.Label1)
        Me._groupPanel.Controls.Add(Me._settingsHeaderLabel)
        Me._groupPanel.Controls.Add(Me._groupLabel)
        Me._groupPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupPanel.Location = New System.Drawing.Point(0, 3)
        Me._groupPanel.Name = "_groupPanel"
        Me._groupPanel.Size = New System.Drawing.Size(854, 29)
        Me._groupPanel.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(717, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Results reference"
        '
        '_settingsHeaderLabel
        '
        Me._settingsHeaderLabel.AutoSize = True
        Me._settingsHeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._settingsHeaderLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me._settingsHeaderLabel.Location = New System.Drawing.Point(464, 11)
        Me._settingsHeaderLabel.Name = "_settingsHeaderLabel"
        Me._settingsHeaderLabel.Size = New System.Drawing.Size(60, 13)
        Me._settingsHeaderLabel.TabIndex = 11
        Me._settingsHeaderLabel.Text = "Overview"
        '
        '_groupLabel
        '
        Me._groupLabel.AutoSize = True
        Me._groupLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupLabel.Location = New System.Drawing.Point(3, 5)
        Me._groupLabel.Name = "_groupLabel"
        Me._groupLabel.Size = New System.Drawing.Size(123, 19)
        Me._groupLabel.TabIndex = 9
        Me._groupLabel.Text = "<Group text>"
        '
        '_commentToolTip
        '
        Me._commentToolTip.AutomaticDelay = 1000
        Me._commentToolTip.ToolTipTitle = "Comment"
        '
        'WorkflowActionUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me._groupPanel)
        Me.Controls.Add(Me._mainPanel)
        Me.Name = "WorkflowActionUserControl"
        Me.Size = New System.Drawing.Size(899, 111)
        Me._mainPanel.ResumeLayout(False)
        Me._boxPanel.ResumeLayout(False)
        CType(Me._statusPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._groupPanel.ResumeLayout(False)
        Me._groupPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents _mainPanel As System.Windows.Forms.Panel
    Private WithEvents _fileLinkLabel As System.Windows.Forms.LinkLabel
    Private WithEvents _groupPanel As System.Windows.Forms.Panel
    Private WithEvents _groupLabel As System.Windows.Forms.Label
    Private WithEvents _resultsLabel As System.Windows.Forms.Label
    Private WithEvents _runButton As System.Windows.Forms.Button
    Private WithEvents _enterValuesButton As System.Windows.Forms.Button
    Private WithEvents _boxPanel As System.Windows.Forms.Panel
    Private WithEvents _statusPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _boxTitleLabel As System.Windows.Forms.Label
    Private WithEvents _settingsHeaderLabel As System.Windows.Forms.Label
    Private WithEvents _allFilesLinkLabel As System.Windows.Forms.LinkLabel
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents _commentToolTip As System.Windows.Forms.ToolTip
End Class
