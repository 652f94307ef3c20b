Imports Solrato.X100.Evaluation.Shared

Partial Class PlotWindow

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents _cycleTypesItemPreviousNext As ItemPreviousNext
    Friend WithEvents _curveNamesItemPreviousNext As ItemPreviousNext
    Friend WithEvents _variableValuesItemPreviousNext As ItemPreviousNext
    Friend WithEvents _parameterGridControl As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _toolMenuButton As SharedModules.MenuButton
    Friend WithEvents _itemPreviousNextPanel As System.Windows.Forms.Panel
    Friend WithEvents _mainPanel As System.Windows.Forms.Panel
    Friend WithEvents _leftPanel As System.Windows.Forms.Panel
    Friend WithEvents _horizontalSplitter As SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _verticalSplitter As SharedModules.Splitter.SolratoSplitter
    Friend WithEvents _zoomLockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _bchart As AxBchartLib.AxBchart
    Friend WithEvents _chartPanel As System.Windows.Forms.Panel
    Private WithEvents _valueGridControl As Syncfusion.Windows.Forms.Grid.GridControl
    'NOTE:
    'The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PlotWindow))
        Me._itemPreviousNextPanel = New System.Windows.Forms.Panel
        Me._toolMenuButton = New SharedModules.MenuButton
        Me._variableValuesItemPreviousNext = New ItemPreviousNext
        Me._cycleTypesItemPreviousNext = New ItemPreviousNext
        Me._curveNamesItemPreviousNext = New ItemPreviousNext
        Me._mainPanel = New System.Windows.Forms.Panel
        Me._leftPanel = New System.Windows.Forms.Panel
        Me._chartPanel = New System.Windows.Forms.Panel
        Me._zoomLockCheckBox = New System.Windows.Forms.CheckBox
        Me._bchart = New AxBchartLib.AxBchart
        Me._horizontalSplitter = New SharedModules.Splitter.SolratoSplitter
        Me._parameterGridControl = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._verticalSplitter = New SharedModules.Splitter.SolratoSplitter
        Me._valueGridControl = New Syncfusion.Windows.Forms.Grid.GridControl
        Me._itemPreviousNextPanel.SuspendLayout()
        Me._mainPanel.SuspendLayout()
        Me._leftPanel.SuspendLayout()
        Me._chartPanel.SuspendLayout()
        CType(Me._bchart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._parameterGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._valueGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_itemPreviousNextPanel
        '
        Me._itemPreviousNextPanel.Controls.Add(Me._toolMenuButton)
        Me._itemPreviousNextPanel.Controls.Add(Me._variableValuesItemPreviousNext)
        Me._itemPreviousNextPanel.Controls.Add(Me._cycleTypesItemPreviousNext)
        Me._itemPreviousNextPanel.Controls.Add(Me._curveNamesItemPreviousNext)
        Me._itemPreviousNextPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._itemPreviousNextPanel.Location = New System.Drawing.Point(0, 0)
        Me._itemPreviousNextPanel.Name = "_itemPreviousNextPanel"
        Me._itemPreviousNextPanel.Size = New System.Drawing.Size(720, 24)
        Me._itemPreviousNextPanel.TabIndex = 3
        '
        '_toolMenuButton
        '
        Me._toolMenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._toolMenuButton.Caption = "Too&ls"
        Me._toolMenuButton.Location = New System.Drawing.Point(659, 0)
        Me._toolMenuButton.Menu = Nothing
        Me._toolMenuButton.Name = "_toolMenuButton"
        Me._toolMenuButton.Size = New System.Drawing.Size(60, 23)
        Me._toolMenuButton.TabIndex = 16
        '
        '_variableValuesItemPreviousNext
        '
        Me._variableValuesItemPreviousNext.Location = New System.Drawing.Point(432, 0)
        Me._variableValuesItemPreviousNext.Name = "_variableValuesItemPreviousNext"
        Me._variableValuesItemPreviousNext.Size = New System.Drawing.Size(208, 24)
        Me._variableValuesItemPreviousNext.TabIndex = 15
        '
        '_cycleTypesItemPreviousNext
        '
        Me._cycleTypesItemPreviousNext.Location = New System.Drawing.Point(216, 0)
        Me._cycleTypesItemPreviousNext.Name = "_cycleTypesItemPreviousNext"
        Me._cycleTypesItemPreviousNext.Size = New System.Drawing.Size(216, 24)
        Me._cycleTypesItemPreviousNext.TabIndex = 4
        '
        '_curveNamesItemPreviousNext
        '
        Me._curveNamesItemPreviousNext.Location = New System.Drawing.Point(0, 0)
        Me._curveNamesItemPreviousNext.Name = "_curveNamesItemPreviousNext"
        Me._curveNamesItemPreviousNext.Size = New System.Drawing.Size(216, 24)
        Me._curveNamesItemPreviousNext.TabIndex = 3
        '
        '_mainPanel
        '
        Me._mainPanel.Controls.Add(Me._leftPanel)
        Me._mainPanel.Controls.Add(Me._verticalSplitter)
        Me._mainPanel.Controls.Add(Me._valueGridControl)
        Me._mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPanel.Location = New System.Drawing.Point(0, 24)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Size = New System.Drawing.Size(720, 469)
        Me._mainPanel.TabIndex = 18
        '
        '_leftPanel
        '
        Me._leftPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._leftPanel.Controls.Add(Me._chartPanel)
        Me._leftPanel.Controls.Add(Me._horizontalSplitter)
        Me._leftPanel.Controls.Add(Me._parameterGridControl)
        Me._leftPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._leftPanel.Location = New System.Drawing.Point(0, 0)
        Me._leftPanel.Name = "_leftPanel"
        Me._leftPanel.Size = New System.Drawing.Size(525, 469)
        Me._leftPanel.TabIndex = 20
        '
        '_chartPanel
        '
        Me._chartPanel.Controls.Add(Me._zoomLockCheckBox)
        Me._chartPanel.Controls.Add(Me._bchart)
        Me._chartPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chartPanel.Location = New System.Drawing.Point(0, 0)
        Me._chartPanel.Name = "_chartPanel"
        Me._chartPanel.Size = New System.Drawing.Size(523, 245)
        Me._chartPanel.TabIndex = 17
        '
        '_zoomLockCheckBox
        '
        Me._zoomLockCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._zoomLockCheckBox.BackColor = System.Drawing.SystemColors.Window
        Me._zoomLockCheckBox.Location = New System.Drawing.Point(440, 8)
        Me._zoomLockCheckBox.Name = "_zoomLockCheckBox"
        Me._zoomLockCheckBox.Size = New System.Drawing.Size(88, 16)
        Me._zoomLockCheckBox.TabIndex = 5
        Me._zoomLockCheckBox.Text = "&Zoom Lock"
        '
        '_bchart
        '
        Me._bchart.ContainingControl = Me
        Me._bchart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bchart.Location = New System.Drawing.Point(0, 0)
        Me._bchart.Name = "_bchart"
        Me._bchart.OcxState = CType(resources.GetObject("_bchart.OcxState"), System.Windows.Forms.AxHost.State)
        Me._bchart.Size = New System.Drawing.Size(523, 245)
        Me._bchart.TabIndex = 3
        '
        '_horizontalSplitter
        '
        Me._horizontalSplitter.BorderStyle = SharedModules.Splitter.SolratoSplitter.Border.none
        Me._horizontalSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._horizontalSplitter.Enabled = False
        Me._horizontalSplitter.Location = New System.Drawing.Point(0, 245)
        Me._horizontalSplitter.Name = "_horizontalSplitter"
        Me._horizontalSplitter.Size = New System.Drawing.Size(523, 6)
        Me._horizontalSplitter.TabIndex = 16
        Me._horizontalSplitter.TabStop = False
        '
        '_parameterGridControl
        '
        Me._parameterGridControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._parameterGridControl.Location = New System.Drawing.Point(0, 251)
        Me._parameterGridControl.Name = "_parameterGridControl"
        Me._parameterGridControl.Size = New System.Drawing.Size(523, 216)
        Me._parameterGridControl.SmartSizeBox = False
        Me._parameterGridControl.TabIndex = 15
        Me._parameterGridControl.Text = "GridControl1"
        '
        '_verticalSplitter
        '
        Me._verticalSplitter.BorderStyle = SharedModules.Splitter.SolratoSplitter.Border.none
        Me._verticalSplitter.Dock = System.Windows.Forms.DockStyle.Right
        Me._verticalSplitter.Location = New System.Drawing.Point(525, 0)
        Me._verticalSplitter.Name = "_verticalSplitter"
        Me._verticalSplitter.Size = New System.Drawing.Size(6, 469)
        Me._verticalSplitter.TabIndex = 19
        Me._verticalSplitter.TabStop = False
        '
        '_valueGridControl
        '
        Me._valueGridControl.Dock = System.Windows.Forms.DockStyle.Right
        Me._valueGridControl.Location = New System.Drawing.Point(531, 0)
        Me._valueGridControl.Name = "_valueGridControl"
        Me._valueGridControl.Size = New System.Drawing.Size(189, 469)
        Me._valueGridControl.SmartSizeBox = False
        Me._valueGridControl.TabIndex = 18
        Me._valueGridControl.Text = "GridControl1"
        '
        'PlotWindow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 493)
        Me.Controls.Add(Me._mainPanel)
        Me.Controls.Add(Me._itemPreviousNextPanel)
        Me.Name = "PlotWindow"
        Me._itemPreviousNextPanel.ResumeLayout(False)
        Me._mainPanel.ResumeLayout(False)
        Me._leftPanel.ResumeLayout(False)
        Me._chartPanel.ResumeLayout(False)
        CType(Me._bchart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._parameterGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._valueGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
