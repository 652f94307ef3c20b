''' <summary>
''' Contains functionality for creation of search key
''' </summary>
Public Class SearchKeyItemDialogBox


#Region "Members"
    ''' <summary>
    ''' This is Nothing while creating. DoModal sets it when editing, and a successful create
    ''' replaces it with the new key.
    ''' </summary>
    Private _searchKey As SearchKey
#End Region

#Region "Class Methods"

    ''' <summary>
    ''' Creates new instance of class when called. 
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Creates the dialogue box for creation of search key and keeps it on top of parent windows. Reads the
    ''' information from the dialogue box as well.
    ''' </summary>
    ''' <param name="parent">Parent of the dialogue box.</param>
    ''' <param name="searchKey">Search key to be created from the dialogue box.</param>
    ''' <returns>Dialogue box result.</returns>
    Public Shared Function DoModal(ByVal parent As Form, ByRef searchKey As SearchKey) As DialogResult

        Using projectForm As New SearchKeyItemDialogBox
        ' A non-null key switches the dialog to edit mode and fills the fields from it.
        If Not searchKey Is Nothing Then
            projectForm.Text = "Edit Search Key"
            projectForm._searchKey = searchKey

            projectForm._nameTextBox.Text = searchKey.Name
            projectForm._descriptionTextBox.Text = searchKey.Description
        End If

        ' On OK the caller's variable receives the dialog's key, which after a create is the newly
        ' stored one. Otherwise the variable is left as passed.
        If projectForm.ShowDialog(parent) = DialogResult.OK Then
            searchKey = projectForm._searchKey


        End If
        Return projectForm.DialogResult
        End Using
    End Function

    ''' <summary>
    ''' Verifies whether the name entered in the dialogue box is a valid one or not
    ''' </summary>
    ''' <returns>Boolean depending on whether the name entered is valid or not.</returns>
    ''' <remarks>Messages are displayed in the message box depending on whether the name entered is valid or not.
    ''' For e.g. if the name entered is blank or too long, a warning message
    ''' is displayed in the message box asking the user to enter a valid name.</remarks>
    Private Function Verify() As Boolean

        Dim searchKeyName As String = Me._nameTextBox.Text.Trim()
        If searchKeyName.Length = 0 Then
            MessageBox.Show("Missing name of search key", "Solrato X100", MessageBoxButtons.OK, _
            MessageBoxIcon.Exclamation)
            Me._nameTextBox.Focus()
            Return False
        End If
        ' The 30-character limit applies to the trimmed name.
        If searchKeyName.Length > 30 Then
            MessageBox.Show("Search key name to long", "Solrato X100", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me._nameTextBox.Focus()
            Return False
        End If

        Return True

    End Function
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Creates a search key when the user clicks the ‘OK’ button displayed in the dialogue box
    ''' </summary>
    ''' <remarks>If the name entered in the dialogue box is valid then a new search key is created with the specified
    ''' name and a ‘SearchKeyUpdated’ event is raised. 
    ''' If the users input fails validation then the dialog result is left unchanged and
    ''' the dialog box remains open to allow for new input.
    ''' If the users input passes validation then the dialog result is set to 'OK' which
    ''' will close the dialog box.</remarks>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try


            ' Returning without setting DialogResult keeps the dialog open, because the OK button
            ' carries no dialog result of its own.
            If Not Me.Verify() Then Return

            If Me._searchKey Is Nothing Then
                ' Creating the key writes it to the database and raises the Create event.
                Me._searchKey = New SearchKey(Me._nameTextBox.Text.Trim(), Me._descriptionTextBox.Text)
            Else
                ' The row is changed before Save. If Save throws, these values stay on the
                ' in-memory key.
                Me._searchKey.Name = Me._nameTextBox.Text.Trim()
                Me._searchKey.Description = Me._descriptionTextBox.Text

                Me._searchKey.Save()
            End If
            ' This is set only after the database work succeeds. An exception leaves the dialog
            ' open for another try.
            Me.DialogResult = DialogResult.OK

        Catch ex As DatabaseInterface.DatabaseInterfaceException
            DatabaseInterface.DatabaseErrors.ShowDatabaseInterfaceExceptionDialog(Me, ex)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the dialogue box closing when the user clicks the ‘Cancel’ button displayed in the dialogue box
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
