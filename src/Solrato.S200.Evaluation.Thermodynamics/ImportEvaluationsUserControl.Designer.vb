Partial Class ImportEvaluationsUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents _uncheckAllButton As System.Windows.Forms.Button
    Private WithEvents _selectionPanel As System.Windows.Forms.Panel
    Private WithEvents _modelComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _sampleComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _sampleLabel As System.Windows.Forms.Label
    Private WithEvents _ligandComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _ligandFieldResultMode As System.Windows.Forms.Label
    Private WithEvents _ligandLabel As System.Windows.Forms.Label
    Private WithEvents _modelLabel As System.Windows.Forms.Label
    Private WithEvents _modelFieldResultMode As System.Windows.Forms.Label
    Private WithEvents _sampleFieldResultMode As System.Windows.Forms.Label
    Private WithEvents _checkAllEvaulationsPanel As System.Windows.Forms.Panel
    Private WithEvents _checkAllButton As System.Windows.Forms.Button
    Private WithEvents _checkButtonsPanel As System.Windows.Forms.Panel
    Private WithEvents _leftFramePanel As System.Windows.Forms.Panel
    Private WithEvents _rightFramePanel As System.Windows.Forms.Panel
    Private WithEvents _importGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
    Private WithEvents _smallRightFramePanel As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._selectionPanel = New System.Windows.Forms.Panel
        Me._ligandComboBox = New System.Windows.Forms.ComboBox
        Me._sampleComboBox = New System.Windows.Forms.ComboBox
        Me._modelComboBox = New System.Windows.Forms.ComboBox
        Me._modelFieldResultMode = New System.Windows.Forms.Label
        Me._ligandFieldResultMode = New System.Windows.Forms.Label
        Me._sampleFieldResultMode = New System.Windows.Forms.Label
        Me._modelLabel = New System.Windows.Forms.Label
        Me._ligandLabel = New System.Windows.Forms.Label
        Me._sampleLabel = New System.Windows.Forms.Label
        Me._checkAllEvaulationsPanel = New System.Windows.Forms.Panel
        Me._checkButtonsPanel = New System.Windows.Forms.Panel
        Me._uncheckAllButton = New System.Windows.Forms.Button
        Me._checkAllButton = New System.Windows.Forms.Button
        Me._smallRightFramePanel = New System.Windows.Forms.Panel
        Me._leftFramePanel = New System.Windows.Forms.Panel
        Me._rightFramePanel = New System.Windows.Forms.Panel
        Me._importGrid = New Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
        Me._selectionPanel.SuspendLayout()
        Me._checkAllEvaulationsPanel.SuspendLayout()
        Me._checkButtonsPanel.SuspendLayout()
        CType(Me._importGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_selectionPanel
        '
        Me._selectionPanel.Controls.Add(Me._ligandComboBox)
        Me._selectionPanel.Controls.Add(Me._sampleComboBox)
        Me._selectionPanel.Controls.Add(Me._modelComboBox)
        Me._selectionPanel.Controls.Add(Me._modelFieldResultMode)
        Me._selectionPanel.Controls.Add(Me._ligandFieldResultMode)
        Me._selectionPanel.Controls.Add(Me._sampleFieldResultMode)
        Me._selectionPanel.Controls.Add(Me._modelLabel)
        Me._selectionPanel.Controls.Add(Me._ligandLabel)
        Me._selectionPanel.Controls.Add(Me._sampleLabel)
        Me._selectionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._selectionPanel.Location = New System.Drawing.Point(0, 0)
        Me._selectionPanel.Name = "_selectionPanel"
        Me._selectionPanel.Size = New System.Drawing.Size(776, 40)
        Me._selectionPanel.TabIndex = 0
        '
        '_ligandComboBox
        '
        Me._ligandComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._ligandComboBox.ItemHeight = 13
        Me._ligandComboBox.Location = New System.Drawing.Point(53, 7)
        Me._ligandComboBox.Name = "_ligandComboBox"
        Me._ligandComboBox.Size = New System.Drawing.Size(180, 21)
        Me._ligandComboBox.Sorted = True
        Me._ligandComboBox.TabIndex = 1
        '
        '_sampleComboBox
        '
        Me._sampleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._sampleComboBox.ItemHeight = 13
        Me._sampleComboBox.Location = New System.Drawing.Point(300, 7)
        Me._sampleComboBox.Name = "_sampleComboBox"
        Me._sampleComboBox.Size = New System.Drawing.Size(180, 21)
        Me._sampleComboBox.Sorted = True
        Me._sampleComboBox.TabIndex = 4
        '
        '_modelComboBox
        '
        Me._modelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._modelComboBox.ItemHeight = 13
        Me._modelComboBox.Location = New System.Drawing.Point(541, 7)
        Me._modelComboBox.Name = "_modelComboBox"
        Me._modelComboBox.Size = New System.Drawing.Size(215, 21)
        Me._modelComboBox.TabIndex = 7
        '
        '_modelFieldResultMode
        '
        Me._modelFieldResultMode.BackColor = System.Drawing.SystemColors.Control
        Me._modelFieldResultMode.Location = New System.Drawing.Point(541, 10)
        Me._modelFieldResultMode.Name = "_modelFieldResultMode"
        Me._modelFieldResultMode.Size = New System.Drawing.Size(215, 16)
        Me._modelFieldResultMode.TabIndex = 8
        '
        '_ligandFieldResultMode
        '
        Me._ligandFieldResultMode.BackColor = System.Drawing.SystemColors.Control
        Me._ligandFieldResultMode.Location = New System.Drawing.Point(53, 10)
        Me._ligandFieldResultMode.Name = "_ligandFieldResultMode"
        Me._ligandFieldResultMode.Size = New System.Drawing.Size(180, 16)
        Me._ligandFieldResultMode.TabIndex = 2
        '
        '_sampleFieldResultMode
        '
        Me._sampleFieldResultMode.BackColor = System.Drawing.SystemColors.Control
        Me._sampleFieldResultMode.Location = New System.Drawing.Point(300, 10)
        Me._sampleFieldResultMode.Name = "_sampleFieldResultMode"
        Me._sampleFieldResultMode.Size = New System.Drawing.Size(180, 16)
        Me._sampleFieldResultMode.TabIndex = 5
        '
        '_modelLabel
        '
        Me._modelLabel.AutoSize = True
        Me._modelLabel.Location = New System.Drawing.Point(496, 10)
        Me._modelLabel.Name = "_modelLabel"
        Me._modelLabel.Size = New System.Drawing.Size(39, 13)
        Me._modelLabel.TabIndex = 6
        Me._modelLabel.Text = "Model:"
        '
        '_ligandLabel
        '
        Me._ligandLabel.AutoSize = True
        Me._ligandLabel.Location = New System.Drawing.Point(5, 10)
        Me._ligandLabel.Name = "_ligandLabel"
        Me._ligandLabel.Size = New System.Drawing.Size(42, 13)
        Me._ligandLabel.TabIndex = 0
        Me._ligandLabel.Text = "Ligand:"
        '
        '_sampleLabel
        '
        Me._sampleLabel.AutoSize = True
        Me._sampleLabel.Location = New System.Drawing.Point(249, 10)
        Me._sampleLabel.Name = "_sampleLabel"
        Me._sampleLabel.Size = New System.Drawing.Size(45, 13)
        Me._sampleLabel.TabIndex = 3
        Me._sampleLabel.Text = "Sample:"
        '
        '_checkAllEvaulationsPanel
        '
        Me._checkAllEvaulationsPanel.Controls.Add(Me._checkButtonsPanel)
        Me._checkAllEvaulationsPanel.Controls.Add(Me._smallRightFramePanel)
        Me._checkAllEvaulationsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._checkAllEvaulationsPanel.Location = New System.Drawing.Point(0, 464)
        Me._checkAllEvaulationsPanel.Name = "_checkAllEvaulationsPanel"
        Me._checkAllEvaulationsPanel.Size = New System.Drawing.Size(776, 40)
        Me._checkAllEvaulationsPanel.TabIndex = 21
        '
        '_checkButtonsPanel
        '
        Me._checkButtonsPanel.Controls.Add(Me._uncheckAllButton)
        Me._checkButtonsPanel.Controls.Add(Me._checkAllButton)
        Me._checkButtonsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._checkButtonsPanel.Location = New System.Drawing.Point(0, 0)
        Me._checkButtonsPanel.Name = "_checkButtonsPanel"
        Me._checkButtonsPanel.Size = New System.Drawing.Size(168, 40)
        Me._checkButtonsPanel.TabIndex = 0
        '
        '_uncheckAllButton
        '
        Me._uncheckAllButton.Location = New System.Drawing.Point(88, 8)
        Me._uncheckAllButton.Name = "_uncheckAllButton"
        Me._uncheckAllButton.Size = New System.Drawing.Size(75, 23)
        Me._uncheckAllButton.TabIndex = 1
        Me._uncheckAllButton.Text = "Uncheck All"
        '
        '_checkAllButton
        '
        Me._checkAllButton.Location = New System.Drawing.Point(8, 8)
        Me._checkAllButton.Name = "_checkAllButton"
        Me._checkAllButton.Size = New System.Drawing.Size(75, 23)
        Me._checkAllButton.TabIndex = 0
        Me._checkAllButton.Text = "Check All"
        '
        '_smallRightFramePanel
        '
        Me._smallRightFramePanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._smallRightFramePanel.Location = New System.Drawing.Point(326, 0)
        Me._smallRightFramePanel.Name = "_smallRightFramePanel"
        Me._smallRightFramePanel.Size = New System.Drawing.Size(450, 40)
        Me._smallRightFramePanel.TabIndex = 1
        '
        '_leftFramePanel
        '
        Me._leftFramePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._leftFramePanel.Location = New System.Drawing.Point(0, 40)
        Me._leftFramePanel.Name = "_leftFramePanel"
        Me._leftFramePanel.Size = New System.Drawing.Size(8, 424)
        Me._leftFramePanel.TabIndex = 1
        '
        '_rightFramePanel
        '
        Me._rightFramePanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._rightFramePanel.Location = New System.Drawing.Point(764, 40)
        Me._rightFramePanel.Name = "_rightFramePanel"
        Me._rightFramePanel.Size = New System.Drawing.Size(12, 424)
        Me._rightFramePanel.TabIndex = 3
        '
        '_importGrid
        '
        Me._importGrid.AllowDragSelectedCols = True
        Me._importGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._importGrid.Location = New System.Drawing.Point(8, 40)
        Me._importGrid.Name = "_importGrid"
        Me._importGrid.OptimizeInsertRemoveCells = True
        Me._importGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me._importGrid.Size = New System.Drawing.Size(756, 424)
        Me._importGrid.SmartSizeBox = False
        Me._importGrid.SortBehavior = Syncfusion.Windows.Forms.Grid.GridSortBehavior.DoubleClick
        Me._importGrid.TabIndex = 2
        Me._importGrid.Text = "GridDataBoundGrid1"
        Me._importGrid.UseListChangedEvent = True
        '
        'ImportEvaluationsUserControl
        '
        Me.Controls.Add(Me._importGrid)
        Me.Controls.Add(Me._rightFramePanel)
        Me.Controls.Add(Me._leftFramePanel)
        Me.Controls.Add(Me._checkAllEvaulationsPanel)
        Me.Controls.Add(Me._selectionPanel)
        Me.Name = "ImportEvaluationsUserControl"
        Me.Size = New System.Drawing.Size(776, 504)
        Me._selectionPanel.ResumeLayout(False)
        Me._selectionPanel.PerformLayout()
        Me._checkAllEvaulationsPanel.ResumeLayout(False)
        Me._checkButtonsPanel.ResumeLayout(False)
        CType(Me._importGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
