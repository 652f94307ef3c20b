Partial Class PreviewControl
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PreviewControl))
        Me._imageList = New System.Windows.Forms.ImageList(Me.components)
        Me._listLabelViewerControl = New combit.ListLabel14.ListLabelPreviewControl
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me._homeToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._previousToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._pageOfToolStripTextBox = New System.Windows.Forms.ToolStripTextBox
        Me._nextToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._endToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me._printToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me._zoomInToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._zoomOutToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._zoomResetToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me._closeToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_imageList
        '
        Me._imageList.ImageStream = CType(resources.GetObject("_imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._imageList.TransparentColor = System.Drawing.Color.Red
        Me._imageList.Images.SetKeyName(0, "")
        Me._imageList.Images.SetKeyName(1, "")
        Me._imageList.Images.SetKeyName(2, "")
        Me._imageList.Images.SetKeyName(3, "")
        Me._imageList.Images.SetKeyName(4, "")
        Me._imageList.Images.SetKeyName(5, "")
        Me._imageList.Images.SetKeyName(6, "")
        Me._imageList.Images.SetKeyName(7, "")
        Me._imageList.Images.SetKeyName(8, "")
        '
        '_listLabelViewerControl
        '
        Me._listLabelViewerControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._listLabelViewerControl.BackColor = System.Drawing.SystemColors.Control
        Me._listLabelViewerControl.CurrentPage = 0
        Me._listLabelViewerControl.ForceReadOnly = False
        Me._listLabelViewerControl.Location = New System.Drawing.Point(0, 28)
        Me._listLabelViewerControl.Name = "_listLabelViewerControl"
        Me._listLabelViewerControl.ShowToolbar = False
        Me._listLabelViewerControl.Size = New System.Drawing.Size(440, 168)
        Me._listLabelViewerControl.SlideshowMode = False
        Me._listLabelViewerControl.TabIndex = 13
        Me._listLabelViewerControl.ToolbarButtons.Exit = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.GotoFirst = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.GotoLast = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.GotoNext = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.GotoPrev = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.PageRange = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.PrintAllPages = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.PrintCurrentPage = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.PrintToFax = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.SaveAs = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.SendTo = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.SlideshowMode = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.ZoomCombo = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.ZoomReset = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.ZoomRevert = CType(1, combit.ListLabel14.LlButtonState)
        Me._listLabelViewerControl.ToolbarButtons.ZoomTimes2 = CType(1, combit.ListLabel14.LlButtonState)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._homeToolStripButton, Me._previousToolStripButton, Me._pageOfToolStripTextBox, Me._nextToolStripButton, Me._endToolStripButton, Me.ToolStripSeparator1, Me._printToolStripButton, Me.ToolStripSeparator2, Me._zoomInToolStripButton, Me._zoomOutToolStripButton, Me._zoomResetToolStripButton, Me.ToolStripSeparator3, Me._closeToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(440, 25)
        Me.ToolStrip1.TabIndex = 14
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        '_homeToolStripButton
        '
        Me._homeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._homeToolStripButton.Image = CType(resources.GetObject("_homeToolStripButton.Image"), System.Drawing.Image)
        Me._homeToolStripButton.ImageTransparentColor = System.Drawing.Color.Red
        Me._homeToolStripButton.Name = "_homeToolStripButton"
        Me._homeToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me._homeToolStripButton.ToolTipText = "First page"
        '
        '_previousToolStripButton
        '
        Me._previousToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._previousToolStripButton.Image = CType(resources.GetObject("_previousToolStripButton.Image"), System.Drawing.Image)
        Me._previousToolStripButton.ImageTransparentColor = System.Drawing.Color.Red
        Me._previousToolStripButton.Name = "_previousToolStripButton"
        Me._previousToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me._previousToolStripButton.ToolTipText = "Previous page"
        '
        '_pageOfToolStripTextBox
        '
        Me._pageOfToolStripTextBox.Name = "_pageOfToolStripTextBox"
        Me._pageOfToolStripTextBox.ReadOnly = True
        Me._pageOfToolStripTextBox.Size = New System.Drawing.Size(100, 25)
        '
        '_nextToolStripButton
        '
        Me._nextToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._nextToolStripButton.Image = CType(resources.GetObject("_nextToolStripButton.Image"), System.Drawing.Image)
        Me._nextToolStripButton.ImageTransparentColor = System.Drawing.Color.Red
        Me._nextToolStripButton.Name = "_nextToolStripButton"
        Me._nextToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me._nextToolStripButton.Text = "Next page"
        '
        '_endToolStripButton
        '
        Me._endToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._endToolStripButton.Image = CType(resources.GetObject("_endToolStripButton.Image"), System.Drawing.Image)
        Me._endToolStripButton.ImageTransparentColor = System.Drawing.Color.Red
        Me._endToolStripButton.Name = "_endToolStripButton"
        Me._endToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me._endToolStripButton.ToolTipText = "Last page"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        '_printToolStripButton
        '
        Me._printToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._printToolStripButton.Image = CType(resources.GetObject("_printToolStripButton.Image"), System.Drawing.Image)
        Me._printToolStripButton.ImageTransparentColor = System.Drawing.Color.Red
        Me._printToolStripButton.Name = "_printToolStripButton"
        Me._printToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me._printToolStripButton.Text = "Print on current printer"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        '_zoomInToolStripButton
        '
        Me._zoomInToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._zoomInToolStripButton.Image = CType(resources.GetObject("_zoomInToolStripButton.Image"), System.Drawing.Image)
        Me._zoomInToolStripButton.ImageTransparentColor = System.Drawing.Color.Red
        Me._zoomInToolStripButton.Name = "_zoomInToolStripButton"
        Me._zoomInToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me._zoomInToolStripButton.Text = "Zoom in"
        Me._zoomInToolStripButton.ToolTipText = "Zoom in"
        '
        '_zoomOutToolStripButton
        '
        Me._zoomOutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._zoomOutToolStripButton.Image = CType(resources.GetObject("_zoomOutToolStripButton.Image"), System.Drawing.Image)
        Me._zoomOutToolStripButton.ImageTransparentColor = System.Drawing.Color.Red
        Me._zoomOutToolStripButton.Name = "_zoomOutToolStripButton"
        Me._zoomOutToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me._zoomOutToolStripButton.Text = "Zoom out"
        '
        '_zoomResetToolStripButton
        '
        Me._zoomResetToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._zoomResetToolStripButton.Image = CType(resources.GetObject("_zoomResetToolStripButton.Image"), System.Drawing.Image)
        Me._zoomResetToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._zoomResetToolStripButton.Name = "_zoomResetToolStripButton"
        Me._zoomResetToolStripButton.Size = New System.Drawing.Size(26, 22)
        Me._zoomResetToolStripButton.Text = "1:1"
        Me._zoomResetToolStripButton.ToolTipText = "Default scale"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        '_closeToolStripButton
        '
        Me._closeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._closeToolStripButton.Image = CType(resources.GetObject("_closeToolStripButton.Image"), System.Drawing.Image)
        Me._closeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._closeToolStripButton.Name = "_closeToolStripButton"
        Me._closeToolStripButton.Size = New System.Drawing.Size(40, 19)
        Me._closeToolStripButton.Text = "&Close"
        '
        'PreviewControl
        '
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me._listLabelViewerControl)
        Me.Name = "PreviewControl"
        Me.Size = New System.Drawing.Size(440, 224)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents _imageList As System.Windows.Forms.ImageList
    Friend WithEvents _listLabelViewerControl As combit.ListLabel14.ListLabelPreviewControl
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents _homeToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _previousToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _pageOfToolStripTextBox As System.Windows.Forms.ToolStripTextBox
    Private WithEvents _nextToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _endToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _printToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _zoomInToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _zoomOutToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents _zoomResetToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents _closeToolStripButton As System.Windows.Forms.ToolStripButton

End Class
