<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlowLayoutSelectionItem
    Inherits System.Windows.Forms.UserControl

    'FlowLayoutSelectionItem overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not _disposedValue Then
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                    If _forwardEnabled Then
                        ForwardEvents(False)
                    End If
                    RemoveContextMenus(Me)
                    If Not _toolTip Is Nothing Then
                        RemoveToolTips(Me, _toolTip)
                    End If
                End If
                components = Nothing
                _forwardEnabled = False
            End If
            _disposedValue = True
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
        components = New System.ComponentModel.Container
        _toolTip = New System.Windows.Forms.ToolTip(components)
        Me.SuspendLayout()
        '
        'FlowLayoutSelectionItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "FlowLayoutSelectionItem"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents _toolTip As System.Windows.Forms.ToolTip
End Class
