<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FitModelControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents _fitControl As Solrato.X100.Evaluation.KineticsAffinity.FitControl
    Friend WithEvents _fitProgressLabel As System.Windows.Forms.Label
    Friend WithEvents _imageList As System.Windows.Forms.ImageList
    Friend WithEvents _fitProgressPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents _fitProgressAnimationTimer As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FitModelControl))
        Me._fitControl = New Solrato.X100.Evaluation.KineticsAffinity.FitControl()
        Me._fitProgressLabel = New System.Windows.Forms.Label()
        Me._imageList = New System.Windows.Forms.ImageList(Me.components)
        Me._fitProgressPicBox = New System.Windows.Forms.PictureBox()
        Me._fitProgressAnimationTimer = New System.Windows.Forms.Timer(Me.components)
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._currentFitsGroupBox = New System.Windows.Forms.GroupBox()
        Me._componentsButton = New System.Windows.Forms.Button()
        Me._deleteButton = New System.Windows.Forms.Button()
        Me._descriptionTextBox = New System.Windows.Forms.TextBox()
        Me._descriptionLabel = New System.Windows.Forms.Label()
        Me._currentFitsListBox = New System.Windows.Forms.ListBox()
        Me._AddFitGroupBox = New System.Windows.Forms.GroupBox()
        Me._fitModeButtonsPanel = New System.Windows.Forms.Panel()
        Me._abortButton = New System.Windows.Forms.Button()
        Me._acceptButton = New System.Windows.Forms.Button()
        Me._newFitButtonPanel = New System.Windows.Forms.Panel()
        Me._fitButton = New System.Windows.Forms.Button()
        Me._parametersButton = New System.Windows.Forms.Button()
        Me._modelPanel = New System.Windows.Forms.Panel()
        Me._newFitCb = New Solrato.X100.Evaluation.KineticsAffinity.ImageComboBox()
        Me._modelLabel = New System.Windows.Forms.Label()
        Me._autoFitTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me._fitProgressPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._topPanel.SuspendLayout()
        Me._currentFitsGroupBox.SuspendLayout()
        Me._AddFitGroupBox.SuspendLayout()
        Me._fitModeButtonsPanel.SuspendLayout()
        Me._newFitButtonPanel.SuspendLayout()
        Me._modelPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_fitControl
        '
        Me._fitControl.Cursor = System.Windows.Forms.Cursors.Default
        Me._fitControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fitControl.Location = New System.Drawing.Point(0, 96)
        Me._fitControl.Name = "_fitControl"
        Me._fitControl.Size = New System.Drawing.Size(786, 442)
        Me._fitControl.TabIndex = 2
        '
        '_fitProgressLabel
        '
        Me._fitProgressLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._fitProgressLabel.BackColor = System.Drawing.SystemColors.Window
        Me._fitProgressLabel.Location = New System.Drawing.Point(644, 120)
        Me._fitProgressLabel.Name = "_fitProgressLabel"
        Me._fitProgressLabel.Size = New System.Drawing.Size(140, 50)
        Me._fitProgressLabel.TabIndex = 3
        Me._fitProgressLabel.Text = "_fitProgressLabel"
        '
        '_imageList
        '
        Me._imageList.ImageStream = CType(resources.GetObject("_imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._imageList.TransparentColor = System.Drawing.Color.White
        Me._imageList.Images.SetKeyName(0, "")
        Me._imageList.Images.SetKeyName(1, "")
        Me._imageList.Images.SetKeyName(2, "")
        Me._imageList.Images.SetKeyName(3, "")
        Me._imageList.Images.SetKeyName(4, "")
        Me._imageList.Images.SetKeyName(5, "")
        Me._imageList.Images.SetKeyName(6, "")
        Me._imageList.Images.SetKeyName(7, "")
        Me._imageList.Images.SetKeyName(8, "")
        '
        '_fitProgressPicBox
        '
        Me._fitProgressPicBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._fitProgressPicBox.Location = New System.Drawing.Point(600, 120)
        Me._fitProgressPicBox.Name = "_fitProgressPicBox"
        Me._fitProgressPicBox.Size = New System.Drawing.Size(32, 32)
        Me._fitProgressPicBox.TabIndex = 4
        Me._fitProgressPicBox.TabStop = False
        '
        '_fitProgressAnimationTimer
        '
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._currentFitsGroupBox)
        Me._topPanel.Controls.Add(Me._AddFitGroupBox)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(786, 96)
        Me._topPanel.TabIndex = 5
        '
        '_currentFitsGroupBox
        '
        Me._currentFitsGroupBox.Controls.Add(Me._componentsButton)
        Me._currentFitsGroupBox.Controls.Add(Me._deleteButton)
        Me._currentFitsGroupBox.Controls.Add(Me._descriptionTextBox)
        Me._currentFitsGroupBox.Controls.Add(Me._descriptionLabel)
        Me._currentFitsGroupBox.Controls.Add(Me._currentFitsListBox)
        Me._currentFitsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._currentFitsGroupBox.Location = New System.Drawing.Point(320, 0)
        Me._currentFitsGroupBox.Name = "_currentFitsGroupBox"
        Me._currentFitsGroupBox.Size = New System.Drawing.Size(466, 96)
        Me._currentFitsGroupBox.TabIndex = 1
        Me._currentFitsGroupBox.TabStop = False
        Me._currentFitsGroupBox.Text = "Current Fits"
        '
        '_componentsButton
        '
        Me._componentsButton.Location = New System.Drawing.Point(356, 64)
        Me._componentsButton.Name = "_componentsButton"
        Me._componentsButton.Size = New System.Drawing.Size(100, 24)
        Me._componentsButton.TabIndex = 9
        Me._componentsButton.Text = "Components..."
        '
        '_deleteButton
        '
        Me._deleteButton.Location = New System.Drawing.Point(240, 64)
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(80, 24)
        Me._deleteButton.TabIndex = 8
        Me._deleteButton.Text = "Delete"
        '
        '_descriptionTextBox
        '
        Me._descriptionTextBox.Location = New System.Drawing.Point(304, 20)
        Me._descriptionTextBox.Multiline = True
        Me._descriptionTextBox.Name = "_descriptionTextBox"
        Me._descriptionTextBox.Size = New System.Drawing.Size(152, 32)
        Me._descriptionTextBox.TabIndex = 2
        '
        '_descriptionLabel
        '
        Me._descriptionLabel.Location = New System.Drawing.Point(240, 20)
        Me._descriptionLabel.Name = "_descriptionLabel"
        Me._descriptionLabel.Size = New System.Drawing.Size(64, 16)
        Me._descriptionLabel.TabIndex = 1
        Me._descriptionLabel.Text = "Description:"
        '
        '_currentFitsListBox
        '
        Me._currentFitsListBox.Items.AddRange(New Object() {"1. 1:1 (Langmuir) binding", "2. Bivalent analyte", "3. Heterogeneous analyte", "4. Heterogeneous ligand", "5. Two state reaction (conformational change)"})
        Me._currentFitsListBox.Location = New System.Drawing.Point(6, 20)
        Me._currentFitsListBox.Name = "_currentFitsListBox"
        Me._currentFitsListBox.Size = New System.Drawing.Size(225, 69)
        Me._currentFitsListBox.TabIndex = 0
        '
        '_AddFitGroupBox
        '
        Me._AddFitGroupBox.Controls.Add(Me._fitModeButtonsPanel)
        Me._AddFitGroupBox.Controls.Add(Me._newFitButtonPanel)
        Me._AddFitGroupBox.Controls.Add(Me._modelPanel)
        Me._AddFitGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me._AddFitGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._AddFitGroupBox.Name = "_AddFitGroupBox"
        Me._AddFitGroupBox.Size = New System.Drawing.Size(320, 96)
        Me._AddFitGroupBox.TabIndex = 0
        Me._AddFitGroupBox.TabStop = False
        Me._AddFitGroupBox.Text = "Add Fit"
        '
        '_fitModeButtonsPanel
        '
        Me._fitModeButtonsPanel.Controls.Add(Me._abortButton)
        Me._fitModeButtonsPanel.Controls.Add(Me._acceptButton)
        Me._fitModeButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._fitModeButtonsPanel.Location = New System.Drawing.Point(3, 32)
        Me._fitModeButtonsPanel.Name = "_fitModeButtonsPanel"
        Me._fitModeButtonsPanel.Size = New System.Drawing.Size(314, 32)
        Me._fitModeButtonsPanel.TabIndex = 8
        '
        '_abortButton
        '
        Me._abortButton.Location = New System.Drawing.Point(141, 0)
        Me._abortButton.Name = "_abortButton"
        Me._abortButton.Size = New System.Drawing.Size(80, 24)
        Me._abortButton.TabIndex = 9
        Me._abortButton.Text = "Abort"
        '
        '_acceptButton
        '
        Me._acceptButton.Location = New System.Drawing.Point(227, 0)
        Me._acceptButton.Name = "_acceptButton"
        Me._acceptButton.Size = New System.Drawing.Size(80, 24)
        Me._acceptButton.TabIndex = 8
        Me._acceptButton.Text = "Accept"
        '
        '_newFitButtonPanel
        '
        Me._newFitButtonPanel.Controls.Add(Me._fitButton)
        Me._newFitButtonPanel.Controls.Add(Me._parametersButton)
        Me._newFitButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._newFitButtonPanel.Location = New System.Drawing.Point(3, 64)
        Me._newFitButtonPanel.Name = "_newFitButtonPanel"
        Me._newFitButtonPanel.Size = New System.Drawing.Size(314, 29)
        Me._newFitButtonPanel.TabIndex = 9
        '
        '_fitButton
        '
        Me._fitButton.Location = New System.Drawing.Point(227, 0)
        Me._fitButton.Name = "_fitButton"
        Me._fitButton.Size = New System.Drawing.Size(80, 24)
        Me._fitButton.TabIndex = 6
        Me._fitButton.Text = "Fit"
        '
        '_parametersButton
        '
        Me._parametersButton.Location = New System.Drawing.Point(44, 0)
        Me._parametersButton.Name = "_parametersButton"
        Me._parametersButton.Size = New System.Drawing.Size(80, 24)
        Me._parametersButton.TabIndex = 5
        Me._parametersButton.Text = "Parameters..."
        '
        '_modelPanel
        '
        Me._modelPanel.Controls.Add(Me._newFitCb)
        Me._modelPanel.Controls.Add(Me._modelLabel)
        Me._modelPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._modelPanel.Location = New System.Drawing.Point(3, 16)
        Me._modelPanel.Name = "_modelPanel"
        Me._modelPanel.Size = New System.Drawing.Size(314, 32)
        Me._modelPanel.TabIndex = 10
        '
        '_newFitCb
        '
        Me._newFitCb.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me._newFitCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._newFitCb.Location = New System.Drawing.Point(44, 6)
        Me._newFitCb.Name = "_newFitCb"
        Me._newFitCb.Size = New System.Drawing.Size(264, 21)
        Me._newFitCb.TabIndex = 2
        '
        '_modelLabel
        '
        Me._modelLabel.Location = New System.Drawing.Point(4, 10)
        Me._modelLabel.Name = "_modelLabel"
        Me._modelLabel.Size = New System.Drawing.Size(40, 16)
        Me._modelLabel.TabIndex = 1
        Me._modelLabel.Text = "Model:"
        '
        '_autoFitTimer
        '
        '
        'FitModelControl
        '
        Me.Controls.Add(Me._fitProgressLabel)
        Me.Controls.Add(Me._fitProgressPicBox)
        Me.Controls.Add(Me._fitControl)
        Me.Controls.Add(Me._topPanel)
        Me.Name = "FitModelControl"
        Me.Size = New System.Drawing.Size(786, 538)
        CType(Me._fitProgressPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._topPanel.ResumeLayout(False)
        Me._currentFitsGroupBox.ResumeLayout(False)
        Me._currentFitsGroupBox.PerformLayout()
        Me._AddFitGroupBox.ResumeLayout(False)
        Me._fitModeButtonsPanel.ResumeLayout(False)
        Me._newFitButtonPanel.ResumeLayout(False)
        Me._modelPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _AddFitGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _currentFitsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _fitModeButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _abortButton As System.Windows.Forms.Button
    Friend WithEvents _acceptButton As System.Windows.Forms.Button
    Friend WithEvents _newFitButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _fitButton As System.Windows.Forms.Button
    Friend WithEvents _parametersButton As System.Windows.Forms.Button
    Friend WithEvents _currentFitsListBox As System.Windows.Forms.ListBox
    Friend WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _descriptionLabel As System.Windows.Forms.Label
    Friend WithEvents _modelPanel As System.Windows.Forms.Panel
    Friend WithEvents _modelLabel As System.Windows.Forms.Label
    Friend WithEvents _newFitCb As Solrato.X100.Evaluation.KineticsAffinity.ImageComboBox
    Friend WithEvents _deleteButton As System.Windows.Forms.Button
    Friend WithEvents _autoFitTimer As System.Windows.Forms.Timer
    Friend WithEvents _componentsButton As System.Windows.Forms.Button

End Class
