Partial Class EvaluationRangeControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents _lowerPanel As System.Windows.Forms.Panel
    Friend WithEvents _chart As ConcChartControl
    Friend WithEvents _viewSampleSeriesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _allSamplesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _singleSampleSeriesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _undoBtn As System.Windows.Forms.Button
    Friend WithEvents _removeSelectionBtn As System.Windows.Forms.Button
    Friend WithEvents _upperPanel As System.Windows.Forms.Panel
    Friend WithEvents _seriesSelectBox As SeriesSelectBox
    Friend WithEvents _cutRangesGroupBox As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._lowerPanel = New System.Windows.Forms.Panel
        Me._chart = New ConcChartControl
        Me._viewSampleSeriesGroupBox = New System.Windows.Forms.GroupBox
        Me._seriesSelectBox = New SeriesSelectBox
        Me._allSamplesRadioButton = New System.Windows.Forms.RadioButton
        Me._singleSampleSeriesRadioButton = New System.Windows.Forms.RadioButton
        Me._buttonPanel = New System.Windows.Forms.Panel
        Me._undoBtn = New System.Windows.Forms.Button
        Me._removeSelectionBtn = New System.Windows.Forms.Button
        Me._upperPanel = New System.Windows.Forms.Panel
        Me._cutRangesGroupBox = New System.Windows.Forms.GroupBox
        Me._lowerPanel.SuspendLayout()
        Me._viewSampleSeriesGroupBox.SuspendLayout()
        Me._buttonPanel.SuspendLayout()
        Me._upperPanel.SuspendLayout()
        Me._cutRangesGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_lowerPanel
        '
        Me._lowerPanel.Controls.Add(Me._chart)
        Me._lowerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lowerPanel.Location = New System.Drawing.Point(0, 108)
        Me._lowerPanel.Name = "_lowerPanel"
        Me._lowerPanel.Size = New System.Drawing.Size(821, 444)
        Me._lowerPanel.TabIndex = 8
        '
        '_chart
        '
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(821, 444)
        Me._chart.TabIndex = 0
        '
        '_viewSampleSeriesGroupBox
        '
        Me._viewSampleSeriesGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._viewSampleSeriesGroupBox.Controls.Add(Me._seriesSelectBox)
        Me._viewSampleSeriesGroupBox.Controls.Add(Me._allSamplesRadioButton)
        Me._viewSampleSeriesGroupBox.Controls.Add(Me._singleSampleSeriesRadioButton)
        Me._viewSampleSeriesGroupBox.Location = New System.Drawing.Point(3, 3)
        Me._viewSampleSeriesGroupBox.Name = "_viewSampleSeriesGroupBox"
        Me._viewSampleSeriesGroupBox.Size = New System.Drawing.Size(543, 98)
        Me._viewSampleSeriesGroupBox.TabIndex = 0
        Me._viewSampleSeriesGroupBox.TabStop = False
        Me._viewSampleSeriesGroupBox.Text = "Sample series"
        '
        '_seriesSelectBox
        '
        Me._seriesSelectBox.Location = New System.Drawing.Point(36, 68)
        Me._seriesSelectBox.Name = "_seriesSelectBox"
        Me._seriesSelectBox.Size = New System.Drawing.Size(300, 24)
        Me._seriesSelectBox.TabIndex = 2
        '
        '_allSamplesRadioButton
        '
        Me._allSamplesRadioButton.AutoSize = True
        Me._allSamplesRadioButton.Location = New System.Drawing.Point(17, 19)
        Me._allSamplesRadioButton.Name = "_allSamplesRadioButton"
        Me._allSamplesRadioButton.Size = New System.Drawing.Size(77, 17)
        Me._allSamplesRadioButton.TabIndex = 0
        Me._allSamplesRadioButton.TabStop = True
        Me._allSamplesRadioButton.Text = "&All samples"
        Me._allSamplesRadioButton.UseVisualStyleBackColor = True
        '
        '_singleSampleSeriesRadioButton
        '
        Me._singleSampleSeriesRadioButton.AutoSize = True
        Me._singleSampleSeriesRadioButton.Location = New System.Drawing.Point(17, 45)
        Me._singleSampleSeriesRadioButton.Name = "_singleSampleSeriesRadioButton"
        Me._singleSampleSeriesRadioButton.Size = New System.Drawing.Size(90, 17)
        Me._singleSampleSeriesRadioButton.TabIndex = 1
        Me._singleSampleSeriesRadioButton.TabStop = True
        Me._singleSampleSeriesRadioButton.Text = "&Sample series"
        Me._singleSampleSeriesRadioButton.UseVisualStyleBackColor = True
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._undoBtn)
        Me._buttonPanel.Controls.Add(Me._removeSelectionBtn)
        Me._buttonPanel.Location = New System.Drawing.Point(6, 65)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(250, 27)
        Me._buttonPanel.TabIndex = 8
        '
        '_undoBtn
        '
        Me._undoBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._undoBtn.Location = New System.Drawing.Point(167, 2)
        Me._undoBtn.Name = "_undoBtn"
        Me._undoBtn.Size = New System.Drawing.Size(80, 24)
        Me._undoBtn.TabIndex = 5
        Me._undoBtn.Text = "Undo"
        '
        '_removeSelectionBtn
        '
        Me._removeSelectionBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._removeSelectionBtn.Location = New System.Drawing.Point(3, 2)
        Me._removeSelectionBtn.Name = "_removeSelectionBtn"
        Me._removeSelectionBtn.Size = New System.Drawing.Size(120, 24)
        Me._removeSelectionBtn.TabIndex = 4
        Me._removeSelectionBtn.Text = "Remove Selection"
        '
        '_upperPanel
        '
        Me._upperPanel.Controls.Add(Me._cutRangesGroupBox)
        Me._upperPanel.Controls.Add(Me._viewSampleSeriesGroupBox)
        Me._upperPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._upperPanel.Location = New System.Drawing.Point(0, 0)
        Me._upperPanel.MinimumSize = New System.Drawing.Size(0, 90)
        Me._upperPanel.Name = "_upperPanel"
        Me._upperPanel.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me._upperPanel.Size = New System.Drawing.Size(821, 108)
        Me._upperPanel.TabIndex = 1
        '
        '_cutRangesGroupBox
        '
        Me._cutRangesGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cutRangesGroupBox.Controls.Add(Me._buttonPanel)
        Me._cutRangesGroupBox.Location = New System.Drawing.Point(552, 3)
        Me._cutRangesGroupBox.Name = "_cutRangesGroupBox"
        Me._cutRangesGroupBox.Size = New System.Drawing.Size(266, 98)
        Me._cutRangesGroupBox.TabIndex = 9
        Me._cutRangesGroupBox.TabStop = False
        Me._cutRangesGroupBox.Text = "Cut range"
        '
        'EvaluationRangeControl
        '
        Me.Controls.Add(Me._lowerPanel)
        Me.Controls.Add(Me._upperPanel)
        Me.Name = "DataSelectionControl"
        Me.Size = New System.Drawing.Size(821, 552)
        Me._lowerPanel.ResumeLayout(False)
        Me._viewSampleSeriesGroupBox.ResumeLayout(False)
        Me._viewSampleSeriesGroupBox.PerformLayout()
        Me._buttonPanel.ResumeLayout(False)
        Me._upperPanel.ResumeLayout(False)
        Me._cutRangesGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
