<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlowLayoutSelectionPanel

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If Not Me._disposedValue Then
        If disposing Then
          If Not components Is Nothing Then
            components.Dispose()
          End If

          Application.RemoveMessageFilter(Me)
        End If

        components = Nothing
      End If
      Me._disposedValue = True
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

#Region " Component Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

End Class
