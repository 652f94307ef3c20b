<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateScreeningForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._curveLabel = New System.Windows.Forms.Label
        Me._curveComboBox = New System.Windows.Forms.ComboBox
        Me._temperatureLabel = New System.Windows.Forms.Label
        Me._temperatureComboBox = New System.Windows.Forms.ComboBox
        Me._temperatureUnitLabel = New System.Windows.Forms.Label
        Me._nameLabel = New System.Windows.Forms.Label
        Me._nameTextBox = New System.Windows.Forms.TextBox
        Me._samplesGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._samplesLabel = New System.Windows.Forms.Label
        Me._includeAllButton = New System.Windows.Forms.Button
        Me._excludeAllButton = New System.Windows.Forms.Button
        Me._excludeSelectedButton = New System.Windows.Forms.Button
        Me._includeSelectedButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._createButton = New System.Windows.Forms.Button
        Me._multipleRmaxCheckBox = New System.Windows.Forms.CheckBox
        Me._curveNameListBox = New System.Windows.Forms.CheckedListBox
        Me._curvesLabel = New System.Windows.Forms.Label
        Me._rmaxLabel = New System.Windows.Forms.Label
        CType(Me._samplesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_curveLabel
        '
        Me._curveLabel.AutoSize = True
        Me._curveLabel.Location = New System.Drawing.Point(20, 82)
        Me._curveLabel.Name = "_curveLabel"
        Me._curveLabel.Size = New System.Drawing.Size(65, 13)
        Me._curveLabel.TabIndex = 4
        Me._curveLabel.Text = "Curve Type:"
        '
        '_curveComboBox
        '
        Me._curveComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._curveComboBox.FormattingEnabled = True
        Me._curveComboBox.Location = New System.Drawing.Point(91, 78)
        Me._curveComboBox.Name = "_curveComboBox"
        Me._curveComboBox.Size = New System.Drawing.Size(151, 21)
        Me._curveComboBox.TabIndex = 5
        '
        '_temperatureLabel
        '
        Me._temperatureLabel.AutoSize = True
        Me._temperatureLabel.Location = New System.Drawing.Point(282, 82)
        Me._temperatureLabel.Name = "_temperatureLabel"
        Me._temperatureLabel.Size = New System.Drawing.Size(70, 13)
        Me._temperatureLabel.TabIndex = 7
        Me._temperatureLabel.Text = "Temperature:"
        '
        '_temperatureComboBox
        '
        Me._temperatureComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._temperatureComboBox.FormattingEnabled = True
        Me._temperatureComboBox.Location = New System.Drawing.Point(358, 79)
        Me._temperatureComboBox.Name = "_temperatureComboBox"
        Me._temperatureComboBox.Size = New System.Drawing.Size(70, 21)
        Me._temperatureComboBox.TabIndex = 8
        '
        '_temperatureUnitLabel
        '
        Me._temperatureUnitLabel.AutoSize = True
        Me._temperatureUnitLabel.Location = New System.Drawing.Point(434, 82)
        Me._temperatureUnitLabel.Name = "_temperatureUnitLabel"
        Me._temperatureUnitLabel.Size = New System.Drawing.Size(24, 13)
        Me._temperatureUnitLabel.TabIndex = 9
        Me._temperatureUnitLabel.Text = "(°C)"
        '
        '_nameLabel
        '
        Me._nameLabel.AutoSize = True
        Me._nameLabel.Location = New System.Drawing.Point(20, 30)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(38, 13)
        Me._nameLabel.TabIndex = 2
        Me._nameLabel.Text = "Name:"
        '
        '_nameTextBox
        '
        Me._nameTextBox.Location = New System.Drawing.Point(91, 27)
        Me._nameTextBox.MaxLength = 30
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(195, 20)
        Me._nameTextBox.TabIndex = 3
        '
        '_samplesGrid
        '
        Me._samplesGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._samplesGrid.Location = New System.Drawing.Point(23, 272)
        Me._samplesGrid.Name = "_samplesGrid"
        Me._samplesGrid.SerializeCellsBehavior = Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior.DoNotSerializeCells
        Me._samplesGrid.Size = New System.Drawing.Size(510, 309)
        Me._samplesGrid.SmartSizeBox = False
        Me._samplesGrid.TabIndex = 15
        Me._samplesGrid.Text = "GridControl1"
        Me._samplesGrid.UseRightToLeftCompatibleTextBox = True
        '
        '_samplesLabel
        '
        Me._samplesLabel.AutoSize = True
        Me._samplesLabel.Location = New System.Drawing.Point(20, 250)
        Me._samplesLabel.Name = "_samplesLabel"
        Me._samplesLabel.Size = New System.Drawing.Size(47, 13)
        Me._samplesLabel.TabIndex = 14
        Me._samplesLabel.Text = "Samples"
        '
        '_includeAllButton
        '
        Me._includeAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._includeAllButton.Location = New System.Drawing.Point(550, 352)
        Me._includeAllButton.Name = "_includeAllButton"
        Me._includeAllButton.Size = New System.Drawing.Size(110, 24)
        Me._includeAllButton.TabIndex = 18
        Me._includeAllButton.Text = "I&nclude All"
        Me._includeAllButton.UseVisualStyleBackColor = True
        '
        '_excludeAllButton
        '
        Me._excludeAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._excludeAllButton.Location = New System.Drawing.Point(550, 382)
        Me._excludeAllButton.Name = "_excludeAllButton"
        Me._excludeAllButton.Size = New System.Drawing.Size(110, 24)
        Me._excludeAllButton.TabIndex = 19
        Me._excludeAllButton.Text = "E&xclude All"
        Me._excludeAllButton.UseVisualStyleBackColor = True
        '
        '_excludeSelectedButton
        '
        Me._excludeSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._excludeSelectedButton.Location = New System.Drawing.Point(550, 302)
        Me._excludeSelectedButton.Name = "_excludeSelectedButton"
        Me._excludeSelectedButton.Size = New System.Drawing.Size(110, 24)
        Me._excludeSelectedButton.TabIndex = 17
        Me._excludeSelectedButton.Text = "&Exclude Selected"
        Me._excludeSelectedButton.UseVisualStyleBackColor = True
        '
        '_includeSelectedButton
        '
        Me._includeSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._includeSelectedButton.Location = New System.Drawing.Point(550, 272)
        Me._includeSelectedButton.Name = "_includeSelectedButton"
        Me._includeSelectedButton.Size = New System.Drawing.Size(110, 24)
        Me._includeSelectedButton.TabIndex = 16
        Me._includeSelectedButton.Text = "&Include Selected"
        Me._includeSelectedButton.UseVisualStyleBackColor = True
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(23, 605)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 20
        Me._helpButton.Text = "&Help"
        Me._helpButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(580, 605)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_createButton
        '
        Me._createButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._createButton.Location = New System.Drawing.Point(494, 605)
        Me._createButton.Name = "_createButton"
        Me._createButton.Size = New System.Drawing.Size(80, 24)
        Me._createButton.TabIndex = 0
        Me._createButton.Text = "&Next >"
        Me._createButton.UseVisualStyleBackColor = True
        '
        '_multipleRmaxCheckBox
        '
        Me._multipleRmaxCheckBox.AutoSize = True
        Me._multipleRmaxCheckBox.Location = New System.Drawing.Point(285, 131)
        Me._multipleRmaxCheckBox.Name = "_multipleRmaxCheckBox"
        Me._multipleRmaxCheckBox.Size = New System.Drawing.Size(92, 17)
        Me._multipleRmaxCheckBox.TabIndex = 12
        Me._multipleRmaxCheckBox.Text = "Multiple Rmax"
        Me._multipleRmaxCheckBox.UseVisualStyleBackColor = True
        '
        '_curveNameListBox
        '
        Me._curveNameListBox.CheckOnClick = True
        Me._curveNameListBox.FormattingEnabled = True
        Me._curveNameListBox.Items.AddRange(New Object() {"Fc=2-1 corr", "Fc=3-1 corr", "Fc=4-1 corr", "Fc=4-3 corr"})
        Me._curveNameListBox.Location = New System.Drawing.Point(91, 132)
        Me._curveNameListBox.Name = "_curveNameListBox"
        Me._curveNameListBox.Size = New System.Drawing.Size(151, 94)
        Me._curveNameListBox.TabIndex = 11
        '
        '_curvesLabel
        '
        Me._curvesLabel.AutoSize = True
        Me._curvesLabel.Location = New System.Drawing.Point(20, 132)
        Me._curvesLabel.Name = "_curvesLabel"
        Me._curvesLabel.Size = New System.Drawing.Size(43, 13)
        Me._curvesLabel.TabIndex = 10
        Me._curvesLabel.Text = "Curves:"
        '
        '_rmaxLabel
        '
        Me._rmaxLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._rmaxLabel.Location = New System.Drawing.Point(382, 131)
        Me._rmaxLabel.Name = "_rmaxLabel"
        Me._rmaxLabel.Size = New System.Drawing.Size(151, 94)
        Me._rmaxLabel.TabIndex = 13
        Me._rmaxLabel.Text = "Rmax 1: Fc=2-1 corr" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rmax 2: Fc=3-1 corr" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rmax 3: Fc=4-1 corr" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rmax 4: Fc=4-3 corr"
        Me._rmaxLabel.Visible = False
        '
        'CreateScreeningForm
        '
        Me.AcceptButton = Me._createButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(684, 642)
        Me.Controls.Add(Me._rmaxLabel)
        Me.Controls.Add(Me._curvesLabel)
        Me.Controls.Add(Me._curveNameListBox)
        Me.Controls.Add(Me._multipleRmaxCheckBox)
        Me.Controls.Add(Me._includeAllButton)
        Me.Controls.Add(Me._excludeAllButton)
        Me.Controls.Add(Me._excludeSelectedButton)
        Me.Controls.Add(Me._includeSelectedButton)
        Me.Controls.Add(Me._helpButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._createButton)
        Me.Controls.Add(Me._samplesGrid)
        Me.Controls.Add(Me._nameTextBox)
        Me.Controls.Add(Me._temperatureComboBox)
        Me.Controls.Add(Me._curveComboBox)
        Me.Controls.Add(Me._temperatureUnitLabel)
        Me.Controls.Add(Me._temperatureLabel)
        Me.Controls.Add(Me._curveLabel)
        Me.Controls.Add(Me._nameLabel)
        Me.Controls.Add(Me._samplesLabel)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 680)
        Me.Name = "CreateScreeningForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Affinity/Kinetic Screen"
        CType(Me._samplesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _curveLabel As System.Windows.Forms.Label
    Private WithEvents _temperatureLabel As System.Windows.Forms.Label
    Private WithEvents _temperatureUnitLabel As System.Windows.Forms.Label
    Private WithEvents _nameLabel As System.Windows.Forms.Label
    Private WithEvents _samplesLabel As System.Windows.Forms.Label
    Private WithEvents _includeAllButton As System.Windows.Forms.Button
    Private WithEvents _excludeAllButton As System.Windows.Forms.Button
    Private WithEvents _excludeSelectedButton As System.Windows.Forms.Button
    Private WithEvents _includeSelectedButton As System.Windows.Forms.Button
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _createButton As System.Windows.Forms.Button
    Private WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Private WithEvents _curveComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _temperatureComboBox As System.Windows.Forms.ComboBox
    Private WithEvents _samplesGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Private WithEvents _multipleRmaxCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _curveNameListBox As System.Windows.Forms.CheckedListBox
    Private WithEvents _curvesLabel As System.Windows.Forms.Label
    Private WithEvents _rmaxLabel As System.Windows.Forms.Label
End Class
