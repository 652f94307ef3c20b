' Represents one user record, either built from a data row or fetched through
' DataServiceLayer.UserService by id or by name. The Name and FullName setters also write to the
' loaded dataset row when one exists, and Save sends that dataset back through the service,
' loading it first when needed. Users sort by full name.
Imports System.DirectoryServices.AccountManagement
Imports Solrato.X100.DatabaseInterface


Public Class User
    Implements IComparable

    Private _userId As Long
    Private _name As String
    Private _fullName As String
    ''' <summary>
    ''' Set only by Load; while it is Nothing, the setters change only the local fields.
    ''' </summary>
    Private _userDataSet As UserDataSet

    <CLSCompliant(False)> _
    Public Sub New(ByVal dataRow As UserDataSet.USERRow)
        _userId = dataRow.USERID
        _name = dataRow.NAME
        _fullName = dataRow.FULLNAME
    End Sub

    Public Sub New(ByVal userId As Long)
        _userId = userId
        Load()
    End Sub

    Public Overloads Overrides Function ToString() As String
        Try
            Return FullName & " (" & Name & ")"
        Catch
            Return String.Empty
        End Try
    End Function

    Public ReadOnly Property UserId() As Long
        Get
            Return _userId
        End Get
    End Property

    Public Property Name() As String
        Set(ByVal Value As String)
            _name = Value
            If Not _userDataSet Is Nothing Then
                _userDataSet.USER(0).NAME = Value
            End If
        End Set

        Get
            Return _name
        End Get
    End Property

    Public Property FullName() As String
        Set(ByVal Value As String)
            _fullName = Value
            If Not _userDataSet Is Nothing Then
                _userDataSet.USER(0).FULLNAME = Value
            End If
        End Set

        Get
            Return _fullName
        End Get
    End Property

    Public Sub Save()
        Dim userService As New DataServiceLayer.UserService()

        ' A negative id only reloads by name and writes nothing back.
        If _userId < 0 Then
            Load()
        Else
            If _userDataSet Is Nothing Then
                ' Load overwrites the fields from the database, so the edits are kept and
                ' reapplied through the setters to reach the new dataset row.
                Dim editedName As String = _name
                Dim editedFullName As String = _fullName
                Load()
                Name = editedName
                FullName = editedFullName
            End If
            userService.UpdateUser(_userDataSet)
        End If
    End Sub

    Public Sub Load()
        Dim userService As New DataServiceLayer.UserService()

        ' Zero or negative ids are looked up by _name instead.
        If _userId > 0 Then
            _userDataSet = userService.GetOneUser(_userId)
        Else
            _userDataSet = userService.GetOneUser(_name)
        End If

        ' Exactly one row is required; zero or several rows throw, leaving _userDataSet holding
        ' that result.
        If _userDataSet.USER.Count = 1 Then
            _userId = _userDataSet.USER(0).USERID
            _name = _userDataSet.USER(0).NAME
            _fullName = _userDataSet.USER(0).FULLNAME
        Else
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.SignatureNotFound)
        End If
    End Sub

    ' Implement IComparable method to sort users by name
    Public Function CompareTo(ByVal other As Object) As Integer Implements System.IComparable.CompareTo
        ' other must be a User or DirectCast throws; the comparison is on FullName only.
        Return FullName.CompareTo(DirectCast(other, User).FullName)
    End Function
End Class
