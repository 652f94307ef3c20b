Partial Friend Class SelectPrinterControl
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
	Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents _groupBox As System.Windows.Forms.GroupBox
	Friend WithEvents _commentLabel As System.Windows.Forms.Label
	Friend WithEvents _whereLabel As System.Windows.Forms.Label
	Friend WithEvents _typeLabel As System.Windows.Forms.Label
	Friend WithEvents _statusLabel As System.Windows.Forms.Label
	Friend WithEvents _commentCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents _whereCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents _typeCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents _statusCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents _printerComboBox As System.Windows.Forms.ComboBox
	Friend WithEvents _printerCaptionLabel As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me._groupBox = New System.Windows.Forms.GroupBox
		Me._commentLabel = New System.Windows.Forms.Label
		Me._whereLabel = New System.Windows.Forms.Label
		Me._typeLabel = New System.Windows.Forms.Label
		Me._statusLabel = New System.Windows.Forms.Label
		Me._commentCaptionLabel = New System.Windows.Forms.Label
		Me._whereCaptionLabel = New System.Windows.Forms.Label
		Me._typeCaptionLabel = New System.Windows.Forms.Label
		Me._statusCaptionLabel = New System.Windows.Forms.Label
		Me._printerComboBox = New System.Windows.Forms.ComboBox
		Me._printerCaptionLabel = New System.Windows.Forms.Label
		Me._groupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'_groupBox
		'
		Me._groupBox.Controls.Add(Me._commentLabel)
		Me._groupBox.Controls.Add(Me._whereLabel)
		Me._groupBox.Controls.Add(Me._typeLabel)
		Me._groupBox.Controls.Add(Me._statusLabel)
		Me._groupBox.Controls.Add(Me._commentCaptionLabel)
		Me._groupBox.Controls.Add(Me._whereCaptionLabel)
		Me._groupBox.Controls.Add(Me._typeCaptionLabel)
		Me._groupBox.Controls.Add(Me._statusCaptionLabel)
		Me._groupBox.Controls.Add(Me._printerComboBox)
		Me._groupBox.Controls.Add(Me._printerCaptionLabel)
		Me._groupBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me._groupBox.Location = New System.Drawing.Point(0, 0)
		Me._groupBox.Name = "_groupBox"
		Me._groupBox.Size = New System.Drawing.Size(376, 128)
		Me._groupBox.TabIndex = 1
		Me._groupBox.TabStop = False
		Me._groupBox.Text = "Printer"
		'
		'_commentLabel
		'
		Me._commentLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._commentLabel.Location = New System.Drawing.Point(66, 102)
		Me._commentLabel.Name = "_commentLabel"
		Me._commentLabel.Size = New System.Drawing.Size(304, 14)
		Me._commentLabel.TabIndex = 9
		'
		'_whereLabel
		'
		Me._whereLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._whereLabel.Location = New System.Drawing.Point(66, 82)
		Me._whereLabel.Name = "_whereLabel"
		Me._whereLabel.Size = New System.Drawing.Size(304, 14)
		Me._whereLabel.TabIndex = 8
		'
		'_typeLabel
		'
		Me._typeLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._typeLabel.Location = New System.Drawing.Point(66, 62)
		Me._typeLabel.Name = "_typeLabel"
		Me._typeLabel.Size = New System.Drawing.Size(304, 14)
		Me._typeLabel.TabIndex = 7
		'
		'_statusLabel
		'
		Me._statusLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._statusLabel.Location = New System.Drawing.Point(66, 42)
		Me._statusLabel.Name = "_statusLabel"
		Me._statusLabel.Size = New System.Drawing.Size(304, 14)
		Me._statusLabel.TabIndex = 6
		'
		'_commentCaptionLabel
		'
		Me._commentCaptionLabel.Location = New System.Drawing.Point(8, 102)
		Me._commentCaptionLabel.Name = "_commentCaptionLabel"
		Me._commentCaptionLabel.Size = New System.Drawing.Size(56, 16)
		Me._commentCaptionLabel.TabIndex = 5
		Me._commentCaptionLabel.Text = "Comment:"
		'
		'_whereCaptionLabel
		'
		Me._whereCaptionLabel.Location = New System.Drawing.Point(8, 82)
		Me._whereCaptionLabel.Name = "_whereCaptionLabel"
		Me._whereCaptionLabel.Size = New System.Drawing.Size(48, 14)
		Me._whereCaptionLabel.TabIndex = 4
		Me._whereCaptionLabel.Text = "Where:"
		'
		'_typeCaptionLabel
		'
		Me._typeCaptionLabel.Location = New System.Drawing.Point(8, 62)
		Me._typeCaptionLabel.Name = "_typeCaptionLabel"
		Me._typeCaptionLabel.Size = New System.Drawing.Size(48, 14)
		Me._typeCaptionLabel.TabIndex = 3
		Me._typeCaptionLabel.Text = "Type:"
		'
		'_statusCaptionLabel
		'
		Me._statusCaptionLabel.Location = New System.Drawing.Point(8, 44)
		Me._statusCaptionLabel.Name = "_statusCaptionLabel"
		Me._statusCaptionLabel.Size = New System.Drawing.Size(56, 14)
		Me._statusCaptionLabel.TabIndex = 2
		Me._statusCaptionLabel.Text = "Status:"
		'
		'_printerComboBox
		'
		Me._printerComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._printerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._printerComboBox.Location = New System.Drawing.Point(66, 16)
		Me._printerComboBox.Name = "_printerComboBox"
		Me._printerComboBox.Size = New System.Drawing.Size(304, 21)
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
		'SelectPrinterControl
		'
		Me.Controls.Add(Me._groupBox)
		Me.Name = "SelectPrinterControl"
		Me.Size = New System.Drawing.Size(376, 128)
		Me._groupBox.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
