' Shows a borderless popup form without a control box that closes itself when it loses activation
' or when Enter or Execute is pressed. KeyPreview lets the form see those keys before its child
' controls do. When the form becomes hidden while it has an owner and some form of the application
' is active, the owner is activated again.
Imports Solrato.ExceptionManagement
Imports System.Windows.Forms

''' <exclude/>
Friend Class ItemPreviousNextForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 432)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "ItemPreviousNextForm"
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        If (Not Me.Visible) AndAlso Me.Owner IsNot Nothing AndAlso ItemPreviousNextForm.ActiveForm IsNot Nothing Then
            ' ItemPreviousNextForm is closing, give focus to SolratoForm.
            Me.Owner.Activate()
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
        MyBase.OnDeactivate(e)

        Me.Close()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Select Case (e.KeyCode)
            Case Keys.Enter, Keys.Execute
                Me.Close()
        End Select
    End Sub
End Class
