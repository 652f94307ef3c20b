Imports Syncfusion.Windows.Forms.Grid

Partial Class ParameterFitDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm


    Friend WithEvents _helpButton As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: Do not modify this method!
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents _grid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterFitDialog))
        Me._grid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._helpButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_grid
        '
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 0)
        Me._grid.Name = "_grid"
        Me._grid.Size = New System.Drawing.Size(316, 233)
        Me._grid.SmartSizeBox = False
        Me._grid.TabIndex = 0
        Me._grid.Text = "_grid"
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._helpButton)
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 233)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(316, 35)
        Me._bottomPanel.TabIndex = 1
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(3, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 25)
        Me._helpButton.TabIndex = 3
        Me._helpButton.Text = "&Help"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(232, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "&Cancel"
        '
        '_okButton
        '
        Me._okButton.Location = New System.Drawing.Point(145, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 25)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "&OK"
        '
        'ParameterFitDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(314, 266)
        Me.ControlBox = False
        Me.Controls.Add(Me._grid)
        Me.Controls.Add(Me._bottomPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParameterFitDialog"
        Me.ShowInTaskbar = False
        Me.Text = "ParameterFitDialog"
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
