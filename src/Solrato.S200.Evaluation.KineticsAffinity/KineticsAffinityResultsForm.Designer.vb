Imports Solrato.S200.SharedModules
Imports Solrato.S200.Evaluation.EvaluationManagement

Partial Class KineticsAffinityResultsForm
    Inherits MDIChildBaseForm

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

    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _fitCb As System.Windows.Forms.ComboBox
    Friend WithEvents _fitControl As FitControl
    Friend WithEvents _fitsLabel As System.Windows.Forms.Label
    Friend WithEvents _fitsPanel As System.Windows.Forms.Panel
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Protected WithEvents _helpButton As System.Windows.Forms.Button
    Protected WithEvents _closeButton As System.Windows.Forms.Button
    Private WithEvents _labelControl As LabelControl
    Private WithEvents _toolsMenuButton As MenuButton
    Protected WithEvents _buttonPanel As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KineticsAffinityResultsForm))
        Me._fitsPanel = New System.Windows.Forms.Panel
        Me._fitCb = New System.Windows.Forms.ComboBox
        Me._toolsMenuButton = New Solrato.X100.SharedModules.MenuButton
        Me._fitsLabel = New System.Windows.Forms.Label
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._fitControl = New FitControl
        Me._topPanel = New System.Windows.Forms.Panel
        Me._labelControl = New LabelControl
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._closeButton = New System.Windows.Forms.Button
        Me._fitsPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me._buttonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_fitsPanel
        '
        Me._fitsPanel.Controls.Add(Me._fitCb)
        Me._fitsPanel.Controls.Add(Me._toolsMenuButton)
        Me._fitsPanel.Controls.Add(Me._fitsLabel)
        Me._fitsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._fitsPanel.Location = New System.Drawing.Point(0, 24)
        Me._fitsPanel.Name = "_fitsPanel"
        Me._fitsPanel.Size = New System.Drawing.Size(632, 24)
        Me._fitsPanel.TabIndex = 0
        '
        '_fitCb
        '
        Me._fitCb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fitCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._fitCb.Location = New System.Drawing.Point(28, 0)
        Me._fitCb.Name = "_fitCb"
        Me._fitCb.Size = New System.Drawing.Size(529, 21)
        Me._fitCb.TabIndex = 0
        '
        '_toolsMenuButton
        '
        Me._toolsMenuButton.Caption = "Tools"
        Me._toolsMenuButton.Dock = System.Windows.Forms.DockStyle.Right
        Me._toolsMenuButton.Location = New System.Drawing.Point(557, 0)
        Me._toolsMenuButton.Menu = Nothing
        Me._toolsMenuButton.Name = "_toolsMenuButton"
        Me._toolsMenuButton.Size = New System.Drawing.Size(75, 24)
        Me._toolsMenuButton.TabIndex = 2
        '
        '_fitsLabel
        '
        Me._fitsLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._fitsLabel.Location = New System.Drawing.Point(0, 0)
        Me._fitsLabel.Name = "_fitsLabel"
        Me._fitsLabel.Size = New System.Drawing.Size(28, 24)
        Me._fitsLabel.TabIndex = 1
        Me._fitsLabel.Text = "Fits:"
        Me._fitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._fitControl)
        Me._bottomPanel.Controls.Add(Me._fitsPanel)
        Me._bottomPanel.Controls.Add(Me._topPanel)
        Me._bottomPanel.Controls.Add(Me._buttonPanel)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bottomPanel.Location = New System.Drawing.Point(0, 0)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(632, 453)
        Me._bottomPanel.TabIndex = 1
        '
        '_fitControl
        '
        Me._fitControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fitControl.Location = New System.Drawing.Point(0, 48)
        Me._fitControl.Name = "_fitControl"
        Me._fitControl.Size = New System.Drawing.Size(632, 379)
        Me._fitControl.TabIndex = 0
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._labelControl)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(632, 24)
        Me._topPanel.TabIndex = 1
        '
        '_labelControl
        '
        Me._labelControl.Curve = "Fc=X-Y corr"
        Me._labelControl.Ligand = "123456789012345678"
        Me._labelControl.Location = New System.Drawing.Point(0, 4)
        Me._labelControl.Name = "_labelControl"
        Me._labelControl.Sample = "123456789012345678"
        Me._labelControl.Size = New System.Drawing.Size(600, 14)
        Me._labelControl.TabIndex = 0
        Me._labelControl.Temperature = "123"
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 427)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(632, 26)
        Me._buttonPanel.TabIndex = 4
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(3, 1)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(554, 1)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 2
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'KineticsAffinityResultsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me._bottomPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "KineticsAffinityResultsForm"
        Me._fitsPanel.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me._buttonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
