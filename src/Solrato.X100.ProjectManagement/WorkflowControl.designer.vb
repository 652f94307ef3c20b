<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
            If _workflow IsNot Nothing Then
                _workflow = Nothing
            End If
            If _assayOverviewControl IsNot Nothing Then
                _assayOverviewControl.Dispose()
                _assayOverviewControl = Nothing
            End If
            If _arrowBrush IsNot Nothing Then
                _arrowBrush.Dispose()
                _arrowBrush = Nothing
            End If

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkflowControl))
        Me._imageList = New System.Windows.Forms.ImageList(Me.components)
        Me._flowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.SuspendLayout()
        '
        '_imageList
        '
        Me._imageList.ImageStream = CType(resources.GetObject("_imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._imageList.TransparentColor = System.Drawing.Color.Transparent
        Me._imageList.Images.SetKeyName(0, "user.ico")
        '
        '_flowLayoutPanel
        '
        Me._flowLayoutPanel.AutoScroll = True
        Me._flowLayoutPanel.AutoSize = True
        Me._flowLayoutPanel.BackColor = System.Drawing.SystemColors.Control
        Me._flowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._flowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me._flowLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._flowLayoutPanel.Name = "_flowLayoutPanel"
        Me._flowLayoutPanel.Size = New System.Drawing.Size(717, 573)
        Me._flowLayoutPanel.TabIndex = 1
        Me._flowLayoutPanel.WrapContents = False
        '
        'WorkflowControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._flowLayoutPanel)
        Me.Name = "WorkflowControl"
        Me.Size = New System.Drawing.Size(717, 573)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _imageList As System.Windows.Forms.ImageList
    Private WithEvents _flowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
End Class
