Partial Class ConcentrationFitControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents _upperPanel As System.Windows.Forms.Panel
    Friend WithEvents _lowerPanel As System.Windows.Forms.Panel
    Friend WithEvents _grid As WizardGridControl
    Friend WithEvents _chart As ConcChartControl
    Friend WithEvents _gridPanel As System.Windows.Forms.Panel
    Friend WithEvents _splitter As SharedModules.Splitter.SolratoSplitter

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents _fitProgressLabel As System.Windows.Forms.Label
    Friend WithEvents _fitProgressPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents _abortButton As System.Windows.Forms.Button
    Friend WithEvents _acceptButton As System.Windows.Forms.Button
    Friend WithEvents _fitProgressAnimationTimer As System.Windows.Forms.Timer
    Friend WithEvents _imageList As System.Windows.Forms.ImageList
    Friend WithEvents _fitProgressPanel As System.Windows.Forms.Panel
    Friend WithEvents _abort As System.Windows.Forms.Button
    Friend WithEvents _abortCurrentButton As System.Windows.Forms.Button
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _expandAllCyclesCheckBox As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConcentrationFitControl))
        Me._upperPanel = New System.Windows.Forms.Panel
        Me._topPanel = New System.Windows.Forms.Panel
        Me._expandAllCyclesCheckBox = New System.Windows.Forms.CheckBox
        Me._gridPanel = New System.Windows.Forms.Panel
        Me._grid = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.WizardGridControl
        Me._lowerPanel = New System.Windows.Forms.Panel
        Me._fitProgressPanel = New System.Windows.Forms.Panel
        Me._abortCurrentButton = New System.Windows.Forms.Button
        Me._acceptButton = New System.Windows.Forms.Button
        Me._fitProgressPicBox = New System.Windows.Forms.PictureBox
        Me._fitProgressLabel = New System.Windows.Forms.Label
        Me._abortButton = New System.Windows.Forms.Button
        Me._chart = New Solrato.X100.Evaluation.CalibFreeConcAnalysis.ConcChartControl
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._fitProgressAnimationTimer = New System.Windows.Forms.Timer(Me.components)
        Me._imageList = New System.Windows.Forms.ImageList(Me.components)
        Me._abort = New System.Windows.Forms.Button
        Me._upperPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me._gridPanel.SuspendLayout()
        Me._lowerPanel.SuspendLayout()
        Me._fitProgressPanel.SuspendLayout()
        CType(Me._fitProgressPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_upperPanel
        '
        Me._upperPanel.Controls.Add(Me._topPanel)
        Me._upperPanel.Controls.Add(Me._gridPanel)
        Me._upperPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._upperPanel.Location = New System.Drawing.Point(0, 0)
        Me._upperPanel.Name = "_upperPanel"
        Me._upperPanel.Size = New System.Drawing.Size(821, 250)
        Me._upperPanel.TabIndex = 7
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._expandAllCyclesCheckBox)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(821, 25)
        Me._topPanel.TabIndex = 0
        '
        '_expandAllCyclesCheckBox
        '
        Me._expandAllCyclesCheckBox.AutoSize = True
        Me._expandAllCyclesCheckBox.Location = New System.Drawing.Point(13, 5)
        Me._expandAllCyclesCheckBox.Name = "_expandAllCyclesCheckBox"
        Me._expandAllCyclesCheckBox.Size = New System.Drawing.Size(108, 17)
        Me._expandAllCyclesCheckBox.TabIndex = 5
        Me._expandAllCyclesCheckBox.Text = "&Expand all cycles"
        Me._expandAllCyclesCheckBox.UseVisualStyleBackColor = True
        '
        '_gridPanel
        '
        Me._gridPanel.Controls.Add(Me._grid)
        Me._gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gridPanel.Location = New System.Drawing.Point(0, 0)
        Me._gridPanel.Name = "_gridPanel"
        Me._gridPanel.Size = New System.Drawing.Size(821, 250)
        Me._gridPanel.TabIndex = 12
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.Padding = New System.Windows.Forms.Padding(0, 30, 0, 0)
        Me._grid.Size = New System.Drawing.Size(821, 250)
        Me._grid.TabIndex = 6
        '
        '_lowerPanel
        '
        Me._lowerPanel.Controls.Add(Me._fitProgressPanel)
        Me._lowerPanel.Controls.Add(Me._chart)
        Me._lowerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lowerPanel.Location = New System.Drawing.Point(0, 250)
        Me._lowerPanel.Name = "_lowerPanel"
        Me._lowerPanel.Size = New System.Drawing.Size(821, 302)
        Me._lowerPanel.TabIndex = 8
        '
        '_fitProgressPanel
        '
        Me._fitProgressPanel.BackColor = System.Drawing.Color.White
        Me._fitProgressPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._fitProgressPanel.Controls.Add(Me._abortCurrentButton)
        Me._fitProgressPanel.Controls.Add(Me._acceptButton)
        Me._fitProgressPanel.Controls.Add(Me._fitProgressPicBox)
        Me._fitProgressPanel.Controls.Add(Me._fitProgressLabel)
        Me._fitProgressPanel.Controls.Add(Me._abortButton)
        Me._fitProgressPanel.Location = New System.Drawing.Point(70, 30)
        Me._fitProgressPanel.Name = "_fitProgressPanel"
        Me._fitProgressPanel.Size = New System.Drawing.Size(278, 84)
        Me._fitProgressPanel.TabIndex = 0
        '
        '_abortCurrentButton
        '
        Me._abortCurrentButton.Location = New System.Drawing.Point(180, 29)
        Me._abortCurrentButton.Name = "_abortCurrentButton"
        Me._abortCurrentButton.Size = New System.Drawing.Size(93, 24)
        Me._abortCurrentButton.TabIndex = 2
        Me._abortCurrentButton.Text = "Abort &current"
        '
        '_acceptButton
        '
        Me._acceptButton.Location = New System.Drawing.Point(180, 55)
        Me._acceptButton.Name = "_acceptButton"
        Me._acceptButton.Size = New System.Drawing.Size(93, 24)
        Me._acceptButton.TabIndex = 3
        Me._acceptButton.Text = "&Accept"
        '
        '_fitProgressPicBox
        '
        Me._fitProgressPicBox.Location = New System.Drawing.Point(5, 21)
        Me._fitProgressPicBox.Name = "_fitProgressPicBox"
        Me._fitProgressPicBox.Size = New System.Drawing.Size(32, 32)
        Me._fitProgressPicBox.TabIndex = 7
        Me._fitProgressPicBox.TabStop = False
        '
        '_fitProgressLabel
        '
        Me._fitProgressLabel.BackColor = System.Drawing.SystemColors.Window
        Me._fitProgressLabel.Location = New System.Drawing.Point(46, 9)
        Me._fitProgressLabel.Name = "_fitProgressLabel"
        Me._fitProgressLabel.Size = New System.Drawing.Size(128, 66)
        Me._fitProgressLabel.TabIndex = 0
        Me._fitProgressLabel.Text = "_fitProgressLabel"
        '
        '_abortButton
        '
        Me._abortButton.Location = New System.Drawing.Point(180, 3)
        Me._abortButton.Name = "_abortButton"
        Me._abortButton.Size = New System.Drawing.Size(93, 24)
        Me._abortButton.TabIndex = 1
        Me._abortButton.Text = "Abort &remaining"
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me._chart.Size = New System.Drawing.Size(821, 302)
        Me._chart.TabIndex = 0
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.None
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Top
        Me._splitter.Location = New System.Drawing.Point(0, 250)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(821, 6)
        Me._splitter.TabIndex = 1
        Me._splitter.TabStop = False
        '
        '_fitProgressAnimationTimer
        '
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
        '_abort
        '
        Me._abort.Cursor = System.Windows.Forms.Cursors.Default
        Me._abort.Location = New System.Drawing.Point(184, 29)
        Me._abort.Name = "_abort"
        Me._abort.Size = New System.Drawing.Size(93, 24)
        Me._abort.TabIndex = 12
        Me._abort.Text = "Abort current"
        '
        'ConcentrationFitControl
        '
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._lowerPanel)
        Me.Controls.Add(Me._upperPanel)
        Me.Name = "ConcentrationFitControl"
        Me.Size = New System.Drawing.Size(821, 552)
        Me._upperPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me._topPanel.PerformLayout()
        Me._gridPanel.ResumeLayout(False)
        Me._lowerPanel.ResumeLayout(False)
        Me._fitProgressPanel.ResumeLayout(False)
        CType(Me._fitProgressPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
