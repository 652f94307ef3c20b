Imports Microsoft.Win32

Namespace Global.Solrato.S200.SharedModules

    ''' <summary>
    ''' The S200 programs' most-recent-first list of files, kept in HKEY_CURRENT_USER under
    ''' Software\Solrato\&lt;product&gt;\Recent File List as File1, File2, ... and shown on menu items.
    ''' </summary>
    Public Class RecentFileList

        Private _files As New List(Of String)
        Private _menuItems As New List(Of ToolStripMenuItem)
        Private _registryKey As String
        Private _maxListLength As Integer

        Public Sub New(ByVal productName As String, ByVal maxNumberOfListItems As Integer)
            _registryKey = "Software\Solrato\" & productName & "\Recent File List"
            _maxListLength = maxNumberOfListItems
            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(_registryKey)
                If regKey IsNot Nothing Then
                    For i As Integer = 1 To _maxListLength
                        Dim name As String = regKey.GetValue("File" & i, "").ToString
                        If name.Length = 0 Then Exit For
                        _files.Add(name)
                    Next
                End If
            End Using
        End Sub

        Public Sub AddMenuItem(ByVal menuItem As ToolStripMenuItem)
            _menuItems.Add(menuItem)
            UpdateMenuItems()
        End Sub

        ''' <summary>
        ''' Puts the file at the top of the list (moving it when it is there already) and saves the list.
        ''' </summary>
        Public Sub AddFileInEval(ByVal fileName As String)
            _files.Remove(fileName)
            _files.Insert(0, fileName)
            If _files.Count > _maxListLength Then _files.RemoveAt(_maxListLength)
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(_registryKey)
                For i As Integer = 1 To _files.Count
                    regKey.SetValue("File" & i, _files(i - 1))
                Next
            End Using
            UpdateMenuItems()
        End Sub

        ''' <summary>
        ''' The file at the index; 0 is the most recent one.
        ''' </summary>
        Public ReadOnly Property FileName(ByVal index As Integer) As String
            Get
                Return _files(index)
            End Get
        End Property

        Private Sub UpdateMenuItems()
            For i As Integer = 0 To _menuItems.Count - 1
                Dim item As ToolStripMenuItem = _menuItems(i)
                Dim used As Boolean = i < _files.Count
                item.Visible = used
                item.Enabled = used
                item.Text = If(used, "&" & (i + 1).ToString & ". " & _files(i), "")
            Next
        End Sub

    End Class

End Namespace
