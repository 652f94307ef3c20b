Imports Solrato.S200.Evaluation.Shared

Partial Class PrinterDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region " Windows Form Designer generated code "

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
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

    Private WithEvents _sensorgramGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _buttonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _checkBoxPanel As System.Windows.Forms.Panel
    Friend WithEvents _keywordTableCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _auditTrailCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _filePropertiesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _radioButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _noneRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _allItemsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _selectionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _currentItemRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _evaluationItemsTreeView As System.Windows.Forms.TreeView
    Friend WithEvents _imageList As System.Windows.Forms.ImageList
    Private WithEvents _selectPrinterControl As SelectPrinterControl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PrinterDialog))
        Me._sensorgramGroupBox = New System.Windows.Forms.GroupBox
        Me._evaluationItemsTreeView = New System.Windows.Forms.TreeView
        Me._imageList = New System.Windows.Forms.ImageList(Me.components)
        Me._radioButtonPanel = New System.Windows.Forms.Panel
        Me._noneRadioButton = New System.Windows.Forms.RadioButton
        Me._allItemsRadioButton = New System.Windows.Forms.RadioButton
        Me._selectionRadioButton = New System.Windows.Forms.RadioButton
        Me._currentItemRadioButton = New System.Windows.Forms.RadioButton
        Me._buttonsPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._helpButton = New System.Windows.Forms.Button
        Me._checkBoxPanel = New System.Windows.Forms.Panel
        Me._keywordTableCheckBox = New System.Windows.Forms.CheckBox
        Me._auditTrailCheckBox = New System.Windows.Forms.CheckBox
        Me._filePropertiesCheckBox = New System.Windows.Forms.CheckBox
        Me._selectPrinterControl = New Solrato.S200.Evaluation.Shared.SelectPrinterControl
        Me._sensorgramGroupBox.SuspendLayout()
        Me._radioButtonPanel.SuspendLayout()
        Me._buttonsPanel.SuspendLayout()
        Me._checkBoxPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_sensorgramGroupBox
        '
        Me._sensorgramGroupBox.Controls.Add(Me._evaluationItemsTreeView)
        Me._sensorgramGroupBox.Controls.Add(Me._radioButtonPanel)
        Me._sensorgramGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sensorgramGroupBox.Location = New System.Drawing.Point(5, 160)
        Me._sensorgramGroupBox.Name = "_sensorgramGroupBox"
        Me._sensorgramGroupBox.Size = New System.Drawing.Size(440, 206)
        Me._sensorgramGroupBox.TabIndex = 2
        Me._sensorgramGroupBox.TabStop = False
        Me._sensorgramGroupBox.Text = "Evaluation Items"
        '
        '_evaluationItemsTreeView
        '
        Me._evaluationItemsTreeView.BackColor = System.Drawing.SystemColors.Window
        Me._evaluationItemsTreeView.CheckBoxes = True
        Me._evaluationItemsTreeView.ImageList = Me._imageList
        Me._evaluationItemsTreeView.Location = New System.Drawing.Point(128, 16)
        Me._evaluationItemsTreeView.Name = "_evaluationItemsTreeView"
        Me._evaluationItemsTreeView.ShowPlusMinus = False
        Me._evaluationItemsTreeView.ShowRootLines = False
        Me._evaluationItemsTreeView.Size = New System.Drawing.Size(304, 184)
        Me._evaluationItemsTreeView.TabIndex = 1
        '
        '_imageList
        '
        Me._imageList.ImageSize = New System.Drawing.Size(16, 16)
        Me._imageList.ImageStream = CType(resources.GetObject("_imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._imageList.TransparentColor = System.Drawing.Color.Transparent
        '
        '_radioButtonPanel
        '
        Me._radioButtonPanel.Controls.Add(Me._noneRadioButton)
        Me._radioButtonPanel.Controls.Add(Me._allItemsRadioButton)
        Me._radioButtonPanel.Controls.Add(Me._selectionRadioButton)
        Me._radioButtonPanel.Controls.Add(Me._currentItemRadioButton)
        Me._radioButtonPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._radioButtonPanel.Location = New System.Drawing.Point(3, 16)
        Me._radioButtonPanel.Name = "_radioButtonPanel"
        Me._radioButtonPanel.Size = New System.Drawing.Size(120, 187)
        Me._radioButtonPanel.TabIndex = 0
        '
        '_noneRadioButton
        '
        Me._noneRadioButton.Location = New System.Drawing.Point(6, 8)
        Me._noneRadioButton.Name = "_noneRadioButton"
        Me._noneRadioButton.Size = New System.Drawing.Size(80, 16)
        Me._noneRadioButton.TabIndex = 0
        Me._noneRadioButton.Text = "N&one"
        '
        '_allItemsRadioButton
        '
        Me._allItemsRadioButton.Location = New System.Drawing.Point(6, 56)
        Me._allItemsRadioButton.Name = "_allItemsRadioButton"
        Me._allItemsRadioButton.Size = New System.Drawing.Size(88, 16)
        Me._allItemsRadioButton.TabIndex = 2
        Me._allItemsRadioButton.Text = "&All items"
        '
        '_selectionRadioButton
        '
        Me._selectionRadioButton.Location = New System.Drawing.Point(6, 80)
        Me._selectionRadioButton.Name = "_selectionRadioButton"
        Me._selectionRadioButton.Size = New System.Drawing.Size(80, 16)
        Me._selectionRadioButton.TabIndex = 3
        Me._selectionRadioButton.Text = "&Selection:"
        '
        '_currentItemRadioButton
        '
        Me._currentItemRadioButton.Location = New System.Drawing.Point(6, 32)
        Me._currentItemRadioButton.Name = "_currentItemRadioButton"
        Me._currentItemRadioButton.Size = New System.Drawing.Size(96, 16)
        Me._currentItemRadioButton.TabIndex = 1
        Me._currentItemRadioButton.Text = "&Current Item"
        '
        '_buttonsPanel
        '
        Me._buttonsPanel.Controls.Add(Me._cancelButton)
        Me._buttonsPanel.Controls.Add(Me._okButton)
        Me._buttonsPanel.Controls.Add(Me._helpButton)
        Me._buttonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonsPanel.Location = New System.Drawing.Point(5, 366)
        Me._buttonsPanel.Name = "_buttonsPanel"
        Me._buttonsPanel.Size = New System.Drawing.Size(440, 29)
        Me._buttonsPanel.TabIndex = 3
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(360, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(275, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 24)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "OK"
        '
        '_helpButton
        '
        Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "&Help"
        '
        '_checkBoxPanel
        '
        Me._checkBoxPanel.Controls.Add(Me._keywordTableCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._auditTrailCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._filePropertiesCheckBox)
        Me._checkBoxPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._checkBoxPanel.Location = New System.Drawing.Point(5, 128)
        Me._checkBoxPanel.Name = "_checkBoxPanel"
        Me._checkBoxPanel.Size = New System.Drawing.Size(440, 32)
        Me._checkBoxPanel.TabIndex = 1
        '
        '_keywordTableCheckBox
        '
        Me._keywordTableCheckBox.Location = New System.Drawing.Point(156, 4)
        Me._keywordTableCheckBox.Name = "_keywordTableCheckBox"
        Me._keywordTableCheckBox.Size = New System.Drawing.Size(108, 24)
        Me._keywordTableCheckBox.TabIndex = 1
        Me._keywordTableCheckBox.Text = "&Keyword Table"
        '
        '_auditTrailCheckBox
        '
        Me._auditTrailCheckBox.Location = New System.Drawing.Point(308, 4)
        Me._auditTrailCheckBox.Name = "_auditTrailCheckBox"
        Me._auditTrailCheckBox.Size = New System.Drawing.Size(88, 24)
        Me._auditTrailCheckBox.TabIndex = 2
        Me._auditTrailCheckBox.Text = "&Audit Trail"
        '
        '_filePropertiesCheckBox
        '
        Me._filePropertiesCheckBox.Location = New System.Drawing.Point(4, 4)
        Me._filePropertiesCheckBox.Name = "_filePropertiesCheckBox"
        Me._filePropertiesCheckBox.TabIndex = 0
        Me._filePropertiesCheckBox.Text = "&File Properties"
        '
        '_selectPrinterControl
        '
        Me._selectPrinterControl.Dock = System.Windows.Forms.DockStyle.Top
        Me._selectPrinterControl.Location = New System.Drawing.Point(5, 5)
        Me._selectPrinterControl.Name = "_selectPrinterControl"
        Me._selectPrinterControl.Size = New System.Drawing.Size(440, 123)
        Me._selectPrinterControl.TabIndex = 4
        '
        'PrinterDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(450, 400)
        Me.Controls.Add(Me._sensorgramGroupBox)
        Me.Controls.Add(Me._checkBoxPanel)
        Me.Controls.Add(Me._selectPrinterControl)
        Me.Controls.Add(Me._buttonsPanel)
        Me.DockPadding.All = 5
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrinterDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Print"
        Me._sensorgramGroupBox.ResumeLayout(False)
        Me._radioButtonPanel.ResumeLayout(False)
        Me._buttonsPanel.ResumeLayout(False)
        Me._checkBoxPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
