Partial Friend Class FilePropertiesDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Window Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private WithEvents _evaluationTabPage As System.Windows.Forms.TabPage
    Private WithEvents _evaluationFilePropertiesRTFTextBox As System.Windows.Forms.RichTextBox
    Private WithEvents _buttonPanel As System.Windows.Forms.Panel
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _tabControl As System.Windows.Forms.TabControl
    Private WithEvents _notebookTextBox As System.Windows.Forms.TextBox
    Private WithEvents _notebookLabel As System.Windows.Forms.Label
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        _buttonPanel = New Panel
        _okButton = New Button
        _cancelButton = New Button
        _helpButton = New Button
        _tabControl = New TabControl
        _evaluationTabPage = New TabPage
        _notebookTextBox = New TextBox
        _notebookLabel = New Label
        _evaluationFilePropertiesRTFTextBox = New RichTextBox
        _buttonPanel.SuspendLayout()
        _tabControl.SuspendLayout()
        _evaluationTabPage.SuspendLayout()
        SuspendLayout()
        _buttonPanel.Controls.Add(_okButton)
        _buttonPanel.Controls.Add(_cancelButton)
        _buttonPanel.Controls.Add(_helpButton)
        _buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        _buttonPanel.Location = New System.Drawing.Point(3, 485)
        _buttonPanel.Name = "_buttonPanel"
        _buttonPanel.Size = New System.Drawing.Size(586, 29)
        _buttonPanel.TabIndex = 1
        '
        '_okButton
        '
        _okButton.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        _okButton.Location = New System.Drawing.Point(421, 5)
        _okButton.Name = "_okButton"
        _okButton.Size = New System.Drawing.Size(80, 24)
        _okButton.TabIndex = 1
        _okButton.Text = "OK"
        '
        '_cancelButton
        '
        _cancelButton.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        _cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        _cancelButton.Location = New System.Drawing.Point(506, 5)
        _cancelButton.Name = "_cancelButton"
        _cancelButton.Size = New System.Drawing.Size(80, 24)
        _cancelButton.TabIndex = 2
        _cancelButton.Text = "Cancel"
        '
        '_helpButton
        '
        _helpButton.Location = New System.Drawing.Point(0, 5)
        _helpButton.Name = "_helpButton"
        _helpButton.Size = New System.Drawing.Size(80, 24)
        _helpButton.TabIndex = 0
        _helpButton.Text = "&Help"
        '
        '_tabControl
        '
        _tabControl.Controls.Add(_evaluationTabPage)
        _tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        _tabControl.Location = New System.Drawing.Point(3, 3)
        _tabControl.Name = "_tabControl"
        _tabControl.SelectedIndex = 0
        _tabControl.Size = New System.Drawing.Size(586, 482)
        _tabControl.TabIndex = 0
        '
        '_evaluationTabPage
        '
        _evaluationTabPage.Controls.Add(_notebookTextBox)
        _evaluationTabPage.Controls.Add(_notebookLabel)
        _evaluationTabPage.Controls.Add(_evaluationFilePropertiesRTFTextBox)
        _evaluationTabPage.Location = New System.Drawing.Point(4, 22)
        _evaluationTabPage.Name = "_evaluationTabPage"
        _evaluationTabPage.Size = New System.Drawing.Size(578, 456)
        _evaluationTabPage.TabIndex = 0
        _evaluationTabPage.Text = "Evaluation"
        '
        '_notebookTextBox
        '
        _notebookTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        _notebookTextBox.Location = New System.Drawing.Point(0, 288)
        _notebookTextBox.Multiline = True
        _notebookTextBox.Name = "_notebookTextBox"
        _notebookTextBox.Size = New System.Drawing.Size(578, 168)
        _notebookTextBox.TabIndex = 2
        _notebookTextBox.Text = ""
        '
        '_notebookLabel
        '
        _notebookLabel.Dock = System.Windows.Forms.DockStyle.Top
        _notebookLabel.Location = New System.Drawing.Point(0, 272)
        _notebookLabel.Name = "_notebookLabel"
        _notebookLabel.Size = New System.Drawing.Size(578, 16)
        _notebookLabel.TabIndex = 1
        _notebookLabel.Text = "&Notebook:"
        '
        '_evaluationFilePropertiesRTFTextBox
        '
        _evaluationFilePropertiesRTFTextBox.Dock = System.Windows.Forms.DockStyle.Top
        _evaluationFilePropertiesRTFTextBox.Location = New System.Drawing.Point(0, 0)
        _evaluationFilePropertiesRTFTextBox.Name = "_evaluationFilePropertiesRTFTextBox"
        _evaluationFilePropertiesRTFTextBox.ReadOnly = True
        _evaluationFilePropertiesRTFTextBox.Size = New System.Drawing.Size(578, 272)
        _evaluationFilePropertiesRTFTextBox.TabIndex = 0
        _evaluationFilePropertiesRTFTextBox.Text = "_evaluationFilePropertiesRTFTextBox"
        '
        'FilePropertiesDialog
        '
        AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        CancelButton = _cancelButton
        ClientSize = New System.Drawing.Size(592, 517)
        Controls.Add(_tabControl)
        Controls.Add(_buttonPanel)
        DockPadding.All = 3
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New System.Drawing.Size(320, 240)
        Name = "FilePropertiesDialog"
        ShowInTaskbar = False
        Text = "FilePropertiesDialog"
        _buttonPanel.ResumeLayout(False)
        _tabControl.ResumeLayout(False)
        _evaluationTabPage.ResumeLayout(False)
        ResumeLayout(False)

    End Sub

#End Region

End Class
