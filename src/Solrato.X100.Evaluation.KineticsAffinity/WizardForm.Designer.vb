Partial Class WizardForm

    Friend WithEvents _wizPanel As System.Windows.Forms.Panel
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _backButton As System.Windows.Forms.Button
    Friend WithEvents _backButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _nextButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _nextButton As System.Windows.Forms.Button
    Friend WithEvents _kinetcsAffinityButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _kineticsButton As System.Windows.Forms.Button
    Friend WithEvents _affinityButton As System.Windows.Forms.Button
    Friend WithEvents _finishButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _finishButton As System.Windows.Forms.Button
    Friend WithEvents _affinityPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _kineticsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _helpButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _ligandDensitiesButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _modifyInjectionStartPanel As System.Windows.Forms.Panel
    Friend WithEvents _modifyInjectionStartButton As System.Windows.Forms.Button
    Friend WithEvents _multipleRmaxButton As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WizardForm))
        Me._wizPanel = New System.Windows.Forms.Panel
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._modifyInjectionStartPanel = New System.Windows.Forms.Panel
        Me._modifyInjectionStartButton = New System.Windows.Forms.Button
        Me._ligandDensitiesButtonPanel = New System.Windows.Forms.Panel
        Me._multipleRmaxButton = New System.Windows.Forms.Button
        Me._helpButtonPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._backButtonPanel = New System.Windows.Forms.Panel
        Me._backButton = New System.Windows.Forms.Button
        Me._kinetcsAffinityButtonsPanel = New System.Windows.Forms.Panel
        Me._kineticsPictureBox = New System.Windows.Forms.PictureBox
        Me._affinityPictureBox = New System.Windows.Forms.PictureBox
        Me._affinityButton = New System.Windows.Forms.Button
        Me._kineticsButton = New System.Windows.Forms.Button
        Me._nextButtonPanel = New System.Windows.Forms.Panel
        Me._nextButton = New System.Windows.Forms.Button
        Me._finishButtonPanel = New System.Windows.Forms.Panel
        Me._finishButton = New System.Windows.Forms.Button
        Me._cancelButtonPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._buttonPanel.SuspendLayout()
        Me._modifyInjectionStartPanel.SuspendLayout()
        Me._ligandDensitiesButtonPanel.SuspendLayout()
        Me._helpButtonPanel.SuspendLayout()
        Me._backButtonPanel.SuspendLayout()
        Me._kinetcsAffinityButtonsPanel.SuspendLayout()
        CType(Me._kineticsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._affinityPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._nextButtonPanel.SuspendLayout()
        Me._finishButtonPanel.SuspendLayout()
        Me._cancelButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_wizPanel
        '
        Me._wizPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._wizPanel.Location = New System.Drawing.Point(3, 3)
        Me._wizPanel.Name = "_wizPanel"
        Me._wizPanel.Size = New System.Drawing.Size(1058, 570)
        Me._wizPanel.TabIndex = 0
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._modifyInjectionStartPanel)
        Me._buttonPanel.Controls.Add(Me._ligandDensitiesButtonPanel)
        Me._buttonPanel.Controls.Add(Me._helpButtonPanel)
        Me._buttonPanel.Controls.Add(Me._backButtonPanel)
        Me._buttonPanel.Controls.Add(Me._kinetcsAffinityButtonsPanel)
        Me._buttonPanel.Controls.Add(Me._nextButtonPanel)
        Me._buttonPanel.Controls.Add(Me._finishButtonPanel)
        Me._buttonPanel.Controls.Add(Me._cancelButtonPanel)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 573)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(1058, 29)
        Me._buttonPanel.TabIndex = 1
        '
        '_modifyInjectionStartPanel
        '
        Me._modifyInjectionStartPanel.Controls.Add(Me._modifyInjectionStartButton)
        Me._modifyInjectionStartPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._modifyInjectionStartPanel.Location = New System.Drawing.Point(220, 0)
        Me._modifyInjectionStartPanel.Name = "_modifyInjectionStartPanel"
        Me._modifyInjectionStartPanel.Size = New System.Drawing.Size(172, 29)
        Me._modifyInjectionStartPanel.TabIndex = 11
        '
        '_modifyInjectionStartButton
        '
        Me._modifyInjectionStartButton.Location = New System.Drawing.Point(40, 5)
        Me._modifyInjectionStartButton.Name = "_modifyInjectionStartButton"
        Me._modifyInjectionStartButton.Size = New System.Drawing.Size(128, 24)
        Me._modifyInjectionStartButton.TabIndex = 0
        Me._modifyInjectionStartButton.Text = "&Adjust Injection Start..."
        '
        '_ligandDensitiesButtonPanel
        '
        Me._ligandDensitiesButtonPanel.Controls.Add(Me._multipleRmaxButton)
        Me._ligandDensitiesButtonPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._ligandDensitiesButtonPanel.Location = New System.Drawing.Point(80, 0)
        Me._ligandDensitiesButtonPanel.Name = "_ligandDensitiesButtonPanel"
        Me._ligandDensitiesButtonPanel.Size = New System.Drawing.Size(140, 29)
        Me._ligandDensitiesButtonPanel.TabIndex = 10
        '
        '_multipleRmaxButton
        '
        Me._multipleRmaxButton.Location = New System.Drawing.Point(40, 5)
        Me._multipleRmaxButton.Name = "_multipleRmaxButton"
        Me._multipleRmaxButton.Size = New System.Drawing.Size(100, 24)
        Me._multipleRmaxButton.TabIndex = 0
        Me._multipleRmaxButton.Text = "&Multiple Rmax"
        '
        '_helpButtonPanel
        '
        Me._helpButtonPanel.Controls.Add(Me._helpButton)
        Me._helpButtonPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._helpButtonPanel.Location = New System.Drawing.Point(0, 0)
        Me._helpButtonPanel.Name = "_helpButtonPanel"
        Me._helpButtonPanel.Size = New System.Drawing.Size(80, 29)
        Me._helpButtonPanel.TabIndex = 9
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 1
        Me._helpButton.Text = "Help"
        '
        '_backButtonPanel
        '
        Me._backButtonPanel.Controls.Add(Me._backButton)
        Me._backButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._backButtonPanel.Location = New System.Drawing.Point(543, 0)
        Me._backButtonPanel.Name = "_backButtonPanel"
        Me._backButtonPanel.Size = New System.Drawing.Size(80, 29)
        Me._backButtonPanel.TabIndex = 6
        '
        '_backButton
        '
        Me._backButton.Enabled = False
        Me._backButton.Location = New System.Drawing.Point(0, 5)
        Me._backButton.Name = "_backButton"
        Me._backButton.Size = New System.Drawing.Size(80, 24)
        Me._backButton.TabIndex = 0
        Me._backButton.Text = "< &Back"
        '
        '_kinetcsAffinityButtonsPanel
        '
        Me._kinetcsAffinityButtonsPanel.Controls.Add(Me._kineticsPictureBox)
        Me._kinetcsAffinityButtonsPanel.Controls.Add(Me._affinityPictureBox)
        Me._kinetcsAffinityButtonsPanel.Controls.Add(Me._affinityButton)
        Me._kinetcsAffinityButtonsPanel.Controls.Add(Me._kineticsButton)
        Me._kinetcsAffinityButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._kinetcsAffinityButtonsPanel.Location = New System.Drawing.Point(623, 0)
        Me._kinetcsAffinityButtonsPanel.Name = "_kinetcsAffinityButtonsPanel"
        Me._kinetcsAffinityButtonsPanel.Size = New System.Drawing.Size(175, 29)
        Me._kinetcsAffinityButtonsPanel.TabIndex = 7
        '
        '_kineticsPictureBox
        '
        Me._kineticsPictureBox.Image = CType(resources.GetObject("_kineticsPictureBox.Image"), System.Drawing.Image)
        Me._kineticsPictureBox.Location = New System.Drawing.Point(96, 9)
        Me._kineticsPictureBox.Name = "_kineticsPictureBox"
        Me._kineticsPictureBox.Size = New System.Drawing.Size(16, 15)
        Me._kineticsPictureBox.TabIndex = 3
        Me._kineticsPictureBox.TabStop = False
        '
        '_affinityPictureBox
        '
        Me._affinityPictureBox.Image = CType(resources.GetObject("_affinityPictureBox.Image"), System.Drawing.Image)
        Me._affinityPictureBox.Location = New System.Drawing.Point(10, 9)
        Me._affinityPictureBox.Name = "_affinityPictureBox"
        Me._affinityPictureBox.Size = New System.Drawing.Size(16, 15)
        Me._affinityPictureBox.TabIndex = 2
        Me._affinityPictureBox.TabStop = False
        '
        '_affinityButton
        '
        Me._affinityButton.Location = New System.Drawing.Point(5, 5)
        Me._affinityButton.Name = "_affinityButton"
        Me._affinityButton.Size = New System.Drawing.Size(80, 24)
        Me._affinityButton.TabIndex = 1
        Me._affinityButton.Text = "&Affinity >"
        Me._affinityButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_kineticsButton
        '
        Me._kineticsButton.Location = New System.Drawing.Point(90, 5)
        Me._kineticsButton.Name = "_kineticsButton"
        Me._kineticsButton.Size = New System.Drawing.Size(80, 24)
        Me._kineticsButton.TabIndex = 0
        Me._kineticsButton.Text = "&Kinetics >"
        Me._kineticsButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_nextButtonPanel
        '
        Me._nextButtonPanel.Controls.Add(Me._nextButton)
        Me._nextButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._nextButtonPanel.Location = New System.Drawing.Point(798, 0)
        Me._nextButtonPanel.Name = "_nextButtonPanel"
        Me._nextButtonPanel.Padding = New System.Windows.Forms.Padding(5, 8, 5, 0)
        Me._nextButtonPanel.Size = New System.Drawing.Size(90, 29)
        Me._nextButtonPanel.TabIndex = 5
        '
        '_nextButton
        '
        Me._nextButton.Location = New System.Drawing.Point(5, 5)
        Me._nextButton.Name = "_nextButton"
        Me._nextButton.Size = New System.Drawing.Size(80, 24)
        Me._nextButton.TabIndex = 0
        Me._nextButton.Text = "&Next >"
        '
        '_finishButtonPanel
        '
        Me._finishButtonPanel.Controls.Add(Me._finishButton)
        Me._finishButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._finishButtonPanel.Location = New System.Drawing.Point(888, 0)
        Me._finishButtonPanel.Name = "_finishButtonPanel"
        Me._finishButtonPanel.Size = New System.Drawing.Size(90, 29)
        Me._finishButtonPanel.TabIndex = 8
        '
        '_finishButton
        '
        Me._finishButton.Location = New System.Drawing.Point(5, 5)
        Me._finishButton.Name = "_finishButton"
        Me._finishButton.Size = New System.Drawing.Size(80, 24)
        Me._finishButton.TabIndex = 0
        Me._finishButton.Text = "&Finish"
        '
        '_cancelButtonPanel
        '
        Me._cancelButtonPanel.Controls.Add(Me._cancelButton)
        Me._cancelButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._cancelButtonPanel.Location = New System.Drawing.Point(978, 0)
        Me._cancelButtonPanel.Name = "_cancelButtonPanel"
        Me._cancelButtonPanel.Size = New System.Drawing.Size(80, 29)
        Me._cancelButtonPanel.TabIndex = 4
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(0, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 4
        Me._cancelButton.Text = "Cancel"
        '
        'WizardForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1064, 605)
        Me.Controls.Add(Me._wizPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "WizardForm"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "WizardForm"
        Me._buttonPanel.ResumeLayout(False)
        Me._modifyInjectionStartPanel.ResumeLayout(False)
        Me._ligandDensitiesButtonPanel.ResumeLayout(False)
        Me._helpButtonPanel.ResumeLayout(False)
        Me._backButtonPanel.ResumeLayout(False)
        Me._kinetcsAffinityButtonsPanel.ResumeLayout(False)
        CType(Me._kineticsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._affinityPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._nextButtonPanel.ResumeLayout(False)
        Me._finishButtonPanel.ResumeLayout(False)
        Me._cancelButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
