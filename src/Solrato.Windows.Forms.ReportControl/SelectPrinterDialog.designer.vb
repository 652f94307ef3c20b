Partial Class SelectPrinterDialog
	Inherits CloseableBaseForm

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Private WithEvents _printerGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents _commentLabel As System.Windows.Forms.Label
	Friend WithEvents _whereLabel As System.Windows.Forms.Label
	Friend WithEvents _typeLabel As System.Windows.Forms.Label
	Friend WithEvents _commentCaptionLabel As System.Windows.Forms.Label
	Private WithEvents _whereCaptionLabel As System.Windows.Forms.Label
	Private WithEvents _typeCaptionLabel As System.Windows.Forms.Label
	Private WithEvents _statusCaptionLabel As System.Windows.Forms.Label
	Private WithEvents _printerComboBox As System.Windows.Forms.ComboBox
	Private WithEvents _printerCaptionLabel As System.Windows.Forms.Label
	Private WithEvents _cancelButton As System.Windows.Forms.Button
	Private WithEvents _okButton As System.Windows.Forms.Button
	Private WithEvents _helpButton As System.Windows.Forms.Button
	Private WithEvents _reportLayoutGroupBox As System.Windows.Forms.GroupBox
	Private WithEvents _reportLayoutLabel As System.Windows.Forms.Label
	Private WithEvents _reportLayoutComboBox As System.Windows.Forms.ComboBox
	Private WithEvents _reportSectionsGroupBox As System.Windows.Forms.GroupBox
	Private WithEvents _reportSectionsLabel As System.Windows.Forms.Label
	Friend WithEvents _statusLabel As System.Windows.Forms.Label
	Private WithEvents _reportSectionsCheckedListBox As System.Windows.Forms.CheckedListBox
	Private WithEvents _printerStatusTimer As System.Windows.Forms.Timer
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me._printerGroupBox = New System.Windows.Forms.GroupBox()
		Me._commentLabel = New System.Windows.Forms.Label()
		Me._whereLabel = New System.Windows.Forms.Label()
		Me._typeLabel = New System.Windows.Forms.Label()
		Me._statusLabel = New System.Windows.Forms.Label()
		Me._commentCaptionLabel = New System.Windows.Forms.Label()
		Me._whereCaptionLabel = New System.Windows.Forms.Label()
		Me._typeCaptionLabel = New System.Windows.Forms.Label()
		Me._statusCaptionLabel = New System.Windows.Forms.Label()
		Me._printerComboBox = New System.Windows.Forms.ComboBox()
		Me._printerCaptionLabel = New System.Windows.Forms.Label()
		Me._cancelButton = New System.Windows.Forms.Button()
		Me._okButton = New System.Windows.Forms.Button()
		Me._helpButton = New System.Windows.Forms.Button()
		Me._reportLayoutGroupBox = New System.Windows.Forms.GroupBox()
		Me._reportLayoutLabel = New System.Windows.Forms.Label()
		Me._reportLayoutComboBox = New System.Windows.Forms.ComboBox()
		Me._reportSectionsGroupBox = New System.Windows.Forms.GroupBox()
		Me._reportSectionsCheckedListBox = New System.Windows.Forms.CheckedListBox()
		Me._reportSectionsLabel = New System.Windows.Forms.Label()
		Me._printerStatusTimer = New System.Windows.Forms.Timer(Me.components)
		Me._printerGroupBox.SuspendLayout()
		Me._reportLayoutGroupBox.SuspendLayout()
		Me._reportSectionsGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'_printerGroupBox
		'
		Me._printerGroupBox.Controls.Add(Me._commentLabel)
		Me._printerGroupBox.Controls.Add(Me._whereLabel)
		Me._printerGroupBox.Controls.Add(Me._typeLabel)
		Me._printerGroupBox.Controls.Add(Me._statusLabel)
		Me._printerGroupBox.Controls.Add(Me._commentCaptionLabel)
		Me._printerGroupBox.Controls.Add(Me._whereCaptionLabel)
		Me._printerGroupBox.Controls.Add(Me._typeCaptionLabel)
		Me._printerGroupBox.Controls.Add(Me._statusCaptionLabel)
		Me._printerGroupBox.Controls.Add(Me._printerComboBox)
		Me._printerGroupBox.Controls.Add(Me._printerCaptionLabel)
		Me._printerGroupBox.Location = New System.Drawing.Point(8, 8)
		Me._printerGroupBox.Name = "_printerGroupBox"
		Me._printerGroupBox.Size = New System.Drawing.Size(432, 184)
		Me._printerGroupBox.TabIndex = 0
		Me._printerGroupBox.TabStop = False
		Me._printerGroupBox.Text = "Printer"
		'
		'_commentLabel
		'
		Me._commentLabel.Location = New System.Drawing.Point(64, 128)
		Me._commentLabel.Name = "_commentLabel"
		Me._commentLabel.Size = New System.Drawing.Size(360, 48)
		Me._commentLabel.TabIndex = 9
		'
		'_whereLabel
		'
		Me._whereLabel.Location = New System.Drawing.Point(64, 104)
		Me._whereLabel.Name = "_whereLabel"
		Me._whereLabel.Size = New System.Drawing.Size(360, 16)
		Me._whereLabel.TabIndex = 8
		'
		'_typeLabel
		'
		Me._typeLabel.Location = New System.Drawing.Point(64, 80)
		Me._typeLabel.Name = "_typeLabel"
		Me._typeLabel.Size = New System.Drawing.Size(360, 16)
		Me._typeLabel.TabIndex = 7
		'
		'_statusLabel
		'
		Me._statusLabel.Location = New System.Drawing.Point(64, 56)
		Me._statusLabel.Name = "_statusLabel"
		Me._statusLabel.Size = New System.Drawing.Size(360, 16)
		Me._statusLabel.TabIndex = 6
		'
		'_commentCaptionLabel
		'
		Me._commentCaptionLabel.Location = New System.Drawing.Point(8, 128)
		Me._commentCaptionLabel.Name = "_commentCaptionLabel"
		Me._commentCaptionLabel.Size = New System.Drawing.Size(56, 16)
		Me._commentCaptionLabel.TabIndex = 5
		Me._commentCaptionLabel.Text = "Comment:"
		'
		'_whereCaptionLabel
		'
		Me._whereCaptionLabel.Location = New System.Drawing.Point(8, 104)
		Me._whereCaptionLabel.Name = "_whereCaptionLabel"
		Me._whereCaptionLabel.Size = New System.Drawing.Size(48, 16)
		Me._whereCaptionLabel.TabIndex = 4
		Me._whereCaptionLabel.Text = "Where:"
		'
		'_typeCaptionLabel
		'
		Me._typeCaptionLabel.Location = New System.Drawing.Point(8, 80)
		Me._typeCaptionLabel.Name = "_typeCaptionLabel"
		Me._typeCaptionLabel.Size = New System.Drawing.Size(48, 16)
		Me._typeCaptionLabel.TabIndex = 3
		Me._typeCaptionLabel.Text = "Type:"
		'
		'_statusCaptionLabel
		'
		Me._statusCaptionLabel.Location = New System.Drawing.Point(8, 56)
		Me._statusCaptionLabel.Name = "_statusCaptionLabel"
		Me._statusCaptionLabel.Size = New System.Drawing.Size(48, 16)
		Me._statusCaptionLabel.TabIndex = 2
		Me._statusCaptionLabel.Text = "Status:"
		'
		'_printerComboBox
		'
		Me._printerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._printerComboBox.Location = New System.Drawing.Point(56, 16)
		Me._printerComboBox.Name = "_printerComboBox"
		Me._printerComboBox.Size = New System.Drawing.Size(368, 21)
		Me._printerComboBox.TabIndex = 1
		'
		'_printerCaptionLabel
		'
		Me._printerCaptionLabel.Location = New System.Drawing.Point(8, 20)
		Me._printerCaptionLabel.Name = "_printerCaptionLabel"
		Me._printerCaptionLabel.Size = New System.Drawing.Size(48, 16)
		Me._printerCaptionLabel.TabIndex = 0
		Me._printerCaptionLabel.Text = "&Name:"
		'
		'_cancelButton
		'
		Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(368, 432)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.TabIndex = 1
		Me._cancelButton.Text = "&Cancel"
		'
		'_okButton
		'
		Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._okButton.Location = New System.Drawing.Point(288, 432)
		Me._okButton.Name = "_okButton"
		Me._okButton.TabIndex = 2
		Me._okButton.Text = "&OK"
		'
		'_helpButton
		'
		Me._helpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._helpButton.Location = New System.Drawing.Point(8, 432)
		Me._helpButton.Name = "_helpButton"
		Me._helpButton.TabIndex = 3
		Me._helpButton.Text = "&Help"
		'
		'_reportLayoutGroupBox
		'
		Me._reportLayoutGroupBox.Controls.Add(Me._reportLayoutLabel)
		Me._reportLayoutGroupBox.Controls.Add(Me._reportLayoutComboBox)
		Me._reportLayoutGroupBox.Location = New System.Drawing.Point(8, 200)
		Me._reportLayoutGroupBox.Name = "_reportLayoutGroupBox"
		Me._reportLayoutGroupBox.Size = New System.Drawing.Size(432, 80)
		Me._reportLayoutGroupBox.TabIndex = 4
		Me._reportLayoutGroupBox.TabStop = False
		Me._reportLayoutGroupBox.Text = "Report Layout"
		'
		'_reportLayoutLabel
		'
		Me._reportLayoutLabel.Location = New System.Drawing.Point(8, 24)
		Me._reportLayoutLabel.Name = "_reportLayoutLabel"
		Me._reportLayoutLabel.Size = New System.Drawing.Size(240, 16)
		Me._reportLayoutLabel.TabIndex = 1
		Me._reportLayoutLabel.Text = "Select the report &layout to use when printing:"
		'
		'_reportLayoutComboBox
		'
		Me._reportLayoutComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._reportLayoutComboBox.Location = New System.Drawing.Point(8, 48)
		Me._reportLayoutComboBox.Name = "_reportLayoutComboBox"
		Me._reportLayoutComboBox.Size = New System.Drawing.Size(416, 21)
		Me._reportLayoutComboBox.TabIndex = 0
		'
		'_reportSectionsGroupBox
		'
		Me._reportSectionsGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._reportSectionsGroupBox.Controls.Add(Me._reportSectionsCheckedListBox)
		Me._reportSectionsGroupBox.Controls.Add(Me._reportSectionsLabel)
		Me._reportSectionsGroupBox.Location = New System.Drawing.Point(8, 288)
		Me._reportSectionsGroupBox.Name = "_reportSectionsGroupBox"
		Me._reportSectionsGroupBox.Size = New System.Drawing.Size(432, 136)
		Me._reportSectionsGroupBox.TabIndex = 5
		Me._reportSectionsGroupBox.TabStop = False
		Me._reportSectionsGroupBox.Text = "Report Sections"
		'
		'_reportSectionsCheckedListBox
		'
		Me._reportSectionsCheckedListBox.CheckOnClick = True
		Me._reportSectionsCheckedListBox.Location = New System.Drawing.Point(8, 48)
		Me._reportSectionsCheckedListBox.Name = "_reportSectionsCheckedListBox"
		Me._reportSectionsCheckedListBox.Size = New System.Drawing.Size(416, 79)
		Me._reportSectionsCheckedListBox.TabIndex = 2
		'
		'_reportSectionsLabel
		'
		Me._reportSectionsLabel.Location = New System.Drawing.Point(8, 24)
		Me._reportSectionsLabel.Name = "_reportSectionsLabel"
		Me._reportSectionsLabel.Size = New System.Drawing.Size(248, 16)
		Me._reportSectionsLabel.TabIndex = 0
		Me._reportSectionsLabel.Text = "Select the report &sections to print:"
		'
		'_printerStatusTimer
		'
		Me._printerStatusTimer.Interval = 500
		'
		'SelectPrinterDialog
		'
		Me.AcceptButton = Me._okButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(448, 463)
		Me.Controls.Add(Me._reportSectionsGroupBox)
		Me.Controls.Add(Me._reportLayoutGroupBox)
		Me.Controls.Add(Me._helpButton)
		Me.Controls.Add(Me._okButton)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._printerGroupBox)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SelectPrinterDialog"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.Text = "Print Report"
		Me._printerGroupBox.ResumeLayout(False)
		Me._reportLayoutGroupBox.ResumeLayout(False)
		Me._reportSectionsGroupBox.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
