<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScreeningPrintingDialog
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
        Me._includeGroupBox = New System.Windows.Forms.GroupBox()
        Me._rejectedRadioButton = New System.Windows.Forms.CheckBox()
        Me._selectedRadioButton = New System.Windows.Forms.CheckBox()
        Me._acceptedRadioButton = New System.Windows.Forms.CheckBox()
        Me._flaggedRadioButton = New System.Windows.Forms.CheckBox()
        Me._clearedRadioButton = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me._fittedCurveCheckBox = New System.Windows.Forms.CheckBox()
        Me._sensorgramCheckBox = New System.Windows.Forms.CheckBox()
        Me._resultAndParametersCheckBox = New System.Windows.Forms.CheckBox()
        Me._IncludedCurvesCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me._dataTableCheckBox = New System.Windows.Forms.CheckBox()
        Me._thumbnailsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me._keywordTableCheckBox = New System.Windows.Forms.CheckBox()
        Me._fileInformationCheckBox = New System.Windows.Forms.CheckBox()
        Me._selectPrinterControl = New Solrato.S200.Evaluation.Shared.SelectPrinterControl()
        Me._modalFormFooterControl = New Solrato.S200.Evaluation.KineticsAffinity.ModalFormFooterControl()
        Me._includeGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_includeGroupBox
        '
        Me._includeGroupBox.Controls.Add(Me._rejectedRadioButton)
        Me._includeGroupBox.Controls.Add(Me._selectedRadioButton)
        Me._includeGroupBox.Controls.Add(Me._acceptedRadioButton)
        Me._includeGroupBox.Controls.Add(Me._flaggedRadioButton)
        Me._includeGroupBox.Controls.Add(Me._clearedRadioButton)
        Me._includeGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._includeGroupBox.Location = New System.Drawing.Point(13, 146)
        Me._includeGroupBox.Name = "_includeGroupBox"
        Me._includeGroupBox.Size = New System.Drawing.Size(378, 48)
        Me._includeGroupBox.TabIndex = 2
        Me._includeGroupBox.TabStop = False
        Me._includeGroupBox.Text = "Select curves to print"
        '
        '_rejectedRadioButton
        '
        Me._rejectedRadioButton.AutoSize = True
        Me._rejectedRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rejectedRadioButton.Location = New System.Drawing.Point(235, 22)
        Me._rejectedRadioButton.Name = "_rejectedRadioButton"
        Me._rejectedRadioButton.Size = New System.Drawing.Size(69, 17)
        Me._rejectedRadioButton.TabIndex = 3
        Me._rejectedRadioButton.Text = "Rejected"
        Me._rejectedRadioButton.UseVisualStyleBackColor = True
        '
        '_selectedRadioButton
        '
        Me._selectedRadioButton.AutoSize = True
        Me._selectedRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._selectedRadioButton.Location = New System.Drawing.Point(19, 22)
        Me._selectedRadioButton.Name = "_selectedRadioButton"
        Me._selectedRadioButton.Size = New System.Drawing.Size(68, 17)
        Me._selectedRadioButton.TabIndex = 0
        Me._selectedRadioButton.Text = "Selected"
        Me._selectedRadioButton.UseVisualStyleBackColor = True
        '
        '_acceptedRadioButton
        '
        Me._acceptedRadioButton.AutoSize = True
        Me._acceptedRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._acceptedRadioButton.Location = New System.Drawing.Point(158, 22)
        Me._acceptedRadioButton.Name = "_acceptedRadioButton"
        Me._acceptedRadioButton.Size = New System.Drawing.Size(72, 17)
        Me._acceptedRadioButton.TabIndex = 2
        Me._acceptedRadioButton.Text = "Accepted"
        Me._acceptedRadioButton.UseVisualStyleBackColor = True
        '
        '_flaggedRadioButton
        '
        Me._flaggedRadioButton.AutoSize = True
        Me._flaggedRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._flaggedRadioButton.Location = New System.Drawing.Point(89, 22)
        Me._flaggedRadioButton.Name = "_flaggedRadioButton"
        Me._flaggedRadioButton.Size = New System.Drawing.Size(64, 17)
        Me._flaggedRadioButton.TabIndex = 1
        Me._flaggedRadioButton.Text = "Flagged"
        Me._flaggedRadioButton.UseVisualStyleBackColor = True
        '
        '_clearedRadioButton
        '
        Me._clearedRadioButton.AutoSize = True
        Me._clearedRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._clearedRadioButton.Location = New System.Drawing.Point(311, 22)
        Me._clearedRadioButton.Name = "_clearedRadioButton"
        Me._clearedRadioButton.Size = New System.Drawing.Size(62, 17)
        Me._clearedRadioButton.TabIndex = 4
        Me._clearedRadioButton.Text = "Cleared"
        Me._clearedRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 209)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(378, 208)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report items to include"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me._fittedCurveCheckBox)
        Me.GroupBox4.Controls.Add(Me._sensorgramCheckBox)
        Me.GroupBox4.Controls.Add(Me._resultAndParametersCheckBox)
        Me.GroupBox4.Controls.Add(Me._IncludedCurvesCheckBox)
        Me.GroupBox4.Location = New System.Drawing.Point(19, 127)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(340, 70)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Detail information"
        '
        '_fittedCurveCheckBox
        '
        Me._fittedCurveCheckBox.AutoSize = True
        Me._fittedCurveCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fittedCurveCheckBox.Location = New System.Drawing.Point(139, 45)
        Me._fittedCurveCheckBox.Name = "_fittedCurveCheckBox"
        Me._fittedCurveCheckBox.Size = New System.Drawing.Size(163, 17)
        Me._fittedCurveCheckBox.TabIndex = 3
        Me._fittedCurveCheckBox.Text = "Response-Concentration plot"
        Me._fittedCurveCheckBox.UseVisualStyleBackColor = True
        '
        '_sensorgramCheckBox
        '
        Me._sensorgramCheckBox.AutoSize = True
        Me._sensorgramCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensorgramCheckBox.Location = New System.Drawing.Point(19, 45)
        Me._sensorgramCheckBox.Name = "_sensorgramCheckBox"
        Me._sensorgramCheckBox.Size = New System.Drawing.Size(82, 17)
        Me._sensorgramCheckBox.TabIndex = 2
        Me._sensorgramCheckBox.Text = "Sensorgram"
        Me._sensorgramCheckBox.UseVisualStyleBackColor = True
        '
        '_resultAndParametersCheckBox
        '
        Me._resultAndParametersCheckBox.AutoSize = True
        Me._resultAndParametersCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._resultAndParametersCheckBox.Location = New System.Drawing.Point(139, 22)
        Me._resultAndParametersCheckBox.Name = "_resultAndParametersCheckBox"
        Me._resultAndParametersCheckBox.Size = New System.Drawing.Size(132, 17)
        Me._resultAndParametersCheckBox.TabIndex = 1
        Me._resultAndParametersCheckBox.Text = "Result and parameters"
        Me._resultAndParametersCheckBox.UseVisualStyleBackColor = True
        '
        '_IncludedCurvesCheckBox
        '
        Me._IncludedCurvesCheckBox.AutoSize = True
        Me._IncludedCurvesCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._IncludedCurvesCheckBox.Location = New System.Drawing.Point(19, 22)
        Me._IncludedCurvesCheckBox.Name = "_IncludedCurvesCheckBox"
        Me._IncludedCurvesCheckBox.Size = New System.Drawing.Size(103, 17)
        Me._IncludedCurvesCheckBox.TabIndex = 0
        Me._IncludedCurvesCheckBox.Text = "Included Curves"
        Me._IncludedCurvesCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me._dataTableCheckBox)
        Me.GroupBox3.Controls.Add(Me._thumbnailsCheckBox)
        Me.GroupBox3.Location = New System.Drawing.Point(19, 76)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(340, 45)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Overview items"
        '
        '_dataTableCheckBox
        '
        Me._dataTableCheckBox.AutoSize = True
        Me._dataTableCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dataTableCheckBox.Location = New System.Drawing.Point(139, 22)
        Me._dataTableCheckBox.Name = "_dataTableCheckBox"
        Me._dataTableCheckBox.Size = New System.Drawing.Size(53, 17)
        Me._dataTableCheckBox.TabIndex = 1
        Me._dataTableCheckBox.Text = "Table"
        Me._dataTableCheckBox.UseVisualStyleBackColor = True
        '
        '_thumbnailsCheckBox
        '
        Me._thumbnailsCheckBox.AutoSize = True
        Me._thumbnailsCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._thumbnailsCheckBox.Location = New System.Drawing.Point(19, 22)
        Me._thumbnailsCheckBox.Name = "_thumbnailsCheckBox"
        Me._thumbnailsCheckBox.Size = New System.Drawing.Size(80, 17)
        Me._thumbnailsCheckBox.TabIndex = 0
        Me._thumbnailsCheckBox.Text = "Thumbnails"
        Me._thumbnailsCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me._keywordTableCheckBox)
        Me.GroupBox2.Controls.Add(Me._fileInformationCheckBox)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(340, 50)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Evaluation file items"
        '
        '_keywordTableCheckBox
        '
        Me._keywordTableCheckBox.AutoSize = True
        Me._keywordTableCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._keywordTableCheckBox.Location = New System.Drawing.Point(139, 22)
        Me._keywordTableCheckBox.Name = "_keywordTableCheckBox"
        Me._keywordTableCheckBox.Size = New System.Drawing.Size(93, 17)
        Me._keywordTableCheckBox.TabIndex = 1
        Me._keywordTableCheckBox.Text = "Keyword table"
        Me._keywordTableCheckBox.UseVisualStyleBackColor = True
        '
        '_fileInformationCheckBox
        '
        Me._fileInformationCheckBox.AutoSize = True
        Me._fileInformationCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fileInformationCheckBox.Location = New System.Drawing.Point(19, 22)
        Me._fileInformationCheckBox.Name = "_fileInformationCheckBox"
        Me._fileInformationCheckBox.Size = New System.Drawing.Size(96, 17)
        Me._fileInformationCheckBox.TabIndex = 0
        Me._fileInformationCheckBox.Text = "File information"
        Me._fileInformationCheckBox.UseVisualStyleBackColor = True
        '
        '_selectPrinterControl
        '
        Me._selectPrinterControl.Location = New System.Drawing.Point(12, 12)
        Me._selectPrinterControl.Name = "_selectPrinterControl"
        Me._selectPrinterControl.Size = New System.Drawing.Size(379, 128)
        Me._selectPrinterControl.TabIndex = 1
        '
        '_modalFormFooterControl
        '
        Me._modalFormFooterControl.Location = New System.Drawing.Point(12, 425)
        Me._modalFormFooterControl.Name = "_modalFormFooterControl"
        Me._modalFormFooterControl.Size = New System.Drawing.Size(379, 25)
        Me._modalFormFooterControl.TabIndex = 0
        '
        'ScreeningPrintingDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(399, 457)
        Me.Controls.Add(Me._modalFormFooterControl)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me._includeGroupBox)
        Me.Controls.Add(Me._selectPrinterControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ScreeningPrintingDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print"
        Me._includeGroupBox.ResumeLayout(False)
        Me._includeGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _selectPrinterControl As Solrato.S200.Evaluation.Shared.SelectPrinterControl
    Friend WithEvents _includeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _selectedRadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents _acceptedRadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents _flaggedRadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents _clearedRadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents _fittedCurveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _sensorgramCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _resultAndParametersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _IncludedCurvesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents _dataTableCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _thumbnailsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _keywordTableCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _fileInformationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _modalFormFooterControl As Solrato.S200.Evaluation.KineticsAffinity.ModalFormFooterControl
    Friend WithEvents _rejectedRadioButton As System.Windows.Forms.CheckBox
End Class
