Partial Class ShowSensorgramForm

#Region " Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private WithEvents _chartPanel As System.Windows.Forms.Panel
    Private WithEvents _buttonPanel As System.Windows.Forms.Panel
    Private WithEvents _helpButton As System.Windows.Forms.Button
    Private WithEvents _closeButton As System.Windows.Forms.Button
    Private WithEvents _chart As AxBchartLib.AxBchart

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ShowSensorgramForm))
        Me._chartPanel = New System.Windows.Forms.Panel()
        Me._chart = New AxBchartLib.AxBchart()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._chartPanel.SuspendLayout()
        CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._buttonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_chartPanel
        '
        Me._chartPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._chartPanel.Controls.Add(Me._chart)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(3, 3)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(786, 538)
        Me._chartPanel.TabIndex = 0
        '
        '_chart
        '
        Me._chart.ContainingControl = Me
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.OcxState = CType(resources.GetObject("_chart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._chart.Size = New System.Drawing.Size(784, 536)
        Me._chart.TabIndex = 0
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._closeButton)
        Me._buttonPanel.Controls.Add(Me._helpButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(3, 541)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(786, 29)
        Me._buttonPanel.TabIndex = 1
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(706, 5)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(80, 24)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "Close"
        '
        '_helpButton
        '
        Me._helpButton.Location = New System.Drawing.Point(0, 5)
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Size = New System.Drawing.Size(80, 24)
        Me._helpButton.TabIndex = 0
        Me._helpButton.Text = "Help"
        '
        'ShowSensorgramForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me._chartPanel)
        Me.Controls.Add(Me._buttonPanel)
        Me.DockPadding.All = 3
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ShowSensorgramForm"
        Me.ShowInTaskbar = False
        Me.Text = "ShowSensorgramForm"
        Me._chartPanel.ResumeLayout(False)
        CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me._buttonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
