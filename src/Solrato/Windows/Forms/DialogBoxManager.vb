'Option definitions
Option Explicit On
Option Strict On

Namespace Windows.Forms
''' <summary>
''' Provides a single method to manipulate and keep track of active windows in system.
''' Enables the possibility of closing the top menu, swapping forms, or closing all forms.
''' </summary>
'''  <remarks></remarks>
Public Class DialogBoxManager

#Region " for singleton purposes only "

	Private Shared _instance As DialogBoxManager
	''' <exclude/>
	Private Shared _log As log4net.ILog

#End Region

    Private _formsCollection As New FormsCollectionClass
    Private _showDialogState As ShowDialogState
    Private _mainForm As System.Windows.Forms.Form


#Region " Properties "

    ''' <summary>
    ''' Constucts a singleton class
    ''' </summary>
    ''' <remarks></remarks>
	Public Shared ReadOnly Property Instance() As DialogBoxManager

		Get

			' The lock keeps concurrent first calls from creating two instances.
			SyncLock "instance"
				If _instance Is Nothing Then
					_instance = New DialogBoxManager
				End If
			End SyncLock

			Return _instance

		End Get

	End Property

    ''' <summary>
    ''' Exposes the state of all of the dialog boxes.
    ''' <br/>
    ''' <list type="bullet">
    ''' <listheader>Values for the parameter can be:</listheader>
    ''' <item><c>CloseAllDialogs</c> - dialog boxes are about to be closed.</item>
    ''' <item><c>ShowDialogs</c> - means dlg boxes can be shown.</item>
    ''' </list>
    ''' </summary>
    ''' <remarks></remarks>
	Public Property ShowDialogState() As ShowDialogState
		Get
			Return _showDialogState
		End Get
		Set(ByVal Value As ShowDialogState)
			_showDialogState = Value
		End Set
	End Property


    ''' <summary>
    ''' Exposes and controls the mainform.
    ''' </summary>
    ''' <remarks></remarks>
	Public Property MainForm() As Form
		Get

			' If we have been told which form is the main form, just return that.
			If _mainForm IsNot Nothing Then
				Return _mainForm
			End If


			' Without a known main form, the process's main window is used, walked up to its top
			' ParentForm and cached. No main window, or one that is no Form, makes the cast or the
			' loop throw. That is logged and Nothing returned, so the search repeats on the next
			' call.
			Try
				Dim currentProcess As Process
                Dim curForm As Form
				currentProcess = Process.GetCurrentProcess
				curForm = CType(Control.FromHandle(currentProcess.MainWindowHandle), Form)
				' Mono gives no main window handle; its first open form is the main window.
				If curForm Is Nothing AndAlso Application.OpenForms.Count > 0 Then curForm = Application.OpenForms(0)

				Do While Not (curForm.ParentForm Is Nothing)
					curForm = curForm.ParentForm
				Loop

				_mainForm = curForm
				Return _mainForm
			Catch ex As Exception
				ExceptionManagement.ExceptionManager.Instance.LogException(ex)
				Return Nothing
			End Try

		End Get
		Set(ByVal Value As Form)

			_mainForm = Value

		End Set
	End Property

    ''' <summary>
    ''' Exposes the reference to the forms collection class.
    ''' </summary>
    ''' <remarks></remarks>
	Public ReadOnly Property FormsCollection() As FormsCollectionClass
		Get
			Return _formsCollection
		End Get
	End Property
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Restricts the singleton from public initialization.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()

        ' The shared logger is set by the private constructor, so it stays Nothing until Instance
        ' is first read.
        _log = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' First sets the showdialog property in the manager to reflect that all dialogs are closing.
    ''' (i.e. CloseAllDialogs). Then while there are still dialogs open calls 
    ''' <c>CloseDialog()</c> method.
    ''' Returns <c>true</c> if all forms are closed, and the application can exit.
    ''' </summary>
    ''' <returns>Boolean to determine if all dialog boxes have been shut down.</returns>
    ''' <remarks></remarks>
	Public Function CloseAllDialogBoxes() As Boolean
		Try
			' Only the top form is closed per call and False is returned, so callers repeat until
			' True. Meanwhile ShowDialog refuses new dialogs.
			_showDialogState = ShowDialogState.CloseAllDialogs
			If _formsCollection.Count <= 0 Then
				' The flag is reset only once the collection is empty, which lets dialogs show
				' again.
				_showDialogState = ShowDialogState.ShowDialogs
				Return True
			End If
			DirectCast(_formsCollection.GetTopForm(), ICloseableForm).CloseDialog()
			Return False
		Catch ex As Exception
			' A failure is logged and reported as True so a caller's loop ends.
			ExceptionManagement.ExceptionManager.Instance.LogException(ex)
			Return True
		End Try
	End Function

    ''' <summary>
    ''' Returns top most form or mainform when the collection is empty.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public Function GetTopForm() As Form
		If _formsCollection.Count > 0 Then
			Return DirectCast(_formsCollection.GetTopForm(), ICloseableForm).Form
		Else
			' Falls back to MainForm, which is Nothing if no main form can be found.
			Return Me.MainForm
		End If
	End Function

#End Region

End Class
End Namespace
