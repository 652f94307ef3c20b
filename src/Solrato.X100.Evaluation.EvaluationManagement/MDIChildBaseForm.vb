Imports Solrato.Windows.Forms
Imports Solrato.ExceptionManagement

Public Class MDIChildBaseForm

	''' <summary>
	''' Set by WndProc for a system close command and read and reset by Form_Closing, so only those
	''' closes are turned into Hide.
	''' </summary>
	Protected _dontCloseMdiChild As Boolean

	Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'private methods

	'Initialize the form and the mdi child form.
	Private Sub InitializeForm()
		Me.Width = 800
		Me.Height = 600
	End Sub

	'Called to handle the GotFocus event when a bchart control is clicked and the focus is shifted
	Protected Sub _bChart_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		' Me.Focus can raise GotFocus again; the Static flag for this instance stops that nested
		' call from running.
		Static inProcess As Boolean = False
		Try
			If inProcess Then Exit Sub
			inProcess = True
			Me.Focus()
			inProcess = False
		Catch ex As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	'By pass  the window closing when user clicks the 'X' Button.
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		Const WM_SYSCOMMAND As Integer = &H112
		Const SC_CLOSE As Integer = &HF060
		Try
			' The flag is set before MyBase.WndProc, because the Closing event runs inside that
			' call and must already see it.
			If m.Msg = WM_SYSCOMMAND And (m.WParam.ToInt32() And &HFFF0) = SC_CLOSE Then
				' bypass closing by the system 'X' button or Alt+F4
				_dontCloseMdiChild = True
			End If
			MyBase.WndProc(m)

		Catch ex As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	'this handles the Form closing event and hides the form
	Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Try
			' Close calls from code leave the flag False and close the form normally.
			If _dontCloseMdiChild Then
				'allow Close (X) and Alt+F4 only to hide the window
				'otherwise a terminate exception can appear
				e.Cancel = True
				Me.Hide()
				' The reset keeps a later programmatic Close from being cancelled.
				_dontCloseMdiChild = False
			End If
		Catch ex As Exception
			Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub

	'public functions to be used by the derived class
	'This method makes the form comes in view.
	Overloads Sub Show()
		Dim formNumber As Integer = 0
		Dim displayOffset As Integer = 0
		' A form that is already visible keeps its location. MdiParent must be set; this form is
		' not counted because it is still hidden, so with two visible children it goes to (60,
		' 60).
		If Not Me.Visible Then
			' compute the form location for the current number of forms
			' each form is displayed 30 pixels down and right from its predecessor
			Me.StartPosition = FormStartPosition.Manual
			For Each childForm As Form In Me.MdiParent.MdiChildren
				If childForm.Visible Then
					formNumber = formNumber + 1
				End If
			Next
			displayOffset = formNumber * 30
			Me.Location = New Point(displayOffset, displayOffset)
		End If
		MyBase.Show()
	End Sub

	''' <summary>
	''' Item windows are closed while the main UI has them disabled (files appended, method applied);
	''' Mono ignores Close on a disabled form, so the window is enabled first.
	''' </summary>
	Public Shadows Sub Close()
		Enabled = True
		MyBase.Close()
	End Sub

	'derived class is expected to override this method for returning the Evaluation Item Name
	Overridable ReadOnly Property EvaluationItemName() As String
		Get
			' These empty strings are the defaults for forms that do not override the properties.
			Return ""
		End Get
	End Property

	'derived class is expected to override this method for returning the Evaluation Item Class Display Name
	Overridable ReadOnly Property EvaluationItemClassDisplayName() As String
		Get
			Return ""
		End Get
	End Property

	'derived class is expected to provide help topic
	Overridable ReadOnly Property HelpTopic() As String
		Get
			Return ""
		End Get
	End Property

	'derived class is expected to provide tutorial help topic
	Overridable ReadOnly Property TutorialHelpTopic() As String
		Get
			Return ""
		End Get
	End Property

End Class
