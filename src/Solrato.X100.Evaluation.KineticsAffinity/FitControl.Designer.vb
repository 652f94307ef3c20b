<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FitControl
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents _chart As KinChartControl
    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents _qcTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _reportTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _reportGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _residualsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _residualsChart As KinChartControl
    Friend WithEvents _parametersTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _parametersGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _qcResultControl4 As QCResultControl
    Friend WithEvents _qcResultControl3 As QCResultControl
    Friend WithEvents _qcResultControl2 As QCResultControl
    Friend WithEvents _qcResultControl1 As QCResultControl
    Friend WithEvents _qcResultControl0 As QCResultControl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._chart = New Solrato.X100.Evaluation.KineticsAffinity.KinChartControl
        Me._tabControl = New System.Windows.Forms.TabControl
        Me._qcTabPage = New System.Windows.Forms.TabPage
        Me._qcResultControl4 = New Solrato.X100.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl3 = New Solrato.X100.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl2 = New Solrato.X100.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl1 = New Solrato.X100.Evaluation.KineticsAffinity.QCResultControl
        Me._qcResultControl0 = New Solrato.X100.Evaluation.KineticsAffinity.QCResultControl
        Me._reportTabPage = New System.Windows.Forms.TabPage
        Me._reportGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._residualsTabPage = New System.Windows.Forms.TabPage
        Me._residualsChart = New Solrato.X100.Evaluation.KineticsAffinity.KinChartControl
        Me._parametersTabPage = New System.Windows.Forms.TabPage
        Me._parametersGrid = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._tabControl.SuspendLayout()
        Me._qcTabPage.SuspendLayout()
        Me._reportTabPage.SuspendLayout()
        CType(Me._reportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._residualsTabPage.SuspendLayout()
        Me._parametersTabPage.SuspendLayout()
        CType(Me._parametersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(654, 199)
        Me._chart.TabIndex = 1
        '
        '_tabControl
        '
        Me._tabControl.Controls.Add(Me._qcTabPage)
        Me._tabControl.Controls.Add(Me._reportTabPage)
        Me._tabControl.Controls.Add(Me._residualsTabPage)
        Me._tabControl.Controls.Add(Me._parametersTabPage)
        Me._tabControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._tabControl.Location = New System.Drawing.Point(0, 205)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(654, 203)
        Me._tabControl.TabIndex = 2
        '
        '_qcTabPage
        '
        Me._qcTabPage.AutoScroll = True
        Me._qcTabPage.Controls.Add(Me._qcResultControl4)
        Me._qcTabPage.Controls.Add(Me._qcResultControl3)
        Me._qcTabPage.Controls.Add(Me._qcResultControl2)
        Me._qcTabPage.Controls.Add(Me._qcResultControl1)
        Me._qcTabPage.Controls.Add(Me._qcResultControl0)
        Me._qcTabPage.Location = New System.Drawing.Point(4, 22)
        Me._qcTabPage.Name = "_qcTabPage"
        Me._qcTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._qcTabPage.Size = New System.Drawing.Size(646, 177)
        Me._qcTabPage.TabIndex = 0
        Me._qcTabPage.Text = "Quality Control"
        Me._qcTabPage.UseVisualStyleBackColor = True
        '
        '_qcResultControl4
        '
        Me._qcResultControl4.BottomLine = True
        Me._qcResultControl4.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl4.Location = New System.Drawing.Point(3, 123)
        Me._qcResultControl4.Name = "_qcResultControl4"
        Me._qcResultControl4.Size = New System.Drawing.Size(640, 30)
        Me._qcResultControl4.TabIndex = 4
        '
        '_qcResultControl3
        '
        Me._qcResultControl3.BottomLine = False
        Me._qcResultControl3.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl3.Location = New System.Drawing.Point(3, 93)
        Me._qcResultControl3.Name = "_qcResultControl3"
        Me._qcResultControl3.Size = New System.Drawing.Size(640, 30)
        Me._qcResultControl3.TabIndex = 3
        '
        '_qcResultControl2
        '
        Me._qcResultControl2.BottomLine = False
        Me._qcResultControl2.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl2.Location = New System.Drawing.Point(3, 63)
        Me._qcResultControl2.Name = "_qcResultControl2"
        Me._qcResultControl2.Size = New System.Drawing.Size(640, 30)
        Me._qcResultControl2.TabIndex = 2
        '
        '_qcResultControl1
        '
        Me._qcResultControl1.BottomLine = False
        Me._qcResultControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl1.Location = New System.Drawing.Point(3, 33)
        Me._qcResultControl1.Name = "_qcResultControl1"
        Me._qcResultControl1.Size = New System.Drawing.Size(640, 30)
        Me._qcResultControl1.TabIndex = 1
        '
        '_qcResultControl0
        '
        Me._qcResultControl0.BottomLine = False
        Me._qcResultControl0.Dock = System.Windows.Forms.DockStyle.Top
        Me._qcResultControl0.Location = New System.Drawing.Point(3, 3)
        Me._qcResultControl0.Name = "_qcResultControl0"
        Me._qcResultControl0.Size = New System.Drawing.Size(640, 30)
        Me._qcResultControl0.TabIndex = 0
        '
        '_reportTabPage
        '
        Me._reportTabPage.Controls.Add(Me._reportGrid)
        Me._reportTabPage.Location = New System.Drawing.Point(4, 22)
        Me._reportTabPage.Name = "_reportTabPage"
        Me._reportTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._reportTabPage.Size = New System.Drawing.Size(646, 177)
        Me._reportTabPage.TabIndex = 1
        Me._reportTabPage.Text = "Report"
        Me._reportTabPage.UseVisualStyleBackColor = True
        '
        '_reportGrid
        '
        Me._reportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._reportGrid.Location = New System.Drawing.Point(3, 3)
        Me._reportGrid.Name = "_reportGrid"
        Me._reportGrid.SerializeCellsBehavior = CType(2, Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior)
        Me._reportGrid.Size = New System.Drawing.Size(640, 171)
        Me._reportGrid.SmartSizeBox = False
        Me._reportGrid.TabIndex = 0
        Me._reportGrid.Text = "GridControl1"
        '
        '_residualsTabPage
        '
        Me._residualsTabPage.Controls.Add(Me._residualsChart)
        Me._residualsTabPage.Location = New System.Drawing.Point(4, 22)
        Me._residualsTabPage.Name = "_residualsTabPage"
        Me._residualsTabPage.Size = New System.Drawing.Size(646, 177)
        Me._residualsTabPage.TabIndex = 2
        Me._residualsTabPage.Text = "Residuals"
        Me._residualsTabPage.UseVisualStyleBackColor = True
        '
        '_residualsChart
        '
        Me._residualsChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._residualsChart.Location = New System.Drawing.Point(0, 0)
        Me._residualsChart.Name = "_residualsChart"
        Me._residualsChart.Size = New System.Drawing.Size(646, 177)
        Me._residualsChart.TabIndex = 0
        '
        '_parametersTabPage
        '
        Me._parametersTabPage.Controls.Add(Me._parametersGrid)
        Me._parametersTabPage.Location = New System.Drawing.Point(4, 22)
        Me._parametersTabPage.Name = "_parametersTabPage"
        Me._parametersTabPage.Size = New System.Drawing.Size(646, 177)
        Me._parametersTabPage.TabIndex = 3
        Me._parametersTabPage.Text = "Parameters"
        Me._parametersTabPage.UseVisualStyleBackColor = True
        '
        '_parametersGrid
        '
        Me._parametersGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._parametersGrid.Location = New System.Drawing.Point(0, 0)
        Me._parametersGrid.Name = "_parametersGrid"
        Me._parametersGrid.SerializeCellsBehavior = CType(2, Syncfusion.Windows.Forms.Grid.GridSerializeCellsBehavior)
        Me._parametersGrid.Size = New System.Drawing.Size(646, 177)
        Me._parametersGrid.SmartSizeBox = False
        Me._parametersGrid.TabIndex = 0
        Me._parametersGrid.Text = "GridControl2"
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.Bottom
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._splitter.Location = New System.Drawing.Point(0, 199)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(654, 6)
        Me._splitter.TabIndex = 3
        Me._splitter.TabStop = False
        '
        'FitControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._chart)
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._tabControl)
        Me.Name = "FitControl"
        Me.Size = New System.Drawing.Size(654, 408)
        Me._tabControl.ResumeLayout(False)
        Me._qcTabPage.ResumeLayout(False)
        Me._reportTabPage.ResumeLayout(False)
        CType(Me._reportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._residualsTabPage.ResumeLayout(False)
        Me._parametersTabPage.ResumeLayout(False)
        CType(Me._parametersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
