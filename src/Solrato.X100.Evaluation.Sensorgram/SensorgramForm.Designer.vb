Partial Class SensorgramForm
    Inherits Solrato.X100.Evaluation.EvaluationManagement.MDIChildBaseForm

    Friend WithEvents _itemPreviousNextPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _cycleItemPreviousNext As Solrato.X100.Evaluation.Shared.ItemPreviousNext
    Friend WithEvents _bChart As AxBchartLib.AxBchart
    Friend WithEvents _toolMenuButton As Solrato.X100.SharedModules.MenuButton
    Friend WithEvents _zoomLockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _cycleASPItemPreviousNext As Solrato.X100.Evaluation.Shared.ItemPreviousNext
    Friend WithEvents _statusLabel As System.Windows.Forms.Label
    Friend WithEvents _referenceLinePanel As System.Windows.Forms.Panel
    Friend WithEvents _referenceLineTitleLabel As System.Windows.Forms.Label
    Friend WithEvents _curveItemPreviousNext As Solrato.X100.Evaluation.Shared.ItemPreviousNext

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SensorgramForm))
        Me._itemPreviousNextPanel = New System.Windows.Forms.Panel()
        Me._cycleASPItemPreviousNext = New Solrato.X100.Evaluation.Shared.ItemPreviousNext()
        Me._toolMenuButton = New Solrato.X100.SharedModules.MenuButton()
        Me._curveItemPreviousNext = New Solrato.X100.Evaluation.Shared.ItemPreviousNext()
        Me._cycleItemPreviousNext = New Solrato.X100.Evaluation.Shared.ItemPreviousNext()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._referenceLinePanel = New System.Windows.Forms.Panel()
        Me._referenceLineTitleLabel = New System.Windows.Forms.Label()
        Me._statusLabel = New System.Windows.Forms.Label()
        Me._zoomLockCheckBox = New System.Windows.Forms.CheckBox()
        Me._bChart = New AxBchartLib.AxBchart()
        Me._itemPreviousNextPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me._referenceLinePanel.SuspendLayout()
        CType(Me._bChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_itemPreviousNextPanel
        '
        Me._itemPreviousNextPanel.Controls.Add(Me._cycleASPItemPreviousNext)
        Me._itemPreviousNextPanel.Controls.Add(Me._toolMenuButton)
        Me._itemPreviousNextPanel.Controls.Add(Me._curveItemPreviousNext)
        Me._itemPreviousNextPanel.Controls.Add(Me._cycleItemPreviousNext)
        Me._itemPreviousNextPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._itemPreviousNextPanel.Location = New System.Drawing.Point(0, 0)
        Me._itemPreviousNextPanel.Name = "_itemPreviousNextPanel"
        Me._itemPreviousNextPanel.Size = New System.Drawing.Size(719, 25)
        Me._itemPreviousNextPanel.TabIndex = 4
        '
        '_cycleASPItemPreviousNext
        '
        Me._cycleASPItemPreviousNext.Location = New System.Drawing.Point(216, 0)
        Me._cycleASPItemPreviousNext.Name = "_cycleASPItemPreviousNext"
        Me._cycleASPItemPreviousNext.Size = New System.Drawing.Size(216, 24)
        Me._cycleASPItemPreviousNext.TabIndex = 1
        '
        '_toolMenuButton
        '
        Me._toolMenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._toolMenuButton.Caption = "Too&ls"
        Me._toolMenuButton.Location = New System.Drawing.Point(659, 0)
        Me._toolMenuButton.Menu = Nothing
        Me._toolMenuButton.Name = "_toolMenuButton"
        Me._toolMenuButton.Size = New System.Drawing.Size(60, 23)
        Me._toolMenuButton.TabIndex = 3
        '
        '_curveItemPreviousNext
        '
        Me._curveItemPreviousNext.Location = New System.Drawing.Point(0, 0)
        Me._curveItemPreviousNext.Name = "_curveItemPreviousNext"
        Me._curveItemPreviousNext.Size = New System.Drawing.Size(216, 24)
        Me._curveItemPreviousNext.TabIndex = 0
        '
        '_cycleItemPreviousNext
        '
        Me._cycleItemPreviousNext.Location = New System.Drawing.Point(432, 0)
        Me._cycleItemPreviousNext.Name = "_cycleItemPreviousNext"
        Me._cycleItemPreviousNext.Size = New System.Drawing.Size(208, 24)
        Me._cycleItemPreviousNext.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._referenceLinePanel)
        Me.Panel2.Controls.Add(Me._zoomLockCheckBox)
        Me.Panel2.Controls.Add(Me._bChart)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 25)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(719, 471)
        Me.Panel2.TabIndex = 5
        '
        '_referenceLinePanel
        '
        Me._referenceLinePanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._referenceLinePanel.BackColor = System.Drawing.SystemColors.Window
        Me._referenceLinePanel.Controls.Add(Me._referenceLineTitleLabel)
        Me._referenceLinePanel.Controls.Add(Me._statusLabel)
        Me._referenceLinePanel.Location = New System.Drawing.Point(461, 15)
        Me._referenceLinePanel.Name = "_referenceLinePanel"
        Me._referenceLinePanel.Size = New System.Drawing.Size(142, 40)
        Me._referenceLinePanel.TabIndex = 3
        '
        '_referenceLineTitleLabel
        '
        Me._referenceLineTitleLabel.BackColor = System.Drawing.SystemColors.Window
        Me._referenceLineTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._referenceLineTitleLabel.Location = New System.Drawing.Point(0, 1)
        Me._referenceLineTitleLabel.Name = "_referenceLineTitleLabel"
        Me._referenceLineTitleLabel.Size = New System.Drawing.Size(142, 20)
        Me._referenceLineTitleLabel.TabIndex = 3
        Me._referenceLineTitleLabel.Text = "Reference line:"
        '
        '_statusLabel
        '
        Me._statusLabel.BackColor = System.Drawing.SystemColors.Window
        Me._statusLabel.Location = New System.Drawing.Point(0, 20)
        Me._statusLabel.Name = "_statusLabel"
        Me._statusLabel.Size = New System.Drawing.Size(142, 20)
        Me._statusLabel.TabIndex = 2
        Me._statusLabel.Text = "_statusLabel"
        '
        '_zoomLockCheckBox
        '
        Me._zoomLockCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._zoomLockCheckBox.BackColor = System.Drawing.SystemColors.Window
        Me._zoomLockCheckBox.Location = New System.Drawing.Point(619, 15)
        Me._zoomLockCheckBox.Name = "_zoomLockCheckBox"
        Me._zoomLockCheckBox.Size = New System.Drawing.Size(88, 16)
        Me._zoomLockCheckBox.TabIndex = 1
        Me._zoomLockCheckBox.Text = "&Zoom Lock"
        Me._zoomLockCheckBox.UseVisualStyleBackColor = False
        '
        '_bChart
        '
        Me._bChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bChart.Location = New System.Drawing.Point(0, 0)
        Me._bChart.Name = "_bChart"
        Me._bChart.OcxState = CType(resources.GetObject("_bChart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._bChart.Size = New System.Drawing.Size(719, 471)
        Me._bChart.TabIndex = 0
        Me._bChart.TabStop = False
        '
        'SensorgramForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(719, 496)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me._itemPreviousNextPanel)
        Me.Name = "SensorgramForm"
        Me.Text = "Form1"
        Me._itemPreviousNextPanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me._referenceLinePanel.ResumeLayout(False)
        CType(Me._bChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

End Class
