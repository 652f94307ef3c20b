<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotOverviewControl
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
        Me._panel1 = New System.Windows.Forms.Panel
        Me._thumbnail = New Solrato.S200.Evaluation.KineticsAffinity.ThumbnailStandard
        Me._currEvalLabel = New System.Windows.Forms.Label
        Me._kakdChart = New Solrato.S200.Evaluation.KineticsAffinity.KaKdChartUserControl
        Me._kDChart = New Solrato.S200.Evaluation.KineticsAffinity.KDRankingPlotControl
        Me._noEvalSelectedLabel = New System.Windows.Forms.Label
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._panel2 = New System.Windows.Forms.Panel
        Me._table = New Solrato.S200.Evaluation.KineticsAffinity.SelectionViewUserControl
        Me._panel1.SuspendLayout()
        Me._panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_panel1
        '
        Me._panel1.Controls.Add(Me._thumbnail)
        Me._panel1.Controls.Add(Me._currEvalLabel)
        Me._panel1.Controls.Add(Me._kakdChart)
        Me._panel1.Controls.Add(Me._kDChart)
        Me._panel1.Controls.Add(Me._noEvalSelectedLabel)
        Me._panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me._panel1.Location = New System.Drawing.Point(0, 0)
        Me._panel1.Name = "_panel1"
        Me._panel1.Size = New System.Drawing.Size(665, 362)
        Me._panel1.TabIndex = 0
        '
        '_thumbnail
        '
        Me._thumbnail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._thumbnail.Fit = Nothing
        Me._thumbnail.Location = New System.Drawing.Point(363, 22)
        Me._thumbnail.Name = "_thumbnail"
        Me._thumbnail.Settings = Nothing
        Me._thumbnail.Size = New System.Drawing.Size(299, 324)
        Me._thumbnail.TabIndex = 2
        '
        '_currEvalLabel
        '
        Me._currEvalLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._currEvalLabel.AutoSize = True
        Me._currEvalLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._currEvalLabel.Location = New System.Drawing.Point(454, 6)
        Me._currEvalLabel.Name = "_currEvalLabel"
        Me._currEvalLabel.Size = New System.Drawing.Size(125, 13)
        Me._currEvalLabel.TabIndex = 1
        Me._currEvalLabel.Text = "Selected Evaluation:"
        '
        '_kakdChart
        '
        Me._kakdChart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._kakdChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._kakdChart.DisplayDataLabels = False
        Me._kakdChart.KinData = Nothing
        Me._kakdChart.Location = New System.Drawing.Point(6, 6)
        Me._kakdChart.Name = "_kakdChart"
        Me._kakdChart.PlotColumnSettings = Nothing
        Me._kakdChart.Size = New System.Drawing.Size(350, 350)
        Me._kakdChart.TabIndex = 0
        '
        '_kDChart
        '
        Me._kDChart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._kDChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._kDChart.DisplayDataLabels = False
        Me._kDChart.KinData = Nothing
        Me._kDChart.Location = New System.Drawing.Point(6, 6)
        Me._kDChart.Name = "_kDChart"
        Me._kDChart.PlotColumnSettings = Nothing
        Me._kDChart.Size = New System.Drawing.Size(350, 350)
        Me._kDChart.TabIndex = 0
        '
        '_noEvalSelectedLabel
        '
        Me._noEvalSelectedLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._noEvalSelectedLabel.AutoSize = True
        Me._noEvalSelectedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._noEvalSelectedLabel.Location = New System.Drawing.Point(438, 70)
        Me._noEvalSelectedLabel.Name = "_noEvalSelectedLabel"
        Me._noEvalSelectedLabel.Size = New System.Drawing.Size(149, 13)
        Me._noEvalSelectedLabel.TabIndex = 3
        Me._noEvalSelectedLabel.Text = "(No Evaluation Selected)"
        '
        '_splitter
        '
        Me._splitter.BorderStyle = Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border.Default
        Me._splitter.Dock = System.Windows.Forms.DockStyle.Top
        Me._splitter.Location = New System.Drawing.Point(0, 362)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(665, 6)
        Me._splitter.TabIndex = 1
        Me._splitter.TabStop = False
        '
        '_panel2
        '
        Me._panel2.Controls.Add(Me._table)
        Me._panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._panel2.Location = New System.Drawing.Point(0, 368)
        Me._panel2.Name = "_panel2"
        Me._panel2.Size = New System.Drawing.Size(665, 160)
        Me._panel2.TabIndex = 2
        '
        '_table
        '
        Me._table.Columns = Nothing
        Me._table.Dock = System.Windows.Forms.DockStyle.Fill
        Me._table.IsKaKd = True
        Me._table.IsKd = False
        Me._table.KinData = Nothing
        Me._table.Location = New System.Drawing.Point(0, 0)
        Me._table.Name = "_table"
        Me._table.Size = New System.Drawing.Size(665, 160)
        Me._table.TabIndex = 0
        '
        'KaKdForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._panel2)
        Me.Controls.Add(Me._splitter)
        Me.Controls.Add(Me._panel1)
        Me.Name = "KaKdForm"
        Me.Size = New System.Drawing.Size(665, 528)
        Me._panel1.ResumeLayout(False)
        Me._panel1.PerformLayout()
        Me._panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents _panel1 As System.Windows.Forms.Panel
    Protected WithEvents _kakdChart As Evaluation.KineticsAffinity.KaKdChartUserControl
    Protected WithEvents _kDChart As Evaluation.KineticsAffinity.KDRankingPlotControl
    Protected WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Protected WithEvents _table As Evaluation.KineticsAffinity.SelectionViewUserControl
    Protected WithEvents _noEvalSelectedLabel As System.Windows.Forms.Label
    Protected WithEvents _currEvalLabel As System.Windows.Forms.Label
    Protected WithEvents _thumbnail As Solrato.S200.Evaluation.KineticsAffinity.ThumbnailStandard
    Protected WithEvents _panel2 As System.Windows.Forms.Panel

End Class
