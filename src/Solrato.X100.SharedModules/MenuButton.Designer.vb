Partial Class MenuButton
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    '''		Clean up any resources being used.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (components IsNot Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
        _disposed = True
    End Sub

    'Required by the Windows Form Designer 
    Private components As System.ComponentModel.IContainer

    '
    ' Required method for Designer support - do not modify
    ' the contents of this method with the code editor.
    '
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MenuButton))
        Me._arrowImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._radioButton = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        '_arrowImageList
        '
        Me._arrowImageList.ImageSize = New System.Drawing.Size(11, 7)
        Me._arrowImageList.ImageStream = CType(resources.GetObject("_arrowImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._arrowImageList.TransparentColor = System.Drawing.Color.Lime
        '
        '_radioButton
        '
        Me._radioButton.Appearance = System.Windows.Forms.Appearance.Button
        Me._radioButton.AutoCheck = False
        Me._radioButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me._radioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._radioButton.ImageIndex = 0
        Me._radioButton.ImageList = Me._arrowImageList
        Me._radioButton.Location = New System.Drawing.Point(0, 0)
        Me._radioButton.Name = "_radioButton"
        Me._radioButton.Size = New System.Drawing.Size(75, 23)
        Me._radioButton.TabIndex = 0
        Me._radioButton.Text = "MenuButton"
        Me._radioButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MenuButton
        '
        Me.Controls.Add(Me._radioButton)
        Me.Name = "MenuButton"
        Me.Size = New System.Drawing.Size(75, 23)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _arrowImageList As System.Windows.Forms.ImageList
    Friend WithEvents _radioButton As System.Windows.Forms.RadioButton

End Class
