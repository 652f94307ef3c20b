<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KineticsAffinityResultsForm
    Inherits Solrato.X100.Evaluation.EvaluationManagement.MDIChildBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _fitControl As Solrato.X100.Evaluation.KineticsAffinity.FitControl
    Friend WithEvents _fitsLabel As System.Windows.Forms.Label
    Friend WithEvents _fitsPanel As System.Windows.Forms.Panel
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _boldSampleLabel As System.Windows.Forms.Label
    Friend WithEvents _temperatureLabel As System.Windows.Forms.Label
    Friend WithEvents _curveLabel As System.Windows.Forms.Label
    Friend WithEvents _boldTemperatureLabel As System.Windows.Forms.Label
    Friend WithEvents _boldCurveLabel As System.Windows.Forms.Label
    Private WithEvents _componentsPanel As System.Windows.Forms.Panel
    Friend WithEvents _componentsButton As System.Windows.Forms.Button
    Private WithEvents _fitsComboPanel As System.Windows.Forms.Panel
    Friend WithEvents _fitCb As System.Windows.Forms.ComboBox
    Friend WithEvents _sampleLabel As System.Windows.Forms.Label


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._fitsPanel = New System.Windows.Forms.Panel()
        Me._fitsComboPanel = New System.Windows.Forms.Panel()
        Me._fitCb = New System.Windows.Forms.ComboBox()
        Me._componentsPanel = New System.Windows.Forms.Panel()
        Me._componentsButton = New System.Windows.Forms.Button()
        Me._fitsLabel = New System.Windows.Forms.Label()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._fitControl = New Solrato.X100.Evaluation.KineticsAffinity.FitControl()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._curveLabel = New System.Windows.Forms.Label()
        Me._boldCurveLabel = New System.Windows.Forms.Label()
        Me._temperatureLabel = New System.Windows.Forms.Label()
        Me._boldTemperatureLabel = New System.Windows.Forms.Label()
        Me._sampleLabel = New System.Windows.Forms.Label()
        Me._boldSampleLabel = New System.Windows.Forms.Label()
        Me._fitsPanel.SuspendLayout()
        Me._fitsComboPanel.SuspendLayout()
        Me._componentsPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_fitsPanel
        '
        Me._fitsPanel.Controls.Add(Me._fitsComboPanel)
        Me._fitsPanel.Controls.Add(Me._componentsPanel)
        Me._fitsPanel.Controls.Add(Me._fitsLabel)
        Me._fitsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._fitsPanel.Location = New System.Drawing.Point(0, 24)
        Me._fitsPanel.Name = "_fitsPanel"
        Me._fitsPanel.Size = New System.Drawing.Size(632, 24)
        Me._fitsPanel.TabIndex = 0
        '
        '_fitsComboPanel
        '
        Me._fitsComboPanel.Controls.Add(Me._fitCb)
        Me._fitsComboPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fitsComboPanel.Location = New System.Drawing.Point(28, 0)
        Me._fitsComboPanel.Name = "_fitsComboPanel"
        Me._fitsComboPanel.Size = New System.Drawing.Size(500, 24)
        Me._fitsComboPanel.TabIndex = 16
        '
        '_fitCb
        '
        Me._fitCb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fitCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._fitCb.Location = New System.Drawing.Point(0, 0)
        Me._fitCb.Name = "_fitCb"
        Me._fitCb.Size = New System.Drawing.Size(500, 21)
        Me._fitCb.TabIndex = 1
        '
        '_componentsPanel
        '
        Me._componentsPanel.Controls.Add(Me._componentsButton)
        Me._componentsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._componentsPanel.Location = New System.Drawing.Point(528, 0)
        Me._componentsPanel.Name = "_componentsPanel"
        Me._componentsPanel.Size = New System.Drawing.Size(104, 24)
        Me._componentsPanel.TabIndex = 15
        '
        '_componentsButton
        '
        Me._componentsButton.Location = New System.Drawing.Point(3, 0)
        Me._componentsButton.Name = "_componentsButton"
        Me._componentsButton.Size = New System.Drawing.Size(100, 22)
        Me._componentsButton.TabIndex = 14
        Me._componentsButton.Text = "Components..."
        Me._componentsButton.UseVisualStyleBackColor = True
        '
        '_fitsLabel
        '
        Me._fitsLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._fitsLabel.Location = New System.Drawing.Point(0, 0)
        Me._fitsLabel.Name = "_fitsLabel"
        Me._fitsLabel.Size = New System.Drawing.Size(28, 24)
        Me._fitsLabel.TabIndex = 1
        Me._fitsLabel.Text = "Fits:"
        Me._fitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._fitControl)
        Me._bottomPanel.Controls.Add(Me._fitsPanel)
        Me._bottomPanel.Controls.Add(Me._topPanel)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bottomPanel.Location = New System.Drawing.Point(0, 0)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(632, 453)
        Me._bottomPanel.TabIndex = 1
        '
        '_fitControl
        '
        Me._fitControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fitControl.Location = New System.Drawing.Point(0, 48)
        Me._fitControl.Name = "_fitControl"
        Me._fitControl.Size = New System.Drawing.Size(632, 405)
        Me._fitControl.TabIndex = 0
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._curveLabel)
        Me._topPanel.Controls.Add(Me._boldCurveLabel)
        Me._topPanel.Controls.Add(Me._temperatureLabel)
        Me._topPanel.Controls.Add(Me._boldTemperatureLabel)
        Me._topPanel.Controls.Add(Me._sampleLabel)
        Me._topPanel.Controls.Add(Me._boldSampleLabel)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(632, 24)
        Me._topPanel.TabIndex = 1
        '
        '_curveLabel
        '
        Me._curveLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._curveLabel.Location = New System.Drawing.Point(324, 0)
        Me._curveLabel.Name = "_curveLabel"
        Me._curveLabel.Size = New System.Drawing.Size(308, 24)
        Me._curveLabel.TabIndex = 2
        Me._curveLabel.Text = "Fc=X-Y corr"
        Me._curveLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_boldCurveLabel
        '
        Me._boldCurveLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._boldCurveLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boldCurveLabel.Location = New System.Drawing.Point(280, 0)
        Me._boldCurveLabel.Name = "_boldCurveLabel"
        Me._boldCurveLabel.Size = New System.Drawing.Size(44, 24)
        Me._boldCurveLabel.TabIndex = 7
        Me._boldCurveLabel.Text = "Curve:"
        Me._boldCurveLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_temperatureLabel
        '
        Me._temperatureLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._temperatureLabel.Location = New System.Drawing.Point(246, 0)
        Me._temperatureLabel.Name = "_temperatureLabel"
        Me._temperatureLabel.Size = New System.Drawing.Size(34, 24)
        Me._temperatureLabel.TabIndex = 1
        Me._temperatureLabel.Text = "ZX °C"
        Me._temperatureLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_boldTemperatureLabel
        '
        Me._boldTemperatureLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._boldTemperatureLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boldTemperatureLabel.Location = New System.Drawing.Point(162, 0)
        Me._boldTemperatureLabel.Name = "_boldTemperatureLabel"
        Me._boldTemperatureLabel.Size = New System.Drawing.Size(84, 24)
        Me._boldTemperatureLabel.TabIndex = 6
        Me._boldTemperatureLabel.Text = "Temperature:"
        Me._boldTemperatureLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_sampleLabel
        '
        Me._sampleLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._sampleLabel.Location = New System.Drawing.Point(52, 0)
        Me._sampleLabel.Name = "_sampleLabel"
        Me._sampleLabel.Size = New System.Drawing.Size(110, 24)
        Me._sampleLabel.TabIndex = 8
        Me._sampleLabel.Text = "Sample Name"
        Me._sampleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_boldSampleLabel
        '
        Me._boldSampleLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._boldSampleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._boldSampleLabel.Location = New System.Drawing.Point(0, 0)
        Me._boldSampleLabel.Name = "_boldSampleLabel"
        Me._boldSampleLabel.Size = New System.Drawing.Size(52, 24)
        Me._boldSampleLabel.TabIndex = 0
        Me._boldSampleLabel.Text = "Sample:"
        Me._boldSampleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'KineticsAffinityResultsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me._bottomPanel)
        Me.Name = "KineticsAffinityResultsForm"
        Me._fitsPanel.ResumeLayout(False)
        Me._fitsComboPanel.ResumeLayout(False)
        Me._componentsPanel.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
