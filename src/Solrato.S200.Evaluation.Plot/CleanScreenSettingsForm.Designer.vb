<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanScreenSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanScreenSettingsForm))
        Me._modalFormFooter = New Solrato.S200.Evaluation.Plot.ModalFormFooterControl
        Me._mainPanel = New System.Windows.Forms.Panel
        Me._curvesListBox = New System.Windows.Forms.CheckedListBox
        Me._curvesLabel = New System.Windows.Forms.Label
        Me._axisGroupBox = New System.Windows.Forms.GroupBox
        Me._xAxisVariableComboBox = New System.Windows.Forms.ComboBox
        Me._leftYAxisValueLabel = New System.Windows.Forms.Label
        Me._xAxisLabel2 = New System.Windows.Forms.Label
        Me._xAxisVariableLabel = New System.Windows.Forms.Label
        Me._leftYAxisLabel = New System.Windows.Forms.Label
        Me._nameTextBox = New System.Windows.Forms.TextBox
        Me._nameLabel = New System.Windows.Forms.Label
        Me._mainPanel.SuspendLayout()
        Me._axisGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_modalFormFooter
        '
        Me._modalFormFooter.CancelIsEnabled = True
        Me._modalFormFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._modalFormFooter.Location = New System.Drawing.Point(0, 278)
        Me._modalFormFooter.MinimumSize = New System.Drawing.Size(0, 30)
        Me._modalFormFooter.Name = "_modalFormFooter"
        Me._modalFormFooter.OkButtonText = "OK"
        Me._modalFormFooter.OkIsEnabled = True
        Me._modalFormFooter.Size = New System.Drawing.Size(566, 34)
        Me._modalFormFooter.TabIndex = 0
        '
        '_mainPanel
        '
        Me._mainPanel.Controls.Add(Me._curvesListBox)
        Me._mainPanel.Controls.Add(Me._curvesLabel)
        Me._mainPanel.Controls.Add(Me._axisGroupBox)
        Me._mainPanel.Controls.Add(Me._nameLabel)
        Me._mainPanel.Controls.Add(Me._nameTextBox)
        Me._mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPanel.Location = New System.Drawing.Point(0, 0)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Padding = New System.Windows.Forms.Padding(6, 8, 6, 4)
        Me._mainPanel.Size = New System.Drawing.Size(566, 278)
        Me._mainPanel.TabIndex = 1
        '
        '_curvesListBox
        '
        Me._curvesListBox.CheckOnClick = True
        Me._curvesListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._curvesListBox.FormattingEnabled = True
        Me._curvesListBox.Location = New System.Drawing.Point(81, 170)
        Me._curvesListBox.Name = "_curvesListBox"
        Me._curvesListBox.Size = New System.Drawing.Size(120, 94)
        Me._curvesListBox.TabIndex = 4
        '
        '_curvesLabel
        '
        Me._curvesLabel.AutoSize = True
        Me._curvesLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._curvesLabel.Location = New System.Drawing.Point(17, 170)
        Me._curvesLabel.Name = "_curvesLabel"
        Me._curvesLabel.Size = New System.Drawing.Size(60, 16)
        Me._curvesLabel.TabIndex = 3
        Me._curvesLabel.Text = "Curves:"
        '
        '_axisGroupBox
        '
        Me._axisGroupBox.Controls.Add(Me._xAxisVariableComboBox)
        Me._axisGroupBox.Controls.Add(Me._leftYAxisValueLabel)
        Me._axisGroupBox.Controls.Add(Me._xAxisLabel2)
        Me._axisGroupBox.Controls.Add(Me._xAxisVariableLabel)
        Me._axisGroupBox.Controls.Add(Me._leftYAxisLabel)
        Me._axisGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._axisGroupBox.Location = New System.Drawing.Point(12, 57)
        Me._axisGroupBox.Name = "_axisGroupBox"
        Me._axisGroupBox.Size = New System.Drawing.Size(539, 96)
        Me._axisGroupBox.TabIndex = 2
        Me._axisGroupBox.TabStop = False
        Me._axisGroupBox.Text = "Axis setting"
        '
        '_xAxisVariableComboBox
        '
        Me._xAxisVariableComboBox.AllowDrop = True
        Me._xAxisVariableComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._xAxisVariableComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAxisVariableComboBox.Location = New System.Drawing.Point(348, 49)
        Me._xAxisVariableComboBox.Name = "_xAxisVariableComboBox"
        Me._xAxisVariableComboBox.Size = New System.Drawing.Size(156, 21)
        Me._xAxisVariableComboBox.TabIndex = 4
        '
        '_leftYAxisValueLabel
        '
        Me._leftYAxisValueLabel.AutoSize = True
        Me._leftYAxisValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._leftYAxisValueLabel.Location = New System.Drawing.Point(22, 53)
        Me._leftYAxisValueLabel.Name = "_leftYAxisValueLabel"
        Me._leftYAxisValueLabel.Size = New System.Drawing.Size(197, 13)
        Me._leftYAxisValueLabel.TabIndex = 1
        Me._leftYAxisValueLabel.Text = "Baseline difference (cycle n+1 – cycle n)"
        '
        '_xAxisLabel2
        '
        Me._xAxisLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAxisLabel2.Location = New System.Drawing.Point(346, 33)
        Me._xAxisLabel2.Name = "_xAxisLabel2"
        Me._xAxisLabel2.Size = New System.Drawing.Size(100, 16)
        Me._xAxisLabel2.TabIndex = 3
        Me._xAxisLabel2.Text = "X-Axis"
        '
        '_xAxisVariableLabel
        '
        Me._xAxisVariableLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._xAxisVariableLabel.Location = New System.Drawing.Point(286, 53)
        Me._xAxisVariableLabel.Name = "_xAxisVariableLabel"
        Me._xAxisVariableLabel.Size = New System.Drawing.Size(56, 16)
        Me._xAxisVariableLabel.TabIndex = 2
        Me._xAxisVariableLabel.Text = "Variable:"
        '
        '_leftYAxisLabel
        '
        Me._leftYAxisLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._leftYAxisLabel.Location = New System.Drawing.Point(22, 33)
        Me._leftYAxisLabel.Name = "_leftYAxisLabel"
        Me._leftYAxisLabel.Size = New System.Drawing.Size(100, 16)
        Me._leftYAxisLabel.TabIndex = 0
        Me._leftYAxisLabel.Text = "Y-Axis"
        '
        '_nameTextBox
        '
        Me._nameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._nameTextBox.Location = New System.Drawing.Point(81, 14)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(280, 20)
        Me._nameTextBox.TabIndex = 1
        '
        '_nameLabel
        '
        Me._nameLabel.AutoSize = True
        Me._nameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me._nameLabel.Location = New System.Drawing.Point(17, 16)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(53, 16)
        Me._nameLabel.TabIndex = 0
        Me._nameLabel.Text = "Name:"
        '
        'CleanScreenSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(566, 312)
        Me.Controls.Add(Me._mainPanel)
        Me.Controls.Add(Me._modalFormFooter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CleanScreenSettingsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Clean Screen"
        Me._mainPanel.ResumeLayout(False)
        Me._mainPanel.PerformLayout()
        Me._axisGroupBox.ResumeLayout(False)
        Me._axisGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _modalFormFooter As Solrato.S200.Evaluation.Plot.ModalFormFooterControl
    Private WithEvents _mainPanel As System.Windows.Forms.Panel
    Private WithEvents _nameLabel As System.Windows.Forms.Label
    Private WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Private WithEvents _axisGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents _leftYAxisValueLabel As System.Windows.Forms.Label
    Private WithEvents _leftYAxisLabel As System.Windows.Forms.Label
    Friend WithEvents _xAxisVariableComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _xAxisLabel2 As System.Windows.Forms.Label
    Friend WithEvents _xAxisVariableLabel As System.Windows.Forms.Label
    Private WithEvents _curvesLabel As System.Windows.Forms.Label
    Private WithEvents _curvesListBox As System.Windows.Forms.CheckedListBox

End Class
