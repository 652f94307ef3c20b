Namespace Designer

    Partial Friend Class ReportSectionDefinitionDialog
        Inherits CloseableBaseForm

        ''' <summary>
        ''' Clean up any resources being used
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        '-------------------------------------------------------------------
        ' control event wiring
        '-------------------------------------------------------------------
        Private WithEvents _reportSectionNameLabel As System.Windows.Forms.Label
        Private WithEvents _reportSectionNameTextBox As System.Windows.Forms.TextBox
        Private WithEvents _variablesGroupBox As System.Windows.Forms.GroupBox
        Private WithEvents _columnVariablesGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents _okButton As System.Windows.Forms.Button
        Friend WithEvents _cancelButton As System.Windows.Forms.Button
        Friend WithEvents _addVariableButton As System.Windows.Forms.Button
        Private WithEvents _deleteVariableButton As System.Windows.Forms.Button
        Private WithEvents _variablesListBox As System.Windows.Forms.ListBox
        Private WithEvents _columnVariablesListBox As System.Windows.Forms.ListBox
        Friend WithEvents _addColumnVariablesButton As System.Windows.Forms.Button
        Friend WithEvents _deleteColumnVariablesButton As System.Windows.Forms.Button
        Private WithEvents _fileNameTextBox As System.Windows.Forms.TextBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents _copyVariablesButton As System.Windows.Forms.Button
        Friend WithEvents _copyColumnVariablesButton As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me._reportSectionNameLabel = New System.Windows.Forms.Label
            Me._reportSectionNameTextBox = New System.Windows.Forms.TextBox
            Me._variablesGroupBox = New System.Windows.Forms.GroupBox
            Me._variablesListBox = New System.Windows.Forms.ListBox
            Me._deleteVariableButton = New System.Windows.Forms.Button
            Me._addVariableButton = New System.Windows.Forms.Button
            Me._copyVariablesButton = New System.Windows.Forms.Button
            Me._columnVariablesGroupBox = New System.Windows.Forms.GroupBox
            Me._copyColumnVariablesButton = New System.Windows.Forms.Button
            Me._columnVariablesListBox = New System.Windows.Forms.ListBox
            Me._deleteColumnVariablesButton = New System.Windows.Forms.Button
            Me._addColumnVariablesButton = New System.Windows.Forms.Button
            Me._okButton = New System.Windows.Forms.Button
            Me._cancelButton = New System.Windows.Forms.Button
            Me._fileNameTextBox = New System.Windows.Forms.TextBox
            Me.Label1 = New System.Windows.Forms.Label
            Me._variablesGroupBox.SuspendLayout()
            Me._columnVariablesGroupBox.SuspendLayout()
            Me.SuspendLayout()
            '
            '_reportSectionNameLabel
            '
            Me._reportSectionNameLabel.Location = New System.Drawing.Point(8, 8)
            Me._reportSectionNameLabel.Name = "_reportSectionNameLabel"
            Me._reportSectionNameLabel.Size = New System.Drawing.Size(112, 16)
            Me._reportSectionNameLabel.TabIndex = 0
            Me._reportSectionNameLabel.Text = "&Report section name:"
            '
            '_reportSectionNameTextBox
            '
            Me._reportSectionNameTextBox.Location = New System.Drawing.Point(168, 8)
            Me._reportSectionNameTextBox.Name = "_reportSectionNameTextBox"
            Me._reportSectionNameTextBox.Size = New System.Drawing.Size(288, 20)
            Me._reportSectionNameTextBox.TabIndex = 1
            Me._reportSectionNameTextBox.Text = ""
            '
            '_variablesGroupBox
            '
            Me._variablesGroupBox.Controls.Add(Me._variablesListBox)
            Me._variablesGroupBox.Controls.Add(Me._deleteVariableButton)
            Me._variablesGroupBox.Controls.Add(Me._addVariableButton)
            Me._variablesGroupBox.Controls.Add(Me._copyVariablesButton)
            Me._variablesGroupBox.Location = New System.Drawing.Point(8, 80)
            Me._variablesGroupBox.Name = "_variablesGroupBox"
            Me._variablesGroupBox.Size = New System.Drawing.Size(272, 304)
            Me._variablesGroupBox.TabIndex = 4
            Me._variablesGroupBox.TabStop = False
            Me._variablesGroupBox.Text = "&Variables"
            '
            '_variablesListBox
            '
            Me._variablesListBox.Location = New System.Drawing.Point(8, 24)
            Me._variablesListBox.Name = "_variablesListBox"
            Me._variablesListBox.Size = New System.Drawing.Size(256, 238)
            Me._variablesListBox.TabIndex = 0
            '
            '_deleteVariableButton
            '
            Me._deleteVariableButton.Location = New System.Drawing.Point(88, 272)
            Me._deleteVariableButton.Name = "_deleteVariableButton"
            Me._deleteVariableButton.TabIndex = 2
            Me._deleteVariableButton.Text = "D&elete..."
            '
            '_addVariableButton
            '
            Me._addVariableButton.Location = New System.Drawing.Point(8, 272)
            Me._addVariableButton.Name = "_addVariableButton"
            Me._addVariableButton.TabIndex = 1
            Me._addVariableButton.Text = "&Add..."
            '
            '_copyVariablesButton
            '
            Me._copyVariablesButton.Location = New System.Drawing.Point(168, 272)
            Me._copyVariablesButton.Name = "_copyVariablesButton"
            Me._copyVariablesButton.TabIndex = 3
            Me._copyVariablesButton.Text = "Copy from..."
            '
            '_columnVariablesGroupBox
            '
            Me._columnVariablesGroupBox.Controls.Add(Me._copyColumnVariablesButton)
            Me._columnVariablesGroupBox.Controls.Add(Me._columnVariablesListBox)
            Me._columnVariablesGroupBox.Controls.Add(Me._deleteColumnVariablesButton)
            Me._columnVariablesGroupBox.Controls.Add(Me._addColumnVariablesButton)
            Me._columnVariablesGroupBox.Location = New System.Drawing.Point(296, 80)
            Me._columnVariablesGroupBox.Name = "_columnVariablesGroupBox"
            Me._columnVariablesGroupBox.Size = New System.Drawing.Size(272, 304)
            Me._columnVariablesGroupBox.TabIndex = 5
            Me._columnVariablesGroupBox.TabStop = False
            Me._columnVariablesGroupBox.Text = "&Column variables"
            '
            '_copyColumnVariablesButton
            '
            Me._copyColumnVariablesButton.Location = New System.Drawing.Point(168, 272)
            Me._copyColumnVariablesButton.Name = "_copyColumnVariablesButton"
            Me._copyColumnVariablesButton.TabIndex = 4
            Me._copyColumnVariablesButton.Text = "Copy from..."
            '
            '_columnVariablesListBox
            '
            Me._columnVariablesListBox.Location = New System.Drawing.Point(12, 24)
            Me._columnVariablesListBox.Name = "_columnVariablesListBox"
            Me._columnVariablesListBox.Size = New System.Drawing.Size(252, 238)
            Me._columnVariablesListBox.TabIndex = 0
            '
            '_deleteColumnVariablesButton
            '
            Me._deleteColumnVariablesButton.Location = New System.Drawing.Point(88, 272)
            Me._deleteColumnVariablesButton.Name = "_deleteColumnVariablesButton"
            Me._deleteColumnVariablesButton.TabIndex = 2
            Me._deleteColumnVariablesButton.Text = "D&elete..."
            '
            '_addColumnVariablesButton
            '
            Me._addColumnVariablesButton.Location = New System.Drawing.Point(8, 272)
            Me._addColumnVariablesButton.Name = "_addColumnVariablesButton"
            Me._addColumnVariablesButton.TabIndex = 1
            Me._addColumnVariablesButton.Text = "A&dd..."
            '
            '_okButton
            '
            Me._okButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
            Me._okButton.Location = New System.Drawing.Point(418, 395)
            Me._okButton.Name = "_okButton"
            Me._okButton.TabIndex = 6
            Me._okButton.Text = "OK"
            '
            '_cancelButton
            '
            Me._cancelButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
            Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me._cancelButton.Location = New System.Drawing.Point(498, 395)
            Me._cancelButton.Name = "_cancelButton"
            Me._cancelButton.TabIndex = 7
            Me._cancelButton.Text = "Cancel"
            '
            '_fileNameTextBox
            '
            Me._fileNameTextBox.Location = New System.Drawing.Point(168, 40)
            Me._fileNameTextBox.Name = "_fileNameTextBox"
            Me._fileNameTextBox.Size = New System.Drawing.Size(288, 20)
            Me._fileNameTextBox.TabIndex = 3
            Me._fileNameTextBox.Text = ""
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 40)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(100, 16)
            Me.Label1.TabIndex = 2
            Me.Label1.Text = "&File name (*.brp):"
            '
            'ReportSectionDefinitionDialog
            '
            Me.AcceptButton = Me._okButton
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.CancelButton = Me._cancelButton
            Me.ClientSize = New System.Drawing.Size(578, 424)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me._fileNameTextBox)
            Me.Controls.Add(Me._reportSectionNameTextBox)
            Me.Controls.Add(Me._cancelButton)
            Me.Controls.Add(Me._okButton)
            Me.Controls.Add(Me._columnVariablesGroupBox)
            Me.Controls.Add(Me._variablesGroupBox)
            Me.Controls.Add(Me._reportSectionNameLabel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ReportSectionDefinitionDialog"
            Me.ShowInTaskbar = False
            Me.Text = "Report Section Properties"
            Me._variablesGroupBox.ResumeLayout(False)
            Me._columnVariablesGroupBox.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
