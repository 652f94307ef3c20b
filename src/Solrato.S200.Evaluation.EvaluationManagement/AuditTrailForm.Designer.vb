Partial Friend Class AuditTrailForm
    Inherits Solrato.Windows.Forms.CloseableBaseForm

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

    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _savedAuditTrailPanel As System.Windows.Forms.Panel
    Friend WithEvents _savedAuditTrailGridControl As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _saveInformationPanel As System.Windows.Forms.Panel
    Friend WithEvents _saveInformationTextLabel As System.Windows.Forms.Label
    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents _unsavedAuditTrailPanel As System.Windows.Forms.Panel
    Friend WithEvents _unSavedAuditTrailGridControl As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _verifyCheckBox As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._verifyCheckBox = New System.Windows.Forms.CheckBox()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._savedAuditTrailPanel = New System.Windows.Forms.Panel()
        Me._savedAuditTrailGridControl = New Syncfusion.Windows.Forms.Grid.GridControl()
        Me._saveInformationPanel = New System.Windows.Forms.Panel()
        Me._saveInformationTextLabel = New System.Windows.Forms.Label()
        Me._tabControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me._unsavedAuditTrailPanel = New System.Windows.Forms.Panel()
        Me._unSavedAuditTrailGridControl = New Syncfusion.Windows.Forms.Grid.GridControl()
        Me._buttonPanel.SuspendLayout()
        Me._savedAuditTrailPanel.SuspendLayout()
        CType(Me._savedAuditTrailGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._saveInformationPanel.SuspendLayout()
        Me._tabControl.SuspendLayout()
        Me._unsavedAuditTrailPanel.SuspendLayout()
        CType(Me._unSavedAuditTrailGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._verifyCheckBox)
        Me._buttonPanel.Controls.Add(Me._cancelButton)
        Me._buttonPanel.Controls.Add(Me._okButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 533)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(792, 40)
        Me._buttonPanel.TabIndex = 1
        '
        '_verifyCheckBox
        '
        Me._verifyCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._verifyCheckBox.Location = New System.Drawing.Point(120, 12)
        Me._verifyCheckBox.Name = "_verifyCheckBox"
        Me._verifyCheckBox.Size = New System.Drawing.Size(259, 16)
        Me._verifyCheckBox.TabIndex = 4
        Me._verifyCheckBox.Text = "I have provided the required comments"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.Location = New System.Drawing.Point(712, 8)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "&Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(632, 8)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "&Ok"
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(8, 8)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(75, 23)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "&Help"
        '
        '_savedAuditTrailPanel
        '
        Me._savedAuditTrailPanel.Controls.Add(Me._savedAuditTrailGridControl)
        Me._savedAuditTrailPanel.Location = New System.Drawing.Point(48, 424)
        Me._savedAuditTrailPanel.Name = "_savedAuditTrailPanel"
        Me._savedAuditTrailPanel.Size = New System.Drawing.Size(696, 100)
        Me._savedAuditTrailPanel.TabIndex = 3
        '
        '_savedAuditTrailGridControl
        '
        Me._savedAuditTrailGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._savedAuditTrailGridControl.Location = New System.Drawing.Point(0, 0)
        Me._savedAuditTrailGridControl.Name = "_savedAuditTrailGridControl"
        Me._savedAuditTrailGridControl.Size = New System.Drawing.Size(696, 100)
        Me._savedAuditTrailGridControl.SmartSizeBox = False
        Me._savedAuditTrailGridControl.TabIndex = 1
        Me._savedAuditTrailGridControl.Text = "GridControl1"
        '
        '_saveInformationPanel
        '
        Me._saveInformationPanel.Controls.Add(Me._saveInformationTextLabel)
        Me._saveInformationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._saveInformationPanel.Location = New System.Drawing.Point(0, 0)
        Me._saveInformationPanel.Name = "_saveInformationPanel"
        Me._saveInformationPanel.Padding = New System.Windows.Forms.Padding(3)
        Me._saveInformationPanel.Size = New System.Drawing.Size(792, 32)
        Me._saveInformationPanel.TabIndex = 5
        '
        '_saveInformationTextLabel
        '
        Me._saveInformationTextLabel.Location = New System.Drawing.Point(8, 5)
        Me._saveInformationTextLabel.Name = "_saveInformationTextLabel"
        Me._saveInformationTextLabel.Size = New System.Drawing.Size(752, 23)
        Me._saveInformationTextLabel.TabIndex = 5
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me.TabPage1)
        Me._tabControl.Controls.Add(Me.TabPage2)
        Me._tabControl.Location = New System.Drawing.Point(0, 32)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(792, 240)
        Me._tabControl.TabIndex = 6
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(784, 214)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Unsaved Changes"
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(784, 214)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Audit Trail"
        Me.TabPage2.Visible = False
        '
        '_unsavedAuditTrailPanel
        '
        Me._unsavedAuditTrailPanel.Controls.Add(Me._unSavedAuditTrailGridControl)
        Me._unsavedAuditTrailPanel.Location = New System.Drawing.Point(44, 304)
        Me._unsavedAuditTrailPanel.Name = "_unsavedAuditTrailPanel"
        Me._unsavedAuditTrailPanel.Size = New System.Drawing.Size(704, 100)
        Me._unsavedAuditTrailPanel.TabIndex = 7
        '
        '_unSavedAuditTrailGridControl
        '
        Me._unSavedAuditTrailGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unSavedAuditTrailGridControl.Location = New System.Drawing.Point(0, 0)
        Me._unSavedAuditTrailGridControl.Name = "_unSavedAuditTrailGridControl"
        Me._unSavedAuditTrailGridControl.Size = New System.Drawing.Size(704, 100)
        Me._unSavedAuditTrailGridControl.SmartSizeBox = False
        Me._unSavedAuditTrailGridControl.TabIndex = 1
        Me._unSavedAuditTrailGridControl.Text = "GridControl2"
        '
        'AuditTrailForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me._unsavedAuditTrailPanel)
        Me.Controls.Add(Me._tabControl)
        Me.Controls.Add(Me._saveInformationPanel)
        Me.Controls.Add(Me._savedAuditTrailPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.Name = "AuditTrailForm"
        Me.ShowInTaskbar = False
        Me.Text = "AuditTrailForm"
        Me._buttonPanel.ResumeLayout(False)
        Me._savedAuditTrailPanel.ResumeLayout(False)
        CType(Me._savedAuditTrailGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me._saveInformationPanel.ResumeLayout(False)
        Me._tabControl.ResumeLayout(False)
        Me._unsavedAuditTrailPanel.ResumeLayout(False)
        CType(Me._unSavedAuditTrailGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
