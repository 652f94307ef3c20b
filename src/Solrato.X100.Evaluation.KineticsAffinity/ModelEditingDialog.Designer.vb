Partial Class ModelEditingDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

    Friend WithEvents _associationLabel As System.Windows.Forms.Label
    Friend WithEvents _dissociationLabel As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer   'Required by the Windows Form Designer

    ''' <summary>
    ''' Overrides to dispose of the object.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim GridBaseStyle1 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle2 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle3 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle4 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle5 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle6 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle7 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Dim GridBaseStyle8 As Syncfusion.Windows.Forms.Grid.GridBaseStyle = New Syncfusion.Windows.Forms.Grid.GridBaseStyle
        Me._formulaGroupBox = New System.Windows.Forms.GroupBox
        Me._independentVariableLabel = New System.Windows.Forms.Label
        Me._formulaTextBox = New System.Windows.Forms.TextBox
        Me._topPanel = New System.Windows.Forms.Panel
        Me._descriptionTextBox = New System.Windows.Forms.TextBox
        Me._descriptionLabel = New System.Windows.Forms.Label
        Me._modelNameTextBox = New System.Windows.Forms.TextBox
        Me._nameLabel = New System.Windows.Forms.Label
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._rateEqsButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._reactionGroupBox = New System.Windows.Forms.GroupBox
        Me._reactionHeaderPanel = New System.Windows.Forms.Panel
        Me._kBackwardLabel = New System.Windows.Forms.Label
        Me._kForwardLabel = New System.Windows.Forms.Label
        Me._react3Label = New System.Windows.Forms.Label
        Me._react2Label = New System.Windows.Forms.Label
        Me._react1Label = New System.Windows.Forms.Label
        Me._interactionControl0 = New Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
        Me._interactionControl1 = New Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
        Me._interactionControl2 = New Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
        Me._interactionControl3 = New Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
        Me._interactionControl4 = New Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
        Me._tabControl = New System.Windows.Forms.TabControl
        Me._interactionTabPage = New System.Windows.Forms.TabPage
        Me._reactantsGroupBox = New System.Windows.Forms.GroupBox
        Me._complexPanel = New System.Windows.Forms.Panel
        Me._generatesResponseCheckBox = New System.Windows.Forms.CheckBox
        Me._complexMolecularWeightTextBox = New System.Windows.Forms.TextBox
        Me._complexMolecularWeightCheckBox = New System.Windows.Forms.CheckBox
        Me._complexLabel = New System.Windows.Forms.Label
        Me._complexCategoryLabel = New System.Windows.Forms.Label
        Me._ligandPanel = New System.Windows.Forms.Panel
        Me._ligandMolecularWeightTextBox = New System.Windows.Forms.TextBox
        Me._bindingCapacityTextBox = New System.Windows.Forms.TextBox
        Me._ligandMolecularWeightCheckBox = New System.Windows.Forms.CheckBox
        Me._bindingCapacityLabel = New System.Windows.Forms.Label
        Me._ligandLabel = New System.Windows.Forms.Label
        Me._ligandCategoryLabel = New System.Windows.Forms.Label
        Me._analytePanel = New System.Windows.Forms.Panel
        Me._analyteMolecularWeightTextBox = New System.Windows.Forms.TextBox
        Me._massTransferTextBox = New System.Windows.Forms.TextBox
        Me._concentrationTextBox = New System.Windows.Forms.TextBox
        Me._noOfBlockedSitesTextBox = New System.Windows.Forms.TextBox
        Me._noOfblockedSitesCheckBox = New System.Windows.Forms.CheckBox
        Me._analyteMolecularWeightCheckBox = New System.Windows.Forms.CheckBox
        Me._massTransferCheckBox = New System.Windows.Forms.CheckBox
        Me._concentrationLabel = New System.Windows.Forms.Label
        Me._analyteLabel = New System.Windows.Forms.Label
        Me._analyteCategoryLabel = New System.Windows.Forms.Label
        Me._reactantsPanel = New System.Windows.Forms.Panel
        Me._reactantsListBox = New System.Windows.Forms.ListBox
        Me._newReactantButton = New System.Windows.Forms.Button
        Me._deleteReactantButton = New System.Windows.Forms.Button
        Me._bulkAndDriftGroupBox = New System.Windows.Forms.GroupBox
        Me._associationLabel = New System.Windows.Forms.Label
        Me._dissociationLabel = New System.Windows.Forms.Label
        Me._responseLabel = New System.Windows.Forms.Label
        Me._driftTextBox = New System.Windows.Forms.TextBox
        Me._response2TextBox = New System.Windows.Forms.TextBox
        Me._response1TextBox = New System.Windows.Forms.TextBox
        Me._driftCheckBox = New System.Windows.Forms.CheckBox
        Me._refractiveIndex2CheckBox = New System.Windows.Forms.CheckBox
        Me._refractiveIndex1CheckBox = New System.Windows.Forms.CheckBox
        Me._parametersTabPage = New System.Windows.Forms.TabPage
        Me._parametersAndReportPanel = New System.Windows.Forms.Panel
        Me._parametersGroupBox = New System.Windows.Forms.GroupBox
        Me._parameterGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._parameterButtonPanel = New System.Windows.Forms.Panel
        Me._deleteParameterButton = New System.Windows.Forms.Button
        Me._editParameterButton = New System.Windows.Forms.Button
        Me._addParameterButton = New System.Windows.Forms.Button
        Me._reportGroupBox = New System.Windows.Forms.GroupBox
        Me._reportGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._formulaGroupBox.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._reactionGroupBox.SuspendLayout()
        Me._reactionHeaderPanel.SuspendLayout()
        Me._tabControl.SuspendLayout()
        Me._interactionTabPage.SuspendLayout()
        Me._reactantsGroupBox.SuspendLayout()
        Me._complexPanel.SuspendLayout()
        Me._ligandPanel.SuspendLayout()
        Me._analytePanel.SuspendLayout()
        Me._reactantsPanel.SuspendLayout()
        Me._bulkAndDriftGroupBox.SuspendLayout()
        Me._parametersTabPage.SuspendLayout()
        Me._parametersAndReportPanel.SuspendLayout()
        Me._parametersGroupBox.SuspendLayout()
        CType(Me._parameterGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._parameterButtonPanel.SuspendLayout()
        Me._reportGroupBox.SuspendLayout()
        CType(Me._reportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_formulaGroupBox
        '
        Me._formulaGroupBox.Controls.Add(Me._independentVariableLabel)
        Me._formulaGroupBox.Controls.Add(Me._formulaTextBox)
        Me._formulaGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._formulaGroupBox.Location = New System.Drawing.Point(2, 74)
        Me._formulaGroupBox.Name = "_formulaGroupBox"
        Me._formulaGroupBox.Size = New System.Drawing.Size(862, 110)
        Me._formulaGroupBox.TabIndex = 9
        Me._formulaGroupBox.TabStop = False
        Me._formulaGroupBox.Text = "Formula"
        '
        '_independentVariableLabel
        '
        Me._independentVariableLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._independentVariableLabel.Location = New System.Drawing.Point(3, 88)
        Me._independentVariableLabel.Name = "_independentVariableLabel"
        Me._independentVariableLabel.Size = New System.Drawing.Size(856, 19)
        Me._independentVariableLabel.TabIndex = 1
        Me._independentVariableLabel.Text = "Independent variable:"
        Me._independentVariableLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_formulaTextBox
        '
        Me._formulaTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._formulaTextBox.Location = New System.Drawing.Point(3, 16)
        Me._formulaTextBox.Multiline = True
        Me._formulaTextBox.Name = "_formulaTextBox"
        Me._formulaTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._formulaTextBox.Size = New System.Drawing.Size(856, 72)
        Me._formulaTextBox.TabIndex = 0
        Me._formulaTextBox.Text = "_formulaTextBox"
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._descriptionTextBox)
        Me._topPanel.Controls.Add(Me._descriptionLabel)
        Me._topPanel.Controls.Add(Me._modelNameTextBox)
        Me._topPanel.Controls.Add(Me._nameLabel)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(2, 2)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(862, 72)
        Me._topPanel.TabIndex = 10
        '
        '_descriptionTextBox
        '
        Me._descriptionTextBox.Location = New System.Drawing.Point(80, 30)
        Me._descriptionTextBox.MaxLength = 150
        Me._descriptionTextBox.Multiline = True
        Me._descriptionTextBox.Name = "_descriptionTextBox"
        Me._descriptionTextBox.Size = New System.Drawing.Size(432, 36)
        Me._descriptionTextBox.TabIndex = 13
        '
        '_descriptionLabel
        '
        Me._descriptionLabel.Location = New System.Drawing.Point(5, 30)
        Me._descriptionLabel.Name = "_descriptionLabel"
        Me._descriptionLabel.Size = New System.Drawing.Size(64, 16)
        Me._descriptionLabel.TabIndex = 12
        Me._descriptionLabel.Text = "&Description:"
        '
        '_modelNameTextBox
        '
        Me._modelNameTextBox.Location = New System.Drawing.Point(80, 5)
        Me._modelNameTextBox.MaxLength = 30
        Me._modelNameTextBox.Name = "_modelNameTextBox"
        Me._modelNameTextBox.Size = New System.Drawing.Size(432, 20)
        Me._modelNameTextBox.TabIndex = 10
        '
        '_nameLabel
        '
        Me._nameLabel.Location = New System.Drawing.Point(5, 5)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(72, 16)
        Me._nameLabel.TabIndex = 9
        Me._nameLabel.Text = "&Model Name:"
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._rateEqsButton)
        Me._bottomPanel.Controls.Add(Me._helpButton)
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(2, 727)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(862, 30)
        Me._bottomPanel.TabIndex = 12
        '
        '_rateEqsButton
        '
        Me._rateEqsButton.Location = New System.Drawing.Point(120, 5)
        Me._rateEqsButton.Name = "_rateEqsButton"
        Me._rateEqsButton.Size = New System.Drawing.Size(110, 25)
        Me._rateEqsButton.TabIndex = 6
        Me._rateEqsButton.Text = "&Rate Equations..."
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 25)
        Me._helpButton.TabIndex = 5
        Me._helpButton.Text = "Help"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.Location = New System.Drawing.Point(782, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 25)
        Me._cancelButton.TabIndex = 4
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(698, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 25)
        Me._okButton.TabIndex = 3
        Me._okButton.Text = "OK"
        '
        '_reactionGroupBox
        '
        Me._reactionGroupBox.Controls.Add(Me._reactionHeaderPanel)
        Me._reactionGroupBox.Controls.Add(Me._interactionControl0)
        Me._reactionGroupBox.Controls.Add(Me._interactionControl1)
        Me._reactionGroupBox.Controls.Add(Me._interactionControl2)
        Me._reactionGroupBox.Controls.Add(Me._interactionControl3)
        Me._reactionGroupBox.Controls.Add(Me._interactionControl4)
        Me._reactionGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._reactionGroupBox.Location = New System.Drawing.Point(2, 184)
        Me._reactionGroupBox.Name = "_reactionGroupBox"
        Me._reactionGroupBox.Size = New System.Drawing.Size(862, 167)
        Me._reactionGroupBox.TabIndex = 14
        Me._reactionGroupBox.TabStop = False
        Me._reactionGroupBox.Text = "Reaction"
        '
        '_reactionHeaderPanel
        '
        Me._reactionHeaderPanel.Controls.Add(Me._kBackwardLabel)
        Me._reactionHeaderPanel.Controls.Add(Me._kForwardLabel)
        Me._reactionHeaderPanel.Controls.Add(Me._react3Label)
        Me._reactionHeaderPanel.Controls.Add(Me._react2Label)
        Me._reactionHeaderPanel.Controls.Add(Me._react1Label)
        Me._reactionHeaderPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reactionHeaderPanel.Location = New System.Drawing.Point(3, 16)
        Me._reactionHeaderPanel.Name = "_reactionHeaderPanel"
        Me._reactionHeaderPanel.Size = New System.Drawing.Size(856, 18)
        Me._reactionHeaderPanel.TabIndex = 0
        '
        '_kBackwardLabel
        '
        Me._kBackwardLabel.AutoSize = True
        Me._kBackwardLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._kBackwardLabel.Location = New System.Drawing.Point(438, 0)
        Me._kBackwardLabel.Name = "_kBackwardLabel"
        Me._kBackwardLabel.Size = New System.Drawing.Size(73, 13)
        Me._kBackwardLabel.TabIndex = 4
        Me._kBackwardLabel.Text = "k-backward"
        '
        '_kForwardLabel
        '
        Me._kForwardLabel.AutoSize = True
        Me._kForwardLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._kForwardLabel.Location = New System.Drawing.Point(356, 0)
        Me._kForwardLabel.Name = "_kForwardLabel"
        Me._kForwardLabel.Size = New System.Drawing.Size(60, 13)
        Me._kForwardLabel.TabIndex = 3
        Me._kForwardLabel.Text = "k-forward"
        '
        '_react3Label
        '
        Me._react3Label.AutoSize = True
        Me._react3Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._react3Label.Location = New System.Drawing.Point(244, 0)
        Me._react3Label.Name = "_react3Label"
        Me._react3Label.Size = New System.Drawing.Size(52, 13)
        Me._react3Label.TabIndex = 2
        Me._react3Label.Text = "React 3"
        '
        '_react2Label
        '
        Me._react2Label.AutoSize = True
        Me._react2Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._react2Label.Location = New System.Drawing.Point(126, 0)
        Me._react2Label.Name = "_react2Label"
        Me._react2Label.Size = New System.Drawing.Size(52, 13)
        Me._react2Label.TabIndex = 1
        Me._react2Label.Text = "React 2"
        '
        '_react1Label
        '
        Me._react1Label.AutoSize = True
        Me._react1Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._react1Label.Location = New System.Drawing.Point(38, 0)
        Me._react1Label.Name = "_react1Label"
        Me._react1Label.Size = New System.Drawing.Size(52, 13)
        Me._react1Label.TabIndex = 0
        Me._react1Label.Text = "React 1"
        '
        '_interactionControl0
        '
        Me._interactionControl0.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._interactionControl0.Location = New System.Drawing.Point(3, 34)
        Me._interactionControl0.Name = "_interactionControl0"
        Me._interactionControl0.Size = New System.Drawing.Size(856, 25)
        Me._interactionControl0.TabIndex = 7
        '
        '_interactionControl1
        '
        Me._interactionControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._interactionControl1.Location = New System.Drawing.Point(3, 59)
        Me._interactionControl1.Name = "_interactionControl1"
        Me._interactionControl1.Size = New System.Drawing.Size(856, 25)
        Me._interactionControl1.TabIndex = 6
        '
        '_interactionControl2
        '
        Me._interactionControl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._interactionControl2.Location = New System.Drawing.Point(3, 84)
        Me._interactionControl2.Name = "_interactionControl2"
        Me._interactionControl2.Size = New System.Drawing.Size(856, 25)
        Me._interactionControl2.TabIndex = 2
        '
        '_interactionControl3
        '
        Me._interactionControl3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._interactionControl3.Location = New System.Drawing.Point(3, 109)
        Me._interactionControl3.Name = "_interactionControl3"
        Me._interactionControl3.Size = New System.Drawing.Size(856, 25)
        Me._interactionControl3.TabIndex = 1
        '
        '_interactionControl4
        '
        Me._interactionControl4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._interactionControl4.Location = New System.Drawing.Point(3, 134)
        Me._interactionControl4.Name = "_interactionControl4"
        Me._interactionControl4.Size = New System.Drawing.Size(856, 30)
        Me._interactionControl4.TabIndex = 5
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me._interactionTabPage)
        Me._tabControl.Controls.Add(Me._parametersTabPage)
        Me._tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tabControl.Location = New System.Drawing.Point(2, 351)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(862, 376)
        Me._tabControl.TabIndex = 15
        '
        '_interactionTabPage
        '
        Me._interactionTabPage.Controls.Add(Me._reactantsGroupBox)
        Me._interactionTabPage.Controls.Add(Me._bulkAndDriftGroupBox)
        Me._interactionTabPage.Location = New System.Drawing.Point(4, 22)
        Me._interactionTabPage.Name = "_interactionTabPage"
        Me._interactionTabPage.Size = New System.Drawing.Size(854, 350)
        Me._interactionTabPage.TabIndex = 0
        Me._interactionTabPage.Text = "Interaction"
        '
        '_reactantsGroupBox
        '
        Me._reactantsGroupBox.Controls.Add(Me._complexPanel)
        Me._reactantsGroupBox.Controls.Add(Me._ligandPanel)
        Me._reactantsGroupBox.Controls.Add(Me._analytePanel)
        Me._reactantsGroupBox.Controls.Add(Me._reactantsPanel)
        Me._reactantsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reactantsGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._reactantsGroupBox.Name = "_reactantsGroupBox"
        Me._reactantsGroupBox.Size = New System.Drawing.Size(854, 198)
        Me._reactantsGroupBox.TabIndex = 0
        Me._reactantsGroupBox.TabStop = False
        Me._reactantsGroupBox.Text = "Reactants"
        '
        '_complexPanel
        '
        Me._complexPanel.Controls.Add(Me._generatesResponseCheckBox)
        Me._complexPanel.Controls.Add(Me._complexMolecularWeightTextBox)
        Me._complexPanel.Controls.Add(Me._complexMolecularWeightCheckBox)
        Me._complexPanel.Controls.Add(Me._complexLabel)
        Me._complexPanel.Controls.Add(Me._complexCategoryLabel)
        Me._complexPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._complexPanel.Location = New System.Drawing.Point(623, 16)
        Me._complexPanel.Name = "_complexPanel"
        Me._complexPanel.Size = New System.Drawing.Size(224, 179)
        Me._complexPanel.TabIndex = 4
        '
        '_generatesResponseCheckBox
        '
        Me._generatesResponseCheckBox.Location = New System.Drawing.Point(8, 40)
        Me._generatesResponseCheckBox.Name = "_generatesResponseCheckBox"
        Me._generatesResponseCheckBox.Size = New System.Drawing.Size(128, 16)
        Me._generatesResponseCheckBox.TabIndex = 22
        Me._generatesResponseCheckBox.Text = "&Generates response"
        '
        '_complexMolecularWeightTextBox
        '
        Me._complexMolecularWeightTextBox.Enabled = False
        Me._complexMolecularWeightTextBox.Location = New System.Drawing.Point(136, 60)
        Me._complexMolecularWeightTextBox.Name = "_complexMolecularWeightTextBox"
        Me._complexMolecularWeightTextBox.Size = New System.Drawing.Size(80, 20)
        Me._complexMolecularWeightTextBox.TabIndex = 21
        '
        '_complexMolecularWeightCheckBox
        '
        Me._complexMolecularWeightCheckBox.Location = New System.Drawing.Point(8, 64)
        Me._complexMolecularWeightCheckBox.Name = "_complexMolecularWeightCheckBox"
        Me._complexMolecularWeightCheckBox.Size = New System.Drawing.Size(128, 16)
        Me._complexMolecularWeightCheckBox.TabIndex = 19
        Me._complexMolecularWeightCheckBox.Text = "&Molecular weight:"
        '
        '_complexLabel
        '
        Me._complexLabel.Location = New System.Drawing.Point(136, 8)
        Me._complexLabel.Name = "_complexLabel"
        Me._complexLabel.Size = New System.Drawing.Size(56, 16)
        Me._complexLabel.TabIndex = 17
        Me._complexLabel.Text = "Complex"
        '
        '_complexCategoryLabel
        '
        Me._complexCategoryLabel.Location = New System.Drawing.Point(8, 8)
        Me._complexCategoryLabel.Name = "_complexCategoryLabel"
        Me._complexCategoryLabel.Size = New System.Drawing.Size(54, 16)
        Me._complexCategoryLabel.TabIndex = 16
        Me._complexCategoryLabel.Text = "&Category:"
        '
        '_ligandPanel
        '
        Me._ligandPanel.Controls.Add(Me._ligandMolecularWeightTextBox)
        Me._ligandPanel.Controls.Add(Me._bindingCapacityTextBox)
        Me._ligandPanel.Controls.Add(Me._ligandMolecularWeightCheckBox)
        Me._ligandPanel.Controls.Add(Me._bindingCapacityLabel)
        Me._ligandPanel.Controls.Add(Me._ligandLabel)
        Me._ligandPanel.Controls.Add(Me._ligandCategoryLabel)
        Me._ligandPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._ligandPanel.Location = New System.Drawing.Point(399, 16)
        Me._ligandPanel.Name = "_ligandPanel"
        Me._ligandPanel.Size = New System.Drawing.Size(224, 179)
        Me._ligandPanel.TabIndex = 3
        '
        '_ligandMolecularWeightTextBox
        '
        Me._ligandMolecularWeightTextBox.Enabled = False
        Me._ligandMolecularWeightTextBox.Location = New System.Drawing.Point(136, 60)
        Me._ligandMolecularWeightTextBox.Name = "_ligandMolecularWeightTextBox"
        Me._ligandMolecularWeightTextBox.Size = New System.Drawing.Size(80, 20)
        Me._ligandMolecularWeightTextBox.TabIndex = 15
        '
        '_bindingCapacityTextBox
        '
        Me._bindingCapacityTextBox.Location = New System.Drawing.Point(136, 36)
        Me._bindingCapacityTextBox.Name = "_bindingCapacityTextBox"
        Me._bindingCapacityTextBox.Size = New System.Drawing.Size(80, 20)
        Me._bindingCapacityTextBox.TabIndex = 14
        '
        '_ligandMolecularWeightCheckBox
        '
        Me._ligandMolecularWeightCheckBox.AutoSize = True
        Me._ligandMolecularWeightCheckBox.Location = New System.Drawing.Point(11, 64)
        Me._ligandMolecularWeightCheckBox.Name = "_ligandMolecularWeightCheckBox"
        Me._ligandMolecularWeightCheckBox.Size = New System.Drawing.Size(121, 17)
        Me._ligandMolecularWeightCheckBox.TabIndex = 13
        Me._ligandMolecularWeightCheckBox.Text = "&At molecular weight:"
        '
        '_bindingCapacityLabel
        '
        Me._bindingCapacityLabel.Location = New System.Drawing.Point(8, 40)
        Me._bindingCapacityLabel.Name = "_bindingCapacityLabel"
        Me._bindingCapacityLabel.Size = New System.Drawing.Size(96, 16)
        Me._bindingCapacityLabel.TabIndex = 12
        Me._bindingCapacityLabel.Text = "&Binding capacity:"
        '
        '_ligandLabel
        '
        Me._ligandLabel.Location = New System.Drawing.Point(136, 8)
        Me._ligandLabel.Name = "_ligandLabel"
        Me._ligandLabel.Size = New System.Drawing.Size(44, 16)
        Me._ligandLabel.TabIndex = 3
        Me._ligandLabel.Text = "Ligand"
        '
        '_ligandCategoryLabel
        '
        Me._ligandCategoryLabel.Location = New System.Drawing.Point(8, 8)
        Me._ligandCategoryLabel.Name = "_ligandCategoryLabel"
        Me._ligandCategoryLabel.Size = New System.Drawing.Size(54, 16)
        Me._ligandCategoryLabel.TabIndex = 2
        Me._ligandCategoryLabel.Text = "&Category:"
        '
        '_analytePanel
        '
        Me._analytePanel.Controls.Add(Me._analyteMolecularWeightTextBox)
        Me._analytePanel.Controls.Add(Me._massTransferTextBox)
        Me._analytePanel.Controls.Add(Me._concentrationTextBox)
        Me._analytePanel.Controls.Add(Me._noOfBlockedSitesTextBox)
        Me._analytePanel.Controls.Add(Me._noOfblockedSitesCheckBox)
        Me._analytePanel.Controls.Add(Me._analyteMolecularWeightCheckBox)
        Me._analytePanel.Controls.Add(Me._massTransferCheckBox)
        Me._analytePanel.Controls.Add(Me._concentrationLabel)
        Me._analytePanel.Controls.Add(Me._analyteLabel)
        Me._analytePanel.Controls.Add(Me._analyteCategoryLabel)
        Me._analytePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._analytePanel.Location = New System.Drawing.Point(71, 16)
        Me._analytePanel.Name = "_analytePanel"
        Me._analytePanel.Size = New System.Drawing.Size(328, 179)
        Me._analytePanel.TabIndex = 2
        '
        '_analyteMolecularWeightTextBox
        '
        Me._analyteMolecularWeightTextBox.Enabled = False
        Me._analyteMolecularWeightTextBox.Location = New System.Drawing.Point(136, 85)
        Me._analyteMolecularWeightTextBox.Name = "_analyteMolecularWeightTextBox"
        Me._analyteMolecularWeightTextBox.Size = New System.Drawing.Size(80, 20)
        Me._analyteMolecularWeightTextBox.TabIndex = 12
        '
        '_massTransferTextBox
        '
        Me._massTransferTextBox.Enabled = False
        Me._massTransferTextBox.Location = New System.Drawing.Point(136, 61)
        Me._massTransferTextBox.Name = "_massTransferTextBox"
        Me._massTransferTextBox.Size = New System.Drawing.Size(80, 20)
        Me._massTransferTextBox.TabIndex = 11
        '
        '_concentrationTextBox
        '
        Me._concentrationTextBox.Location = New System.Drawing.Point(136, 36)
        Me._concentrationTextBox.Name = "_concentrationTextBox"
        Me._concentrationTextBox.Size = New System.Drawing.Size(80, 20)
        Me._concentrationTextBox.TabIndex = 9
        '
        '_noOfBlockedSitesTextBox
        '
        Me._noOfBlockedSitesTextBox.Enabled = False
        Me._noOfBlockedSitesTextBox.Location = New System.Drawing.Point(136, 109)
        Me._noOfBlockedSitesTextBox.Name = "_noOfBlockedSitesTextBox"
        Me._noOfBlockedSitesTextBox.Size = New System.Drawing.Size(80, 20)
        Me._noOfBlockedSitesTextBox.TabIndex = 7
        '
        '_noOfblockedSitesCheckBox
        '
        Me._noOfblockedSitesCheckBox.Location = New System.Drawing.Point(10, 113)
        Me._noOfblockedSitesCheckBox.Name = "_noOfblockedSitesCheckBox"
        Me._noOfblockedSitesCheckBox.Size = New System.Drawing.Size(126, 16)
        Me._noOfblockedSitesCheckBox.TabIndex = 6
        Me._noOfblockedSitesCheckBox.Text = "No o&f blocked sites:"
        '
        '_analyteMolecularWeightCheckBox
        '
        Me._analyteMolecularWeightCheckBox.Location = New System.Drawing.Point(10, 89)
        Me._analyteMolecularWeightCheckBox.Name = "_analyteMolecularWeightCheckBox"
        Me._analyteMolecularWeightCheckBox.Size = New System.Drawing.Size(116, 16)
        Me._analyteMolecularWeightCheckBox.TabIndex = 5
        Me._analyteMolecularWeightCheckBox.Text = "M&olecular weight:"
        '
        '_massTransferCheckBox
        '
        Me._massTransferCheckBox.Location = New System.Drawing.Point(10, 65)
        Me._massTransferCheckBox.Name = "_massTransferCheckBox"
        Me._massTransferCheckBox.Size = New System.Drawing.Size(92, 16)
        Me._massTransferCheckBox.TabIndex = 4
        Me._massTransferCheckBox.Text = "&Masstransfer:"
        '
        '_concentrationLabel
        '
        Me._concentrationLabel.Location = New System.Drawing.Point(8, 40)
        Me._concentrationLabel.Name = "_concentrationLabel"
        Me._concentrationLabel.Size = New System.Drawing.Size(80, 16)
        Me._concentrationLabel.TabIndex = 2
        Me._concentrationLabel.Text = "C&oncentration:"
        '
        '_analyteLabel
        '
        Me._analyteLabel.Location = New System.Drawing.Point(136, 8)
        Me._analyteLabel.Name = "_analyteLabel"
        Me._analyteLabel.Size = New System.Drawing.Size(44, 16)
        Me._analyteLabel.TabIndex = 1
        Me._analyteLabel.Text = "Analyte"
        '
        '_analyteCategoryLabel
        '
        Me._analyteCategoryLabel.Location = New System.Drawing.Point(8, 8)
        Me._analyteCategoryLabel.Name = "_analyteCategoryLabel"
        Me._analyteCategoryLabel.Size = New System.Drawing.Size(54, 16)
        Me._analyteCategoryLabel.TabIndex = 0
        Me._analyteCategoryLabel.Text = "&Category:"
        '
        '_reactantsPanel
        '
        Me._reactantsPanel.Controls.Add(Me._reactantsListBox)
        Me._reactantsPanel.Controls.Add(Me._newReactantButton)
        Me._reactantsPanel.Controls.Add(Me._deleteReactantButton)
        Me._reactantsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._reactantsPanel.Location = New System.Drawing.Point(3, 16)
        Me._reactantsPanel.Name = "_reactantsPanel"
        Me._reactantsPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me._reactantsPanel.Size = New System.Drawing.Size(68, 179)
        Me._reactantsPanel.TabIndex = 5
        '
        '_reactantsListBox
        '
        Me._reactantsListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reactantsListBox.Location = New System.Drawing.Point(0, 0)
        Me._reactantsListBox.Name = "_reactantsListBox"
        Me._reactantsListBox.Size = New System.Drawing.Size(68, 121)
        Me._reactantsListBox.TabIndex = 4
        '
        '_newReactantButton
        '
        Me._newReactantButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._newReactantButton.Location = New System.Drawing.Point(0, 126)
        Me._newReactantButton.Name = "_newReactantButton"
        Me._newReactantButton.Size = New System.Drawing.Size(68, 25)
        Me._newReactantButton.TabIndex = 3
        Me._newReactantButton.Text = "&New..."
        '
        '_deleteReactantButton
        '
        Me._deleteReactantButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._deleteReactantButton.Location = New System.Drawing.Point(0, 151)
        Me._deleteReactantButton.Name = "_deleteReactantButton"
        Me._deleteReactantButton.Size = New System.Drawing.Size(68, 25)
        Me._deleteReactantButton.TabIndex = 2
        Me._deleteReactantButton.Text = "&Delete"
        '
        '_bulkAndDriftGroupBox
        '
        Me._bulkAndDriftGroupBox.Controls.Add(Me._associationLabel)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._dissociationLabel)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._responseLabel)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._driftTextBox)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._response2TextBox)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._response1TextBox)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._driftCheckBox)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._refractiveIndex2CheckBox)
        Me._bulkAndDriftGroupBox.Controls.Add(Me._refractiveIndex1CheckBox)
        Me._bulkAndDriftGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bulkAndDriftGroupBox.Location = New System.Drawing.Point(0, 198)
        Me._bulkAndDriftGroupBox.Name = "_bulkAndDriftGroupBox"
        Me._bulkAndDriftGroupBox.Size = New System.Drawing.Size(854, 152)
        Me._bulkAndDriftGroupBox.TabIndex = 1
        Me._bulkAndDriftGroupBox.TabStop = False
        Me._bulkAndDriftGroupBox.Text = "Bulk And Drift"
        '
        '_associationLabel
        '
        Me._associationLabel.AutoSize = True
        Me._associationLabel.Location = New System.Drawing.Point(272, 43)
        Me._associationLabel.Name = "_associationLabel"
        Me._associationLabel.Size = New System.Drawing.Size(66, 13)
        Me._associationLabel.TabIndex = 12
        Me._associationLabel.Text = "(association)"
        '
        '_dissociationLabel
        '
        Me._dissociationLabel.AutoSize = True
        Me._dissociationLabel.Location = New System.Drawing.Point(272, 75)
        Me._dissociationLabel.Name = "_dissociationLabel"
        Me._dissociationLabel.Size = New System.Drawing.Size(68, 13)
        Me._dissociationLabel.TabIndex = 11
        Me._dissociationLabel.Text = "(dissociation)"
        '
        '_responseLabel
        '
        Me._responseLabel.Location = New System.Drawing.Point(168, 16)
        Me._responseLabel.Name = "_responseLabel"
        Me._responseLabel.Size = New System.Drawing.Size(82, 16)
        Me._responseLabel.TabIndex = 10
        Me._responseLabel.Text = "Response (RU)"
        '
        '_driftTextBox
        '
        Me._driftTextBox.Enabled = False
        Me._driftTextBox.Location = New System.Drawing.Point(168, 120)
        Me._driftTextBox.Name = "_driftTextBox"
        Me._driftTextBox.Size = New System.Drawing.Size(270, 20)
        Me._driftTextBox.TabIndex = 9
        '
        '_response2TextBox
        '
        Me._response2TextBox.Enabled = False
        Me._response2TextBox.Location = New System.Drawing.Point(168, 72)
        Me._response2TextBox.Name = "_response2TextBox"
        Me._response2TextBox.Size = New System.Drawing.Size(80, 20)
        Me._response2TextBox.TabIndex = 6
        '
        '_response1TextBox
        '
        Me._response1TextBox.Enabled = False
        Me._response1TextBox.Location = New System.Drawing.Point(168, 40)
        Me._response1TextBox.Name = "_response1TextBox"
        Me._response1TextBox.Size = New System.Drawing.Size(80, 20)
        Me._response1TextBox.TabIndex = 3
        '
        '_driftCheckBox
        '
        Me._driftCheckBox.Location = New System.Drawing.Point(16, 120)
        Me._driftCheckBox.Name = "_driftCheckBox"
        Me._driftCheckBox.Size = New System.Drawing.Size(88, 20)
        Me._driftCheckBox.TabIndex = 2
        Me._driftCheckBox.Text = "Drift (in RU):"
        '
        '_refractiveIndex2CheckBox
        '
        Me._refractiveIndex2CheckBox.Location = New System.Drawing.Point(16, 72)
        Me._refractiveIndex2CheckBox.Name = "_refractiveIndex2CheckBox"
        Me._refractiveIndex2CheckBox.Size = New System.Drawing.Size(124, 20)
        Me._refractiveIndex2CheckBox.TabIndex = 1
        Me._refractiveIndex2CheckBox.Text = "Refractive index (2):"
        '
        '_refractiveIndex1CheckBox
        '
        Me._refractiveIndex1CheckBox.Location = New System.Drawing.Point(16, 40)
        Me._refractiveIndex1CheckBox.Name = "_refractiveIndex1CheckBox"
        Me._refractiveIndex1CheckBox.Size = New System.Drawing.Size(128, 20)
        Me._refractiveIndex1CheckBox.TabIndex = 0
        Me._refractiveIndex1CheckBox.Text = "Refractive index (1):"
        '
        '_parametersTabPage
        '
        Me._parametersTabPage.Controls.Add(Me._parametersAndReportPanel)
        Me._parametersTabPage.Location = New System.Drawing.Point(4, 22)
        Me._parametersTabPage.Name = "_parametersTabPage"
        Me._parametersTabPage.Size = New System.Drawing.Size(854, 350)
        Me._parametersTabPage.TabIndex = 1
        Me._parametersTabPage.Text = "Parameters"
        '
        '_parametersAndReportPanel
        '
        Me._parametersAndReportPanel.Controls.Add(Me._parametersGroupBox)
        Me._parametersAndReportPanel.Controls.Add(Me._reportGroupBox)
        Me._parametersAndReportPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parametersAndReportPanel.Location = New System.Drawing.Point(0, 0)
        Me._parametersAndReportPanel.Name = "_parametersAndReportPanel"
        Me._parametersAndReportPanel.Size = New System.Drawing.Size(854, 350)
        Me._parametersAndReportPanel.TabIndex = 15
        '
        '_parametersGroupBox
        '
        Me._parametersGroupBox.Controls.Add(Me._parameterGrid)
        Me._parametersGroupBox.Controls.Add(Me._parameterButtonPanel)
        Me._parametersGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parametersGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._parametersGroupBox.Name = "_parametersGroupBox"
        Me._parametersGroupBox.Size = New System.Drawing.Size(854, 222)
        Me._parametersGroupBox.TabIndex = 16
        Me._parametersGroupBox.TabStop = False
        Me._parametersGroupBox.Text = "Parameters"
        '
        '_parameterGrid
        '
        GridBaseStyle1.Name = "Row Header"
        GridBaseStyle1.StyleInfo.BaseStyle = "Header"
        GridBaseStyle1.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle1.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle2.Name = "Column Header"
        GridBaseStyle2.StyleInfo.BaseStyle = "Header"
        GridBaseStyle2.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        GridBaseStyle3.Name = "Standard"
        GridBaseStyle3.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle3.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle4.Name = "Header"
        GridBaseStyle4.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle4.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle4.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle4.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle4.StyleInfo.CellType = "Header"
        GridBaseStyle4.StyleInfo.Font.Bold = True
        GridBaseStyle4.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle4.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._parameterGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle1, GridBaseStyle2, GridBaseStyle3, GridBaseStyle4})
        Me._parameterGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._parameterGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parameterGrid.Location = New System.Drawing.Point(3, 16)
        Me._parameterGrid.Name = "_parameterGrid"
        Me._parameterGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._parameterGrid.Size = New System.Drawing.Size(848, 172)
        Me._parameterGrid.SmartSizeBox = False
        Me._parameterGrid.TabIndex = 1
        Me._parameterGrid.Text = "GridControl1"
        '
        '_parameterButtonPanel
        '
        Me._parameterButtonPanel.Controls.Add(Me._deleteParameterButton)
        Me._parameterButtonPanel.Controls.Add(Me._editParameterButton)
        Me._parameterButtonPanel.Controls.Add(Me._addParameterButton)
        Me._parameterButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._parameterButtonPanel.Location = New System.Drawing.Point(3, 188)
        Me._parameterButtonPanel.Name = "_parameterButtonPanel"
        Me._parameterButtonPanel.Size = New System.Drawing.Size(848, 31)
        Me._parameterButtonPanel.TabIndex = 0
        '
        '_deleteParameterButton
        '
        Me._deleteParameterButton.Location = New System.Drawing.Point(170, 3)
        Me._deleteParameterButton.Name = "_deleteParameterButton"
        Me._deleteParameterButton.Size = New System.Drawing.Size(80, 25)
        Me._deleteParameterButton.TabIndex = 2
        Me._deleteParameterButton.Text = "Delete"
        '
        '_editParameterButton
        '
        Me._editParameterButton.Location = New System.Drawing.Point(85, 3)
        Me._editParameterButton.Name = "_editParameterButton"
        Me._editParameterButton.Size = New System.Drawing.Size(80, 25)
        Me._editParameterButton.TabIndex = 1
        Me._editParameterButton.Text = "Edit"
        '
        '_addParameterButton
        '
        Me._addParameterButton.Location = New System.Drawing.Point(0, 3)
        Me._addParameterButton.Name = "_addParameterButton"
        Me._addParameterButton.Size = New System.Drawing.Size(80, 25)
        Me._addParameterButton.TabIndex = 0
        Me._addParameterButton.Text = "Add"
        '
        '_reportGroupBox
        '
        Me._reportGroupBox.Controls.Add(Me._reportGrid)
        Me._reportGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._reportGroupBox.Location = New System.Drawing.Point(0, 222)
        Me._reportGroupBox.Name = "_reportGroupBox"
        Me._reportGroupBox.Size = New System.Drawing.Size(854, 128)
        Me._reportGroupBox.TabIndex = 15
        Me._reportGroupBox.TabStop = False
        Me._reportGroupBox.Text = "Report"
        '
        '_reportGrid
        '
        GridBaseStyle5.Name = "Row Header"
        GridBaseStyle5.StyleInfo.BaseStyle = "Header"
        GridBaseStyle5.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
        GridBaseStyle5.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Horizontal, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle6.Name = "Column Header"
        GridBaseStyle6.StyleInfo.BaseStyle = "Header"
        GridBaseStyle6.StyleInfo.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
        GridBaseStyle7.Name = "Standard"
        GridBaseStyle7.StyleInfo.Font.Facename = "Tahoma"
        GridBaseStyle7.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.SystemColors.Window)
        GridBaseStyle8.Name = "Header"
        GridBaseStyle8.StyleInfo.Borders.Bottom = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle8.StyleInfo.Borders.Left = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle8.StyleInfo.Borders.Right = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle8.StyleInfo.Borders.Top = New Syncfusion.Windows.Forms.Grid.GridBorder(Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid)
        GridBaseStyle8.StyleInfo.CellType = "Header"
        GridBaseStyle8.StyleInfo.Font.Bold = True
        GridBaseStyle8.StyleInfo.Interior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.Vertical, System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(184, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(216, Byte), Integer)))
        GridBaseStyle8.StyleInfo.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        Me._reportGrid.BaseStylesMap.AddRange(New Syncfusion.Windows.Forms.Grid.GridBaseStyle() {GridBaseStyle5, GridBaseStyle6, GridBaseStyle7, GridBaseStyle8})
        Me._reportGrid.ColWidthEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridColWidth() {New Syncfusion.Windows.Forms.Grid.GridColWidth(0, 35)})
        Me._reportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reportGrid.Location = New System.Drawing.Point(3, 16)
        Me._reportGrid.Name = "_reportGrid"
        Me._reportGrid.RowHeightEntries.AddRange(New Syncfusion.Windows.Forms.Grid.GridRowHeight() {New Syncfusion.Windows.Forms.Grid.GridRowHeight(0, 21)})
        Me._reportGrid.Size = New System.Drawing.Size(848, 109)
        Me._reportGrid.SmartSizeBox = False
        Me._reportGrid.TabIndex = 2
        Me._reportGrid.Text = "GridControl2"
        '
        'ModelEditingDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(866, 759)
        Me.Controls.Add(Me._tabControl)
        Me.Controls.Add(Me._reactionGroupBox)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._formulaGroupBox)
        Me.Controls.Add(Me._topPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModelEditingDialog"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.ShowInTaskbar = False
        Me.Text = "GeneralModelDialog"
        Me._formulaGroupBox.ResumeLayout(False)
        Me._formulaGroupBox.PerformLayout()
        Me._topPanel.ResumeLayout(False)
        Me._topPanel.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        Me._reactionGroupBox.ResumeLayout(False)
        Me._reactionHeaderPanel.ResumeLayout(False)
        Me._reactionHeaderPanel.PerformLayout()
        Me._tabControl.ResumeLayout(False)
        Me._interactionTabPage.ResumeLayout(False)
        Me._reactantsGroupBox.ResumeLayout(False)
        Me._complexPanel.ResumeLayout(False)
        Me._complexPanel.PerformLayout()
        Me._ligandPanel.ResumeLayout(False)
        Me._ligandPanel.PerformLayout()
        Me._analytePanel.ResumeLayout(False)
        Me._analytePanel.PerformLayout()
        Me._reactantsPanel.ResumeLayout(False)
        Me._bulkAndDriftGroupBox.ResumeLayout(False)
        Me._bulkAndDriftGroupBox.PerformLayout()
        Me._parametersTabPage.ResumeLayout(False)
        Me._parametersAndReportPanel.ResumeLayout(False)
        Me._parametersGroupBox.ResumeLayout(False)
        CType(Me._parameterGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._parameterButtonPanel.ResumeLayout(False)
        Me._reportGroupBox.ResumeLayout(False)
        CType(Me._reportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _formulaGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _descriptionLabel As System.Windows.Forms.Label
    Friend WithEvents _modelNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _nameLabel As System.Windows.Forms.Label
    Friend WithEvents _formulaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _independentVariableLabel As System.Windows.Forms.Label
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _reactionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _reactionHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents _interactionTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _parametersTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _bulkAndDriftGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _analytePanel As System.Windows.Forms.Panel
    Friend WithEvents _analyteCategoryLabel As System.Windows.Forms.Label
    Friend WithEvents _analyteLabel As System.Windows.Forms.Label
    Friend WithEvents _concentrationLabel As System.Windows.Forms.Label
    Friend WithEvents _massTransferCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _ligandPanel As System.Windows.Forms.Panel
    Friend WithEvents _massTransferTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _concentrationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _noOfBlockedSitesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _ligandLabel As System.Windows.Forms.Label
    Friend WithEvents _ligandCategoryLabel As System.Windows.Forms.Label
    Friend WithEvents _complexPanel As System.Windows.Forms.Panel
    Friend WithEvents _analyteMolecularWeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _analyteMolecularWeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _ligandMolecularWeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _ligandMolecularWeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _complexMolecularWeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _complexMolecularWeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _complexLabel As System.Windows.Forms.Label
    Friend WithEvents _complexCategoryLabel As System.Windows.Forms.Label
    Friend WithEvents _generatesResponseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _kBackwardLabel As System.Windows.Forms.Label
    Friend WithEvents _kForwardLabel As System.Windows.Forms.Label
    Friend WithEvents _react3Label As System.Windows.Forms.Label
    Friend WithEvents _react2Label As System.Windows.Forms.Label
    Friend WithEvents _react1Label As System.Windows.Forms.Label
    Friend WithEvents _reactantsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _responseLabel As System.Windows.Forms.Label
    Friend WithEvents _driftTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _response2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents _response1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents _driftCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _refractiveIndex2CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _refractiveIndex1CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _bindingCapacityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _bindingCapacityLabel As System.Windows.Forms.Label
    Friend WithEvents _parametersAndReportPanel As System.Windows.Forms.Panel
    Friend WithEvents _reportGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _reportGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _parametersGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _parameterGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _parameterButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _deleteParameterButton As System.Windows.Forms.Button
    Friend WithEvents _editParameterButton As System.Windows.Forms.Button
    Friend WithEvents _addParameterButton As System.Windows.Forms.Button
    Friend WithEvents _interactionControl0 As Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
    Friend WithEvents _interactionControl1 As Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
    Friend WithEvents _interactionControl2 As Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
    Friend WithEvents _interactionControl3 As Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
    Friend WithEvents _interactionControl4 As Solrato.X100.Evaluation.KineticsAffinity.InteractionControl
    Friend WithEvents _noOfblockedSitesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _reactantsPanel As System.Windows.Forms.Panel
    Friend WithEvents _deleteReactantButton As System.Windows.Forms.Button
    Friend WithEvents _newReactantButton As System.Windows.Forms.Button
    Friend WithEvents _reactantsListBox As System.Windows.Forms.ListBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _rateEqsButton As System.Windows.Forms.Button
End Class
