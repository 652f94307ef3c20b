''' <summary>
''' Maps an ApplyTo flag set onto three checkboxes (selected, cleared, flagged) and back, and keeps
''' the inner panel horizontally centred in its group box whenever the control lays out.
''' </summary>
Public Class ApplyToControl

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property ApplyTo() As ApplyTo
        Get
            ' The result starts empty and each checked box ORs in its own flag. For example,
            ' Selected and Flagged checked with Cleared unchecked gives Selected Or Flagged.
            Dim result As ApplyTo = ApplyTo.None

            If (Me._selectedCB.Checked) Then
                result = result Or ApplyTo.Selected
            End If
            If (Me._clearedCB.Checked) Then
                result = result Or ApplyTo.Cleared
            End If
            If (Me._flaggedCB.Checked) Then
                result = result Or ApplyTo.Flagged
            End If

            Return result
        End Get
        Set(ByVal value As ApplyTo)
            ' Each flag is tested on its own, so any other bits in value do not survive a later
            ' read of the getter.
            Me._selectedCB.Checked = Util.HasFlag(value, ApplyTo.Selected)
            Me._flaggedCB.Checked = Util.HasFlag(value, ApplyTo.Flagged)
            Me._clearedCB.Checked = Util.HasFlag(value, ApplyTo.Cleared)
        End Set
    End Property

    Public Property CustomLabelText() As String
        Get
            Return Me._customLabel.Text
        End Get
        Set(ByVal value As String)
            Me._customLabel.Text = value
        End Set
    End Property

    Protected Overrides Sub OnLayout(ByVal e As System.Windows.Forms.LayoutEventArgs)
        MyBase.OnLayout(e)
        ' Only X is applied because of BoundsSpecified.X, so the zero Y, width and height
        ' arguments are ignored. For example, a group box 200 wide and a panel 120 wide give X =
        ' (200 - 120) \ 2 = 40.
        Me._panel.SetBounds((Me._applyToGroupBox.Width - Me._panel.Width) \ 2, 0, 0, 0, BoundsSpecified.X)
    End Sub
End Class
