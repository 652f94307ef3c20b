Namespace ExceptionManagement

    Partial Friend Class ExceptionDialogBox
        Inherits Solrato.Windows.Forms.CloseableBaseForm

        ''' <summary> 
        ''' Clean up any resources being used. 
        ''' </summary>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Required designer variable.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        Friend WithEvents _iconPictureBox As System.Windows.Forms.PictureBox

        ''' <summary> 
        ''' Required method for Designer support - do not modify 
        ''' the contents of this method with the code editor. 
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me._iconPictureBox = New System.Windows.Forms.PictureBox
            Me.SuspendLayout()
            '
            '_iconPictureBox
            '
            Me._iconPictureBox.Location = New System.Drawing.Point(12, 24)
            Me._iconPictureBox.Name = "_iconPictureBox"
            Me._iconPictureBox.Size = New System.Drawing.Size(36, 36)
            Me._iconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            Me._iconPictureBox.TabIndex = 0
            Me._iconPictureBox.TabStop = False
            '
            'MessageDialogBox
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(292, 197)
            Me.Controls.Add(Me._iconPictureBox)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "MessageDialogBox"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "MessageDialogBox"
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
