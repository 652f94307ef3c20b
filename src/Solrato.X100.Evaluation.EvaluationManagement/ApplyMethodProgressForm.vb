Friend Class ApplyMethodProgressForm

	'Private constructor to enforce creation from within this class
	Private Sub New()
		MyBase.New()

		'This call is required by the Windows form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	Friend Sub New(ByVal owner As Form)
		MyBase.New()
		InitializeComponent()

		' set owner
		Me.Icon = owner.Icon
		Me.Owner = owner

		' set interval for animation frames (ms)
		_animationTimer.Interval = 250
	End Sub

	' centre Me
	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)

		Dim formLocation As New Point
		' Integer division centres this form on the owner: an owner at Left 100 and Width 800 with
		' this form 242 wide gives X = 100 + 400 - 121 = 379.
		formLocation.X = Owner.Left + Owner.Width \ 2 - Me.Width \ 2
		formLocation.Y = Owner.Top + Owner.Height \ 2 - Me.Height \ 2
		Me.StartPosition = FormStartPosition.Manual
		Me.Location = formLocation


		' start animation timer
		_animationTimer.Start()
	End Sub

	Protected Overrides Sub OnClosed(ByVal e As EventArgs)
		' remove form from the owner's collection of owned forms
		Me.Owner.RemoveOwnedForm(Me)
		' Clearing Owner stops OnVisibleChanged from activating the owner once the form has
		' closed.
		Me.Owner = Nothing
		' stop animation timer
		_animationTimer.Stop()

		' allow event processing
		MyBase.OnClosed(e)
	End Sub

	Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
		' The owner is reactivated only while this application has the active form, so hiding the
		' form does not pull focus from another application.
		If (Not Visible AndAlso Owner IsNot Nothing AndAlso Form.ActiveForm IsNot Nothing) Then
			Owner.Activate()
		End If
		MyBase.OnVisibleChanged(e)
	End Sub


	' animation handler
	Private Sub _animationTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _animationTimer.Tick
		Try
			' static variable to align with the image list
			Static index As Integer = 0
			_animationPictureBox.Image = _animationImageList.Images(index)
			index += 1
			If (index = _animationImageList.Images.Count) Then
				index = 0
			End If
		Catch ex As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub
End Class
