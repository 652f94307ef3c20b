Partial Public Class KinChartControl

    Private components As System.ComponentModel.IContainer

    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents _chartPanel As System.Windows.Forms.Panel
    Private WithEvents _chart As AxBchartLib.AxBchart
    Friend WithEvents _zoomLockChk As System.Windows.Forms.CheckBox

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(KinChartControl))
        Me._chartPanel = New System.Windows.Forms.Panel()
        Me._chart = New AxBchartLib.AxBchart()
        Me._zoomLockChk = New System.Windows.Forms.CheckBox()
        Me._chartPanel.SuspendLayout()
        CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_chartPanel
        '
        Me._chartPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._chartPanel.Controls.Add(Me._zoomLockChk)
        Me._chartPanel.Controls.Add(Me._chart)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(0, 0)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(300, 200)
        Me._chartPanel.TabIndex = 0
        '
        '_chart
        '
        Me._chart.ContainingControl = Me
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(0, 0)
        Me._chart.Name = "_chart"
        Me._chart.OcxState = CType(resources.GetObject("_chart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._chart.Size = New System.Drawing.Size(298, 198)
        Me._chart.TabIndex = 0
        '
        '_zoomLockChk
        '
        Me._zoomLockChk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._zoomLockChk.BackColor = System.Drawing.Color.White
        Me._zoomLockChk.Location = New System.Drawing.Point(214, 8)
        Me._zoomLockChk.Name = "_zoomLockChk"
        Me._zoomLockChk.Size = New System.Drawing.Size(76, 20)
        Me._zoomLockChk.TabIndex = 1
        Me._zoomLockChk.Text = "Zoom lock"
        '
        'KinChartControl
        '
        Me.Controls.Add(Me._chartPanel)
        Me.Name = "KinChartControl"
        Me.Size = New System.Drawing.Size(300, 200)
        Me._chartPanel.ResumeLayout(False)
        CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
