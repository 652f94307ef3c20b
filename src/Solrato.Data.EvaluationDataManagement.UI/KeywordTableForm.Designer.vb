Partial Class KeywordTableForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _changeButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _resetFilterBarButton As System.Windows.Forms.Button
    Friend WithEvents _editButton As System.Windows.Forms.Button
    Friend WithEvents _removeButton As System.Windows.Forms.Button
    Friend WithEvents _addButton As System.Windows.Forms.Button
    Friend WithEvents _keywordGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
    Friend WithEvents _closePanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _tablePanel As System.Windows.Forms.Panel
    Friend WithEvents _concentrationUnitGrid As Syncfusion.Windows.Forms.Grid.GridDataBoundGrid
    Friend WithEvents _finishButton As System.Windows.Forms.Button
    Friend WithEvents _fileConcUnitsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _concentrationUnitComboBox As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._closePanel = New System.Windows.Forms.Panel()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._finishButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._changeButtonsPanel = New System.Windows.Forms.Panel()
        Me._fileConcUnitsGroupBox = New System.Windows.Forms.GroupBox()
        Me._concentrationUnitComboBox = New System.Windows.Forms.ComboBox()
        Me._concentrationUnitGrid = New Syncfusion.Windows.Forms.Grid.GridDataBoundGrid()
        Me._editButton = New System.Windows.Forms.Button()
        Me._removeButton = New System.Windows.Forms.Button()
        Me._addButton = New System.Windows.Forms.Button()
        Me._resetFilterBarButton = New System.Windows.Forms.Button()
        Me._tablePanel = New System.Windows.Forms.Panel()
        Me._keywordGrid = New Syncfusion.Windows.Forms.Grid.GridDataBoundGrid()
        Me._buttonPanel.SuspendLayout()
        Me._closePanel.SuspendLayout()
        Me._changeButtonsPanel.SuspendLayout()
        Me._fileConcUnitsGroupBox.SuspendLayout()
        CType(Me._concentrationUnitGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tablePanel.SuspendLayout()
        CType(Me._keywordGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._closePanel)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 528)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(794, 40)
        Me._buttonPanel.TabIndex = 2
        '
        '_closePanel
        '
        Me._closePanel.Controls.Add(Me._cancelButton)
        Me._closePanel.Controls.Add(Me._finishButton)
        Me._closePanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._closePanel.Location = New System.Drawing.Point(626, 0)
        Me._closePanel.Name = "_closePanel"
        Me._closePanel.Size = New System.Drawing.Size(168, 40)
        Me._closePanel.TabIndex = 1
        '
        '_cancelButton
        '
        Me._cancelButton.CausesValidation = False
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(86, 8)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "&Cancel"
        '
        '_finishButton
        '
        Me._finishButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._finishButton.Location = New System.Drawing.Point(6, 8)
        Me._finishButton.Name = "_finishButton"
        Me._finishButton.TabIndex = 0
        Me._finishButton.Text = "&Finish"
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(8, 8)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "&Help"
        '
        '_changeButtonsPanel
        '
        Me._changeButtonsPanel.Controls.Add(Me._fileConcUnitsGroupBox)
        Me._changeButtonsPanel.Controls.Add(Me._editButton)
        Me._changeButtonsPanel.Controls.Add(Me._removeButton)
        Me._changeButtonsPanel.Controls.Add(Me._addButton)
        Me._changeButtonsPanel.Controls.Add(Me._resetFilterBarButton)
        Me._changeButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._changeButtonsPanel.Location = New System.Drawing.Point(642, 0)
        Me._changeButtonsPanel.Name = "_changeButtonsPanel"
        Me._changeButtonsPanel.Size = New System.Drawing.Size(152, 528)
        Me._changeButtonsPanel.TabIndex = 1
        '
        '_fileConcUnitsGroupBox
        '
        Me._fileConcUnitsGroupBox.Controls.Add(Me._concentrationUnitComboBox)
        Me._fileConcUnitsGroupBox.Controls.Add(Me._concentrationUnitGrid)
        Me._fileConcUnitsGroupBox.Location = New System.Drawing.Point(9, 232)
        Me._fileConcUnitsGroupBox.Name = "_fileConcUnitsGroupBox"
        Me._fileConcUnitsGroupBox.Size = New System.Drawing.Size(136, 80)
        Me._fileConcUnitsGroupBox.TabIndex = 4
        Me._fileConcUnitsGroupBox.TabStop = False
        Me._fileConcUnitsGroupBox.Text = "Concentration Units"
        '
        '_concentrationUnitComboBox
        '
        Me._concentrationUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._concentrationUnitComboBox.Location = New System.Drawing.Point(8, 18)
        Me._concentrationUnitComboBox.Name = "_concentrationUnitComboBox"
        Me._concentrationUnitComboBox.Size = New System.Drawing.Size(121, 21)
        Me._concentrationUnitComboBox.TabIndex = 0
        '
        '_concentrationUnitGrid
        '
        Me._concentrationUnitGrid.AllowDragSelectedCols = True
        Me._concentrationUnitGrid.Location = New System.Drawing.Point(8, 16)
        Me._concentrationUnitGrid.Name = "_concentrationUnitGrid"
        Me._concentrationUnitGrid.OptimizeInsertRemoveCells = True
        Me._concentrationUnitGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me._concentrationUnitGrid.Size = New System.Drawing.Size(118, 56)
        Me._concentrationUnitGrid.SmartSizeBox = False
        Me._concentrationUnitGrid.SortBehavior = Syncfusion.Windows.Forms.Grid.GridSortBehavior.DoubleClick
        Me._concentrationUnitGrid.TabIndex = 1
        Me._concentrationUnitGrid.Text = "GridDataBoundGrid1"
        Me._concentrationUnitGrid.UseListChangedEvent = True
        '
        '_editButton
        '
        Me._editButton.Location = New System.Drawing.Point(24, 96)
        Me._editButton.Name = "_editButton"
        Me._editButton.Size = New System.Drawing.Size(104, 23)
        Me._editButton.TabIndex = 2
        Me._editButton.Text = "Rename Keyword"
        '
        '_removeButton
        '
        Me._removeButton.Location = New System.Drawing.Point(24, 128)
        Me._removeButton.Name = "_removeButton"
        Me._removeButton.Size = New System.Drawing.Size(104, 23)
        Me._removeButton.TabIndex = 3
        Me._removeButton.Text = "Remove Keyword"
        '
        '_addButton
        '
        Me._addButton.Location = New System.Drawing.Point(24, 64)
        Me._addButton.Name = "_addButton"
        Me._addButton.Size = New System.Drawing.Size(104, 23)
        Me._addButton.TabIndex = 1
        Me._addButton.Text = "Add Keyword"
        '
        '_resetFilterBarButton
        '
        Me._resetFilterBarButton.Location = New System.Drawing.Point(24, 8)
        Me._resetFilterBarButton.Name = "_resetFilterBarButton"
        Me._resetFilterBarButton.Size = New System.Drawing.Size(104, 23)
        Me._resetFilterBarButton.TabIndex = 0
        Me._resetFilterBarButton.Text = "Reset All Filters"
        '
        '_tablePanel
        '
        Me._tablePanel.Controls.Add(Me._keywordGrid)
        Me._tablePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tablePanel.Location = New System.Drawing.Point(0, 0)
        Me._tablePanel.Name = "_tablePanel"
        Me._tablePanel.Size = New System.Drawing.Size(642, 528)
        Me._tablePanel.TabIndex = 0
        '
        '_keywordGrid
        '
        Me._keywordGrid.AllowDragSelectedCols = True
        Me._keywordGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._keywordGrid.Location = New System.Drawing.Point(0, 0)
        Me._keywordGrid.Name = "_keywordGrid"
        Me._keywordGrid.OptimizeInsertRemoveCells = True
        Me._keywordGrid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me._keywordGrid.Size = New System.Drawing.Size(642, 528)
        Me._keywordGrid.SmartSizeBox = False
        Me._keywordGrid.SortBehavior = Syncfusion.Windows.Forms.Grid.GridSortBehavior.DoubleClick
        Me._keywordGrid.TabIndex = 0
        Me._keywordGrid.Text = "GridDataBoundGrid1"
        Me._keywordGrid.UseListChangedEvent = True
        '
        'KeywordTableForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(794, 568)
        Me.Controls.Add(Me._tablePanel)
        Me.Controls.Add(Me._changeButtonsPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "KeywordTableForm"
        Me.ShowInTaskbar = False
        Me.Text = "KeywordTableForm"
        Me._buttonPanel.ResumeLayout(False)
        Me._closePanel.ResumeLayout(False)
        Me._changeButtonsPanel.ResumeLayout(False)
        Me._fileConcUnitsGroupBox.ResumeLayout(False)
        CType(Me._concentrationUnitGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tablePanel.ResumeLayout(False)
        CType(Me._keywordGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
