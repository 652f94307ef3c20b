Imports System.ComponentModel

Partial Friend Class PrinterDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm


#Region " Form Overrides "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New Container()
        Dim resources As New ComponentResourceManager(GetType(PrinterDialog))
        Me._imageList = New System.Windows.Forms.ImageList(Me.components)
        Me._buttonsPanel = New System.Windows.Forms.Panel()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._checkBoxPanel = New System.Windows.Forms.Panel()
        Me._kdPlotCheckBox = New System.Windows.Forms.CheckBox()
        Me._kakdPlotCheckBox = New System.Windows.Forms.CheckBox()
        Me._dataTableCheckBox = New System.Windows.Forms.CheckBox()
        Me._thumbnailsCheckBox = New System.Windows.Forms.CheckBox()
        Me._filePropertiesCheckBox = New System.Windows.Forms.CheckBox()
        Me._selectPrinterControl = New Solrato.S200.Evaluation.Shared.SelectPrinterControl()
        Me._buttonsPanel.SuspendLayout()
        Me._checkBoxPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_imageList
        '
        Me._imageList.ImageStream = CType(resources.GetObject("_imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._imageList.TransparentColor = System.Drawing.Color.Transparent
        Me._imageList.Images.SetKeyName(0, "")
        Me._imageList.Images.SetKeyName(1, "")
        '
        '_buttonsPanel
        '
        Me._buttonsPanel.Controls.Add(Me._cancelButton)
        Me._buttonsPanel.Controls.Add(Me._okButton)
        Me._buttonsPanel.Controls.Add(Me._helpButton)
        Me._buttonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonsPanel.Location = New System.Drawing.Point(5, 299)
        Me._buttonsPanel.Name = "_buttonsPanel"
        Me._buttonsPanel.Size = New System.Drawing.Size(445, 29)
        Me._buttonsPanel.TabIndex = 3
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(365, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 24)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(280, 5)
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
        Me._checkBoxPanel.Controls.Add(Me._kdPlotCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._kakdPlotCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._dataTableCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._thumbnailsCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._filePropertiesCheckBox)
        Me._checkBoxPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._checkBoxPanel.Location = New System.Drawing.Point(5, 128)
        Me._checkBoxPanel.Name = "_checkBoxPanel"
        Me._checkBoxPanel.Size = New System.Drawing.Size(445, 165)
        Me._checkBoxPanel.TabIndex = 1
        '
        '_kdPlotCheckBox
        '
        Me._kdPlotCheckBox.Checked = True
        Me._kdPlotCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._kdPlotCheckBox.Location = New System.Drawing.Point(4, 124)
        Me._kdPlotCheckBox.Name = "_kdPlotCheckBox"
        Me._kdPlotCheckBox.Size = New System.Drawing.Size(176, 24)
        Me._kdPlotCheckBox.TabIndex = 4
        Me._kdPlotCheckBox.Text = "Steady State &KD Plot && Table"
        '
        '_kakdPlotCheckBox
        '
        Me._kakdPlotCheckBox.Checked = True
        Me._kakdPlotCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._kakdPlotCheckBox.Location = New System.Drawing.Point(4, 94)
        Me._kakdPlotCheckBox.Name = "_kakdPlotCheckBox"
        Me._kakdPlotCheckBox.Size = New System.Drawing.Size(176, 24)
        Me._kakdPlotCheckBox.TabIndex = 3
        Me._kakdPlotCheckBox.Text = "&On-Off Rate Map Plot && Table"
        '
        '_dataTableCheckBox
        '
        Me._dataTableCheckBox.Checked = True
        Me._dataTableCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._dataTableCheckBox.Location = New System.Drawing.Point(3, 34)
        Me._dataTableCheckBox.Name = "_dataTableCheckBox"
        Me._dataTableCheckBox.Size = New System.Drawing.Size(108, 24)
        Me._dataTableCheckBox.TabIndex = 1
        Me._dataTableCheckBox.Text = "&Data Table"
        '
        '_thumbnailsCheckBox
        '
        Me._thumbnailsCheckBox.Checked = True
        Me._thumbnailsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._thumbnailsCheckBox.Location = New System.Drawing.Point(4, 64)
        Me._thumbnailsCheckBox.Name = "_thumbnailsCheckBox"
        Me._thumbnailsCheckBox.Size = New System.Drawing.Size(88, 24)
        Me._thumbnailsCheckBox.TabIndex = 2
        Me._thumbnailsCheckBox.Text = "&Thumbnails"
        '
        '_filePropertiesCheckBox
        '
        Me._filePropertiesCheckBox.Checked = True
        Me._filePropertiesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._filePropertiesCheckBox.Location = New System.Drawing.Point(4, 4)
        Me._filePropertiesCheckBox.Name = "_filePropertiesCheckBox"
        Me._filePropertiesCheckBox.Size = New System.Drawing.Size(104, 24)
        Me._filePropertiesCheckBox.TabIndex = 0
        Me._filePropertiesCheckBox.Text = "&File Properties"
        '
        '_selectPrinterControl
        '
        Me._selectPrinterControl.Dock = System.Windows.Forms.DockStyle.Top
        Me._selectPrinterControl.Location = New System.Drawing.Point(5, 5)
        Me._selectPrinterControl.Name = "_selectPrinterControl"
        Me._selectPrinterControl.Size = New System.Drawing.Size(445, 123)
        Me._selectPrinterControl.TabIndex = 4
        '
        'PrinterDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(455, 333)
        Me.Controls.Add(Me._checkBoxPanel)
        Me.Controls.Add(Me._selectPrinterControl)
        Me.Controls.Add(Me._buttonsPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrinterDialog"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.Text = "Print"
        Me._buttonsPanel.ResumeLayout(False)
        Me._checkBoxPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region " Member Variables "

    Friend WithEvents _imageList As System.Windows.Forms.ImageList
    Friend WithEvents _buttonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button

#Region " Private Fields "

    Friend WithEvents _checkBoxPanel As System.Windows.Forms.Panel
    Friend WithEvents _dataTableCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _thumbnailsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _filePropertiesCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents _selectPrinterControl As Solrato.S200.Evaluation.Shared.SelectPrinterControl
    Friend WithEvents _kdPlotCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _kakdPlotCheckBox As System.Windows.Forms.CheckBox

#End Region

#End Region

End Class
