Partial Friend Class FilePropertiesDialog
	Inherits Solrato.Windows.Forms.CloseableBaseForm

	#Region "Dispose"
	' Overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean) 
		If disposing Then 
			If Not components Is Nothing Then 
				components.Dispose()
			End If 
		End If 
		MyBase.Dispose(disposing)
	End Sub
	#End Region ' "Dispose"

	#Region "Windows Form Designer generated code"
	Private WithEvents _evaluationTabPage As System.Windows.Forms.TabPage
	Private WithEvents _evaluationFilePropertiesRTFTextBox As System.Windows.Forms.RichTextBox
	'Required by the Windows Form Designer 
	Private components As System.ComponentModel.IContainer 
	
	Private WithEvents _buttonPanel As System.Windows.Forms.Panel
	Private WithEvents _tabControl As System.Windows.Forms.TabControl
	Private WithEvents _notebookTextBox As System.Windows.Forms.TextBox
	Private WithEvents _notebookLabel As System.Windows.Forms.Label
	Private WithEvents _cancelButton As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer 
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor. 
	<DebuggerStepThrough()> _
	Private Sub InitializeComponent() 
		Me._buttonPanel = New System.Windows.Forms.Panel
		Me._okButton = New System.Windows.Forms.Button
		Me._cancelButton = New System.Windows.Forms.Button
		Me._tabControl = New System.Windows.Forms.TabControl
		Me._evaluationTabPage = New System.Windows.Forms.TabPage
		Me._notebookTextBox = New System.Windows.Forms.TextBox
		Me._notebookLabel = New System.Windows.Forms.Label
		Me._evaluationFilePropertiesRTFTextBox = New System.Windows.Forms.RichTextBox
		Me._helpButton = New System.Windows.Forms.Button
		Me._buttonPanel.SuspendLayout()
		Me._tabControl.SuspendLayout()
		Me._evaluationTabPage.SuspendLayout()
		Me.SuspendLayout()
		'
		'_buttonPanel
		'
		Me._buttonPanel.Controls.Add(Me._helpButton)
		Me._buttonPanel.Controls.Add(Me._okButton)
		Me._buttonPanel.Controls.Add(Me._cancelButton)
		Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me._buttonPanel.Location = New System.Drawing.Point(3, 485)
		Me._buttonPanel.Name = "_buttonPanel"
		Me._buttonPanel.Size = New System.Drawing.Size(586, 29)
		Me._buttonPanel.TabIndex = 1
		'
		'_okButton
		'
		Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._okButton.Location = New System.Drawing.Point(421, 5)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(80, 24)
		Me._okButton.TabIndex = 1
		Me._okButton.Text = "OK"
		'
		'_cancelButton
		'
		Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(506, 5)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(80, 24)
		Me._cancelButton.TabIndex = 2
		Me._cancelButton.Text = "Cancel"
		'
		'_tabControl
		'
		Me._tabControl.Controls.Add(Me._evaluationTabPage)
		Me._tabControl.Dock = System.Windows.Forms.DockStyle.Fill
		Me._tabControl.Location = New System.Drawing.Point(3, 3)
		Me._tabControl.Name = "_tabControl"
		Me._tabControl.SelectedIndex = 0
		Me._tabControl.Size = New System.Drawing.Size(586, 482)
		Me._tabControl.TabIndex = 0
		'
		'_evaluationTabPage
		'
		Me._evaluationTabPage.Controls.Add(Me._notebookTextBox)
		Me._evaluationTabPage.Controls.Add(Me._notebookLabel)
		Me._evaluationTabPage.Controls.Add(Me._evaluationFilePropertiesRTFTextBox)
		Me._evaluationTabPage.Location = New System.Drawing.Point(4, 22)
		Me._evaluationTabPage.Name = "_evaluationTabPage"
		Me._evaluationTabPage.Size = New System.Drawing.Size(578, 456)
		Me._evaluationTabPage.TabIndex = 0
		Me._evaluationTabPage.Text = "Evaluation"
		'
		'_notebookTextBox
		'
		Me._notebookTextBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me._notebookTextBox.Location = New System.Drawing.Point(0, 288)
		Me._notebookTextBox.Multiline = True
		Me._notebookTextBox.Name = "_notebookTextBox"
		Me._notebookTextBox.Size = New System.Drawing.Size(578, 168)
		Me._notebookTextBox.TabIndex = 2
		'
		'_notebookLabel
		'
		Me._notebookLabel.Dock = System.Windows.Forms.DockStyle.Top
		Me._notebookLabel.Location = New System.Drawing.Point(0, 272)
		Me._notebookLabel.Name = "_notebookLabel"
		Me._notebookLabel.Size = New System.Drawing.Size(578, 16)
		Me._notebookLabel.TabIndex = 1
		Me._notebookLabel.Text = "&Notebook:"
		'
		'_evaluationFilePropertiesRTFTextBox
		'
		Me._evaluationFilePropertiesRTFTextBox.Dock = System.Windows.Forms.DockStyle.Top
		Me._evaluationFilePropertiesRTFTextBox.Location = New System.Drawing.Point(0, 0)
		Me._evaluationFilePropertiesRTFTextBox.Name = "_evaluationFilePropertiesRTFTextBox"
		Me._evaluationFilePropertiesRTFTextBox.ReadOnly = True
		Me._evaluationFilePropertiesRTFTextBox.Size = New System.Drawing.Size(578, 272)
		Me._evaluationFilePropertiesRTFTextBox.TabIndex = 0
		Me._evaluationFilePropertiesRTFTextBox.Text = "_evaluationFilePropertiesRTFTextBox"
		'
		'_helpButton
		'
		Me._helpButton.Location = New System.Drawing.Point(0, 6)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.Size = New System.Drawing.Size(75, 23)
		Me._helpButton.TabIndex = 6
		Me._helpButton.Text = "&Help"
		'
		'FilePropertiesDialog
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(592, 517)
		Me.Controls.Add(Me._tabControl)
		Me.Controls.Add(Me._buttonPanel)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(320, 240)
		Me.Name = "FilePropertiesDialog"
		Me.Padding = New System.Windows.Forms.Padding(3)
		Me.ShowInTaskbar = False
		Me.Text = "FilePropertiesDialog"
		Me._buttonPanel.ResumeLayout(False)
		Me._tabControl.ResumeLayout(False)
		Me._evaluationTabPage.ResumeLayout(False)
		Me._evaluationTabPage.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents _helpButton As System.Windows.Forms.Button
	Friend WithEvents _okButton As System.Windows.Forms.Button
	#End Region ' "Windows Form Designer generated code"

End Class
