<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainScreeningControl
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
        Me._topPanel = New System.Windows.Forms.Panel
        Me._detailsPanel = New System.Windows.Forms.Panel
        Me._detailsSpacePanel = New System.Windows.Forms.Panel
        Me._detailsControl = New Solrato.S200.Evaluation.KineticsAffinity.DetailsControl
        Me._splitter = New Solrato.X100.SharedModules.Splitter.SolratoSplitter
        Me._masterPanel = New System.Windows.Forms.Panel
        Me._masterSpacePanel = New System.Windows.Forms.Panel
        Me._masterControl = New Solrato.S200.Evaluation.KineticsAffinity.MasterControl
        Me._topPanel.SuspendLayout()
        Me._detailsPanel.SuspendLayout()
        Me._detailsSpacePanel.SuspendLayout()
        Me._masterPanel.SuspendLayout()
        Me._masterSpacePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._detailsPanel)
        Me._topPanel.Controls.Add(Me._splitter)
        Me._topPanel.Controls.Add(Me._masterPanel)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(1008, 730)
        Me._topPanel.TabIndex = 1
        '
        '_detailsPanel
        '
        Me._detailsPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me._detailsPanel.Controls.Add(Me._detailsSpacePanel)
        Me._detailsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._detailsPanel.Location = New System.Drawing.Point(406, 0)
        Me._detailsPanel.Margin = New System.Windows.Forms.Padding(2)
        Me._detailsPanel.Name = "_detailsPanel"
        Me._detailsPanel.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me._detailsPanel.Size = New System.Drawing.Size(602, 730)
        Me._detailsPanel.TabIndex = 7
        '
        '_detailsSpacePanel
        '
        Me._detailsSpacePanel.BackColor = System.Drawing.SystemColors.Control
        Me._detailsSpacePanel.Controls.Add(Me._detailsControl)
        Me._detailsSpacePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._detailsSpacePanel.Location = New System.Drawing.Point(0, 2)
        Me._detailsSpacePanel.Name = "_detailsSpacePanel"
        Me._detailsSpacePanel.Padding = New System.Windows.Forms.Padding(3)
        Me._detailsSpacePanel.Size = New System.Drawing.Size(602, 726)
        Me._detailsSpacePanel.TabIndex = 4
        '
        '_detailsControl
        '
        Me._detailsControl.AdjustmentSettings = Nothing
        Me._detailsControl.BackColor = System.Drawing.SystemColors.Control
        Me._detailsControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._detailsControl.Location = New System.Drawing.Point(3, 3)
        Me._detailsControl.Mode = Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Undefined
        Me._detailsControl.Model = Nothing
        Me._detailsControl.Name = "_detailsControl"
        Me._detailsControl.Size = New System.Drawing.Size(596, 720)
        Me._detailsControl.TabIndex = 3
        Me._detailsControl.ViewMode = Solrato.S200.Evaluation.KineticsAffinity.ScreeningViewMode.Edit
        '
        '_splitter
        '
        Me._splitter.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me._splitter.BorderStyle = CType(0, Solrato.X100.SharedModules.Splitter.SolratoSplitter.Border)
        Me._splitter.Location = New System.Drawing.Point(400, 0)
        Me._splitter.Name = "_splitter"
        Me._splitter.Size = New System.Drawing.Size(6, 730)
        Me._splitter.TabIndex = 6
        Me._splitter.TabStop = False
        '
        '_masterPanel
        '
        Me._masterPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me._masterPanel.Controls.Add(Me._masterSpacePanel)
        Me._masterPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._masterPanel.Location = New System.Drawing.Point(0, 0)
        Me._masterPanel.Margin = New System.Windows.Forms.Padding(2)
        Me._masterPanel.Name = "_masterPanel"
        Me._masterPanel.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me._masterPanel.Size = New System.Drawing.Size(400, 730)
        Me._masterPanel.TabIndex = 5
        '
        '_masterSpacePanel
        '
        Me._masterSpacePanel.BackColor = System.Drawing.SystemColors.Control
        Me._masterSpacePanel.Controls.Add(Me._masterControl)
        Me._masterSpacePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._masterSpacePanel.Location = New System.Drawing.Point(0, 2)
        Me._masterSpacePanel.Name = "_masterSpacePanel"
        Me._masterSpacePanel.Padding = New System.Windows.Forms.Padding(3)
        Me._masterSpacePanel.Size = New System.Drawing.Size(400, 726)
        Me._masterSpacePanel.TabIndex = 5
        '
        '_masterControl
        '
        Me._masterControl.AdjustmentSettings = Nothing
        Me._masterControl.BackColor = System.Drawing.SystemColors.Control
        Me._masterControl.Columns = Nothing
        Me._masterControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._masterControl.KinData = Nothing
        Me._masterControl.Location = New System.Drawing.Point(3, 3)
        Me._masterControl.Mode = Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp.KineticsAffinityMode.Undefined
        Me._masterControl.Name = "_masterControl"
        Me._masterControl.Settings = Nothing
        Me._masterControl.Size = New System.Drawing.Size(394, 720)
        Me._masterControl.TabIndex = 4
        Me._masterControl.ViewMode = Solrato.S200.Evaluation.KineticsAffinity.ScreeningViewMode.Edit
        '
        'MainScreeningControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._topPanel)
        Me.Name = "MainScreeningControl"
        Me.Size = New System.Drawing.Size(1008, 730)
        Me._topPanel.ResumeLayout(False)
        Me._detailsPanel.ResumeLayout(False)
        Me._detailsSpacePanel.ResumeLayout(False)
        Me._masterPanel.ResumeLayout(False)
        Me._masterSpacePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents _detailsControl As DetailsControl
    Private WithEvents _topPanel As System.Windows.Forms.Panel
    Private WithEvents _masterControl As MasterControl
    Private WithEvents _detailsPanel As System.Windows.Forms.Panel
    Private WithEvents _splitter As Solrato.X100.SharedModules.Splitter.SolratoSplitter
    Private WithEvents _masterPanel As System.Windows.Forms.Panel
    Private WithEvents _masterSpacePanel As System.Windows.Forms.Panel
    Private WithEvents _detailsSpacePanel As System.Windows.Forms.Panel
End Class
