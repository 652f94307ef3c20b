Imports Solrato.ExceptionManagement
Imports System.Windows.Forms

Namespace Windows.Forms

''' <summary>
''' Base class for Forms which need to be able to be closed using the buttons from the 
''' Windows caption bar (Minimized, Maximized and Closed).
''' This class provides implementaion for some of the methods from <c>ICloseableForm</c>
''' interface, so any classes deriving from this one could override them
''' if some specific behavior is needed.
''' </summary>
''' <remarks></remarks>
Public Class CloseableBaseForm
    Inherits Form
    Implements ICloseableForm

    ''' <summary>
    ''' Keeps reference to the logging class.
    ''' </summary>
    ''' <remarks></remarks>
    ''' <exclude/>
	Private Shared _log As log4net.ILog = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

	''' <summary>
	''' True makes the Load handler centre the form over its owner. ShowDialog(owner) clears it and
	''' leaves placement to the base ShowDialog.
	''' </summary>
	Private _centerParent As Boolean

	''' <summary>
	''' Retrieves the form that is actually displayed on the screen.
	''' </summary>
	''' <remarks></remarks>
    Public ReadOnly Property Form() As System.Windows.Forms.Form Implements ICloseableForm.Form
        Get
            Return Me
        End Get
    End Property

	''' <summary>
	''' Calls the OnCloseDialog method of the form which causes it to be closed.
	''' </summary>
	''' <remarks></remarks>
	Public Sub CloseDialog() Implements ICloseableForm.CloseDialog
		OnCloseDialog()
	End Sub

	''' <summary>
	''' Releases the form and related resources.
	''' </summary>
	''' <param name="e">Event args.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnClosed(ByVal e As EventArgs)

		' Remove itself from the forms collection.
		DialogBoxManager.Instance.FormsCollection.Remove(Me)

		' Undoes the ownership set in Show(owner) or ShowDialog(owner). The Remove above does
		' nothing if ShowDialog's Finally already removed the form.
		If Not Me.Owner Is Nothing Then
			' Focus goes back to the owner only while this application has an active form.
			If Not System.Windows.Forms.Form.ActiveForm Is Nothing Then
				Me.Owner.Activate()
			End If
			Me.Owner.RemoveOwnedForm(Me)
			Me.Owner = Nothing
		End If

		MyBase.OnClosed(e)

	End Sub

    ''' <summary>
    ''' Overrides <c>ShowDialog</c> method, allows to specify owner for the form.
    ''' </summary>
    ''' <param name="owner"></param>
    ''' <remarks></remarks>
    Public Overloads Function [ShowDialog](ByVal owner As System.Windows.Forms.Form) As DialogResult

        ' A null owner falls back to the unowned overload, which does its own state check and
        ' tracking.
        If owner Is Nothing Then
            Return Me.ShowDialog()
        End If

		' While CloseAllDialogBoxes is running no new modal dialog opens. Cancel is returned
		' without showing anything.
		If DialogBoxManager.Instance.ShowDialogState = ShowDialogState.CloseAllDialogs Then
			Return DialogResult.Cancel
		End If

		' Add itself to the forms collection.
		DialogBoxManager.Instance.FormsCollection.Add(Me)

		' The Add sits before the Try so the Finally always pairs it with a Remove, even when
		' showing throws.
		Try

			' An MDI child is replaced by its MDI parent, so the dialog is owned by the top-level
			' window.
			If owner.IsMdiChild Then
				owner = owner.MdiParent
			End If

			' Keep the reference to the owner so we can activate it when the form is 
			' closed.
			Me.Owner = owner

			_centerParent = False
			' Call form's showDialog() method.
            Dim showDialogResult As DialogResult

			showDialogResult = MyBase.ShowDialog(owner)

			' ShowDialog returns only after the dialog closes. The ownership link is then dropped
			' so the owner keeps no reference to it.
			owner.RemoveOwnedForm(Me)
			Me.Owner = Nothing
			Return showDialogResult
		Catch ex As Exception
			' Logged here and rethrown unchanged, so callers still see the original exception.
			ExceptionManager.Instance.LogException(ex)
			Throw
		Finally

			' Remove itself from the forms collection.
			DialogBoxManager.Instance.FormsCollection.Remove(Me)

		End Try

	End Function

	''' <summary>
	''' Overrides <c>Show</c> method to add itself to the <c>FormsCollection</c>.
	''' </summary>
	''' <remarks></remarks>
	Public Overloads Sub Show(ByVal owner As System.Windows.Forms.Form)

		If owner Is Nothing Then
			Me.Show()
			Exit Sub
		End If

		If DialogBoxManager.Instance.ShowDialogState = ShowDialogState.CloseAllDialogs Then
			Exit Sub
		End If

		' Add itself to the forms collection.
		DialogBoxManager.Instance.FormsCollection.Add(Me)
		' The form stays in the collection after Show returns. OnClosed removes it when it closes.
		Try

			If owner.IsMdiChild Then
				owner = owner.MdiParent
			End If

			' Keep the reference to the owner so we can activate it when the form is 
			' closed.
			Me.Owner = owner

			_centerParent = True

			' Call form's Show() method.
			MyBase.Show()

		Catch ex As Exception
			ExceptionManager.Instance.LogException(ex)
			Throw
		End Try

	End Sub

	''' <summary>
	''' Show dialog_state gets checked by ensuring that all dialogs get closed.
	''' </summary>
	''' <returns></returns>
	''' <remarks>
	''' Regardless of the method used first a check is made to see that the ShowDialogState 
	''' has not been flagged as a global CloseAllDialogs.
	''' </remarks>
    Public Overloads Function [ShowDialog]() As DialogResult

		If DialogBoxManager.Instance.ShowDialogState = ShowDialogState.CloseAllDialogs Then
			Return DialogResult.Cancel
		End If

		' Add itself to the forms collection.
		DialogBoxManager.Instance.FormsCollection.Add(Me)
		Try
			_centerParent = True
			Return MyBase.ShowDialog()
		Catch ex As Exception
			ExceptionManager.Instance.LogException(ex)
			Throw
		Finally

			' Remove itself from the forms collection.
			DialogBoxManager.Instance.FormsCollection.Remove(Me)

		End Try

	End Function

	''' <summary>
	''' Overrides <c>Show</c> method to add itself to the <c>FormsCollection</c>.
	''' </summary>
	''' <remarks></remarks>
    Public Overloads Sub Show()

		If DialogBoxManager.Instance.ShowDialogState = ShowDialogState.CloseAllDialogs Then
			Exit Sub
		End If

		' Add itself to the forms collection.
		DialogBoxManager.Instance.FormsCollection.Add(Me)
		Try
			' Centring in Load also needs an Owner. Without one the form keeps its default
			' position.
			_centerParent = True
			MyBase.Show()
		Catch ex As Exception
			ExceptionManager.Instance.LogException(ex)
			Throw
		End Try
    End Sub


	''' <summary>
	''' Closes the form with the <c>DialogResult</c> set to <c>Abort</c>.
	''' Derived classes can override it if some specific behavior is needed.
	''' </summary>
	''' <remarks></remarks>
    Public Overridable Sub OnCloseDialog()
		' Abort lets a caller of ShowDialog tell a forced close from the user's own choice.
		Me.DialogResult = DialogResult.Abort
		Me.Close()
	End Sub


	Public Sub New()

		MyBase.New()

	End Sub


	Private Sub CloseableBaseForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		If Me._centerParent Then
			If Me.Owner IsNot Nothing Then
				' Centres on the owner's client size but offsets from its outer Location. A form
				' larger than the owner is clamped to the owner's edge. Example: owner at (100,
				' 50) with client 800x600 and form 400x300 gives x = 200 + 100 = 300 and y = 150 +
				' 50 = 200.
				Dim x As Integer = (Me.Owner.ClientSize.Width - Me.Width) / 2
				If x < 0 Then x = 0

				x += Me.Owner.Location.X

				Dim y As Integer = (Me.Owner.ClientSize.Height - Me.Height) / 2
				If y < 0 Then y = 0
				y += Me.Owner.Location.Y

				Me.Location = New Point(x, y)

			End If
		End If
	End Sub

End Class

End Namespace
