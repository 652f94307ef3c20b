Partial Class RankingScreeningControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager( _
            GetType(RankingScreeningControl))
        Me._tableScreeningControl = New Solrato.S200.Evaluation.KineticsAffinity.TableScreeningControl
        Me._kdRankingPlot = New Solrato.S200.Evaluation.KineticsAffinity.KDRankingPlotControl
        Me._kadkdRankingPlot = New Solrato.S200.Evaluation.KineticsAffinity.KaKdChartUserControl
        Me._chartHeader = New Solrato.S200.Evaluation.KineticsAffinity.HeaderControl
        Me._toolStrip = New System.Windows.Forms.ToolStrip
        Me._displaySettingsButton = New System.Windows.Forms.ToolStripButton
        Me._separatorPanel = New System.Windows.Forms.Panel
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_tableScreeningControl
        '
        Me._tableScreeningControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tableScreeningControl.Columns = Nothing
        Me._tableScreeningControl.KinData = Nothing
        Me._tableScreeningControl.Location = New System.Drawing.Point(3, 368)
        Me._tableScreeningControl.Mode = Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Undefined
        Me._tableScreeningControl.Name = "_tableScreeningControl"
        Me._tableScreeningControl.Settings = Nothing
        Me._tableScreeningControl.Size = New System.Drawing.Size(359, 125)
        Me._tableScreeningControl.TabIndex = 0
        Me._tableScreeningControl.ViewMode = Solrato.S200.Evaluation.KineticsAffinity.ScreeningViewMode.Edit
        '
        '_kdRankingPlot
        '
        Me._kdRankingPlot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._kdRankingPlot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._kdRankingPlot.DisplayDataLabels = False
        Me._kdRankingPlot.KinData = Nothing
        Me._kdRankingPlot.Location = New System.Drawing.Point(3, 63)
        Me._kdRankingPlot.Name = "kdRankingPlot"
        Me._kdRankingPlot.PlotColumnSettings = Nothing
        Me._kdRankingPlot.Size = New System.Drawing.Size(359, 300)
        Me._kdRankingPlot.TabIndex = 1
        '
        '_kadkdRankingPlot
        '
        Me._kadkdRankingPlot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._kadkdRankingPlot.BackColor = System.Drawing.Color.Red
        Me._kadkdRankingPlot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._kadkdRankingPlot.DisplayDataLabels = False
        Me._kadkdRankingPlot.KinData = Nothing
        Me._kadkdRankingPlot.Location = New System.Drawing.Point(3, 63)
        Me._kadkdRankingPlot.Name = "kadkdRankingPlot"
        Me._kadkdRankingPlot.PlotColumnSettings = Nothing
        Me._kadkdRankingPlot.Size = New System.Drawing.Size(359, 300)
        Me._kadkdRankingPlot.TabIndex = 1
        '
        '_chartHeader
        '
        Me._chartHeader.BackColor = System.Drawing.SystemColors.Control
        Me._chartHeader.Caption = "Chart"
        Me._chartHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me._chartHeader.IsExpanded = True
        Me._chartHeader.Location = New System.Drawing.Point(0, 25)
        Me._chartHeader.Name = "_chartHeader"
        Me._chartHeader.Size = New System.Drawing.Size(365, 32)
        Me._chartHeader.TabIndex = 2
        '
        '_toolStrip
        '
        Me._toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._displaySettingsButton})
        Me._toolStrip.Location = New System.Drawing.Point(0, 0)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(365, 25)
        Me._toolStrip.TabIndex = 3
        Me._toolStrip.Text = "ToolStrip"
        '
        '_displaySettingsButton
        '
        Me._displaySettingsButton.Image = CType(resources.GetObject("_displaySettingsButton.Image"), System.Drawing.Image)
        Me._displaySettingsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._displaySettingsButton.Name = "_displaySettingsButton"
        Me._displaySettingsButton.Size = New System.Drawing.Size(119, 22)
        Me._displaySettingsButton.Text = "Table Columns..."
        '
        '_separatorPanel
        '
        Me._separatorPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._separatorPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me._separatorPanel.Location = New System.Drawing.Point(0, 365)
        Me._separatorPanel.Name = "_separatorPanel"
        Me._separatorPanel.Size = New System.Drawing.Size(365, 2)
        Me._separatorPanel.TabIndex = 4
        '
        'RankingScreeningControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._separatorPanel)
        Me.Controls.Add(Me._chartHeader)
        Me.Controls.Add(Me._kdRankingPlot)
        Me.Controls.Add(Me._kadkdRankingPlot)
        Me.Controls.Add(Me._tableScreeningControl)
        Me.Controls.Add(Me._toolStrip)
        Me.Name = "RankingScreeningControl"
        Me.Size = New System.Drawing.Size(365, 499)
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _tableScreeningControl As Solrato.S200.Evaluation.KineticsAffinity.TableScreeningControl
    Private WithEvents _kdRankingPlot As KDRankingPlotControl
    Private WithEvents _kadkdRankingPlot As KaKdChartUserControl
    Private WithEvents _chartHeader As HeaderControl
    Private WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents _displaySettingsButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _separatorPanel As System.Windows.Forms.Panel

End Class
