<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me._boldCurveLabel = New System.Windows.Forms.Label
        Me._curveLabel = New System.Windows.Forms.Label
        Me._boldLigandLabel = New System.Windows.Forms.Label
        Me._ligandLabel = New System.Windows.Forms.Label
        Me._boldSampleLabel = New System.Windows.Forms.Label
        Me._sampleLabel = New System.Windows.Forms.Label
        Me._boldTemperatureLabel = New System.Windows.Forms.Label
        Me._temperatureLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        '_boldCurveLabel
        '
        Me._boldCurveLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boldCurveLabel.Location = New System.Drawing.Point(3, 0)
        Me._boldCurveLabel.Name = "_boldCurveLabel"
        Me._boldCurveLabel.Size = New System.Drawing.Size(44, 13)
        Me._boldCurveLabel.TabIndex = 0
        Me._boldCurveLabel.Text = "Curve:"
        '
        '_curveLabel
        '
        Me._curveLabel.Location = New System.Drawing.Point(47, 0)
        Me._curveLabel.Name = "_curveLabel"
        Me._curveLabel.Size = New System.Drawing.Size(82, 13)
        Me._curveLabel.TabIndex = 0
        Me._curveLabel.Text = "Fc=X-Y filtered"
        '
        '_boldLigandLabel
        '
        Me._boldLigandLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boldLigandLabel.Location = New System.Drawing.Point(129, 0)
        Me._boldLigandLabel.Name = "_boldLigandLabel"
        Me._boldLigandLabel.Size = New System.Drawing.Size(49, 13)
        Me._boldLigandLabel.TabIndex = 0
        Me._boldLigandLabel.Text = "Ligand:"
        '
        '_ligandLabel
        '
        Me._ligandLabel.Location = New System.Drawing.Point(177, 0)
        Me._ligandLabel.Name = "_ligandLabel"
        Me._ligandLabel.Size = New System.Drawing.Size(116, 13)
        Me._ligandLabel.TabIndex = 0
        Me._ligandLabel.Text = "123456789012345678"
        '
        '_boldSampleLabel
        '
        Me._boldSampleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boldSampleLabel.Location = New System.Drawing.Point(299, 0)
        Me._boldSampleLabel.Name = "_boldSampleLabel"
        Me._boldSampleLabel.Size = New System.Drawing.Size(53, 13)
        Me._boldSampleLabel.TabIndex = 0
        Me._boldSampleLabel.Text = "Sample:"
        '
        '_sampleLabel
        '
        Me._sampleLabel.Location = New System.Drawing.Point(350, 0)
        Me._sampleLabel.Name = "_sampleLabel"
        Me._sampleLabel.Size = New System.Drawing.Size(116, 13)
        Me._sampleLabel.TabIndex = 0
        Me._sampleLabel.Text = "123456789012345678"
        '
        '_boldTemperatureLabel
        '
        Me._boldTemperatureLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boldTemperatureLabel.Location = New System.Drawing.Point(472, 0)
        Me._boldTemperatureLabel.Name = "_boldTemperatureLabel"
        Me._boldTemperatureLabel.Size = New System.Drawing.Size(82, 13)
        Me._boldTemperatureLabel.TabIndex = 0
        Me._boldTemperatureLabel.Text = "Temperature:"
        '
        '_temperatureLabel
        '
        Me._temperatureLabel.Location = New System.Drawing.Point(551, 0)
        Me._temperatureLabel.Name = "_temperatureLabel"
        Me._temperatureLabel.Size = New System.Drawing.Size(55, 13)
        Me._temperatureLabel.TabIndex = 0
        Me._temperatureLabel.Text = "123 (°C)"
        '
        'LabelControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._temperatureLabel)
        Me.Controls.Add(Me._boldTemperatureLabel)
        Me.Controls.Add(Me._sampleLabel)
        Me.Controls.Add(Me._boldSampleLabel)
        Me.Controls.Add(Me._ligandLabel)
        Me.Controls.Add(Me._boldLigandLabel)
        Me.Controls.Add(Me._curveLabel)
        Me.Controls.Add(Me._boldCurveLabel)
        Me.Name = "LabelControl"
        Me.Size = New System.Drawing.Size(611, 14)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents _boldCurveLabel As System.Windows.Forms.Label
    Private WithEvents _curveLabel As System.Windows.Forms.Label
    Private WithEvents _boldLigandLabel As System.Windows.Forms.Label
    Private WithEvents _ligandLabel As System.Windows.Forms.Label
    Private WithEvents _boldSampleLabel As System.Windows.Forms.Label
    Private WithEvents _sampleLabel As System.Windows.Forms.Label
    Private WithEvents _boldTemperatureLabel As System.Windows.Forms.Label
    Private WithEvents _temperatureLabel As System.Windows.Forms.Label

End Class
