<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FitControl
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
        Me._chart = New KinChartControl()
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter()
        Me._resultAndParametersControl = New Solrato.S200.Evaluation.KineticsAffinity.ResultAndParametersControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._displayPanel = New System.Windows.Forms.Panel()
        Me._sensorgramsRadioButton = New System.Windows.Forms.RadioButton()
        Me._respVsConcRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me._displayPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(654, 156)
        Me._chart.TabIndex = 1
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.BottomBorder
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._splitter.Location = New System.Drawing.Point(0, 199)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(654, 6)
        Me._splitter.TabIndex = 3
        Me._splitter.TabStop = False
        '
        '_resultAndParametersControl
        '
        Me._resultAndParametersControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._resultAndParametersControl.Location = New System.Drawing.Point(0, 205)
        Me._resultAndParametersControl.Name = "_resultAndParametersControl"
        Me._resultAndParametersControl.SelectedIndex = 0
        Me._resultAndParametersControl.Size = New System.Drawing.Size(654, 203)
        Me._resultAndParametersControl.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._chart)
        Me.Panel1.Controls.Add(Me._displayPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(654, 199)
        Me.Panel1.TabIndex = 4
        '
        '_displayPanel
        '
        Me._displayPanel.Controls.Add(Me._sensorgramsRadioButton)
        Me._displayPanel.Controls.Add(Me._respVsConcRadioButton)
        Me._displayPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._displayPanel.Location = New System.Drawing.Point(0, 156)
        Me._displayPanel.Name = "_displayPanel"
        Me._displayPanel.Size = New System.Drawing.Size(654, 43)
        Me._displayPanel.TabIndex = 2
        Me._displayPanel.Visible = False
        '
        '_sensorgramsRadioButton
        '
        Me._sensorgramsRadioButton.AutoSize = True
        Me._sensorgramsRadioButton.Location = New System.Drawing.Point(7, 22)
        Me._sensorgramsRadioButton.Name = "_sensorgramsRadioButton"
        Me._sensorgramsRadioButton.Size = New System.Drawing.Size(123, 17)
        Me._sensorgramsRadioButton.TabIndex = 1
        Me._sensorgramsRadioButton.TabStop = True
        Me._sensorgramsRadioButton.Text = "Display Sensorgrams"
        Me._sensorgramsRadioButton.UseVisualStyleBackColor = True
        '
        '_respVsConcRadioButton
        '
        Me._respVsConcRadioButton.AutoSize = True
        Me._respVsConcRadioButton.Location = New System.Drawing.Point(7, 3)
        Me._respVsConcRadioButton.Name = "_respVsConcRadioButton"
        Me._respVsConcRadioButton.Size = New System.Drawing.Size(129, 17)
        Me._respVsConcRadioButton.TabIndex = 0
        Me._respVsConcRadioButton.TabStop = True
        Me._respVsConcRadioButton.Text = "Display Resp vs Conc"
        Me._respVsConcRadioButton.UseVisualStyleBackColor = True
        '
        'FitControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._resultAndParametersControl)
        Me.Name = "FitControl"
        Me.Size = New System.Drawing.Size(654, 408)
        Me.Panel1.ResumeLayout(False)
        Me._displayPanel.ResumeLayout(False)
        Me._displayPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _chart As KinChartControl
    Friend WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _resultAndParametersControl As ResultAndParametersControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents _displayPanel As System.Windows.Forms.Panel
    Private WithEvents _respVsConcRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _sensorgramsRadioButton As System.Windows.Forms.RadioButton

End Class
