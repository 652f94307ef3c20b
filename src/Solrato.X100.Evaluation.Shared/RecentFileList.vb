Option Strict On
Option Explicit On 

Imports Microsoft.Win32
Imports System.Collections.Specialized
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Keeps a most-recent-first list of file name and project id pairs in HKEY_CURRENT_USER,
''' separated by product and database connection id. It mirrors the list onto menu items.
''' </summary>
Public Class RecentFileList

    ''' <summary>
    ''' Recent file list
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private _recentFileList As Generic.List(Of RecentFileListItem)
    ''' <summary>
    ''' Holds either MenuItem or ToolStripMenuItem objects. Each update method casts every entry
    ''' to its own type, so one instance must use only one kind.
    ''' </summary>
    Private _menuItems As New ArrayList

    '-- The key in the registry where we will save the recent file list information
    Private _productRegistryKey As String

    '-- The maximum number of files to keep in the list
    Private _maxListLength As Integer

    '-- The database connection ID identifies the data being recentized.  In other
    '-- words, only access by the same database connection will have access to
    '-- the same recent lists.
    Private _databaseConnectionId As String

#Region " Win32 declarations used to create short file name "
    '-- The Win32 API function to create the short file name
    Private Declare Function APIGetFileTitle Lib "comdlg32.dll" Alias _
            "GetFileTitleA" (ByVal fileName As String, _
            ByVal fileTitle As String, ByVal maxLength As Short) As Short
#End Region

#Region " Constructor "
    ''' <summary>
    ''' maxNumberOfListItems limits how many entries are loaded and saved. Entries added in
    ''' memory are not trimmed.
    ''' </summary>
    Public Sub New(ByVal productName As String, ByVal databaseConnectionId As String,
                   Optional ByVal maxNumberOfListItems As Integer = 4)
        MyBase.New()

        _productRegistryKey = productName
        _maxListLength = maxNumberOfListItems
        _databaseConnectionId = databaseConnectionId

        ' The list is filled from the registry at once, so FileName and ProjectID work right
        ' after construction.
        Me.LoadKeys()
    End Sub

#End Region

#Region " Add MenuItem to recent file list "
    ''' <summary>
    ''' Add a menu item for the list to add to Recent File List
    ''' </summary>
    Public Sub AddMenuItem(ByVal menuItem As MenuItem)
        ' Add menu item in _menuItems list
        Me._menuItems.Add(menuItem)
        ' Update menu item
        Me.UpdateMenuItems()
    End Sub

#End Region

#Region " Add ToolStripMenuItem to recent file list "
    ''' <summary>
    ''' Add a menu item for the list to add to Recent File List
    ''' </summary>
    Public Sub AddMenuItem(ByVal menuItem As ToolStripMenuItem)
        ' Add menu item in _menuItems list
        Me._menuItems.Add(menuItem)
        ' Update menu item
        Me.UpdateToolStripMenuItems()
    End Sub
#End Region

#Region " AddFile "
    ''' <summary>
    ''' Add a file to our recent file list
    ''' </summary>
    ''' <param name="fileName">The file name to add</param>
    ''' <remarks>
    ''' - Used when a file is opened or when a file is saved.
    ''' - If the file is already in the list, move it to the top
    ''' </remarks>
    Public Sub AddFile(ByVal fileName As String, ByVal projectId As Long)
        Dim projectItem As RecentFileListItem = Nothing
        Dim fileListItem As New RecentFileListItem
        With fileListItem
            .Name = fileName
            .ProjectId = projectId
        End With

        ' An entry matches only when both project id and name are equal. The same file under
        ' another project id becomes a separate entry. The name compare is case-sensitive.
        If Me.ListContainsProject(fileListItem, projectItem) Then
            '-- It is in the list, remove it here so the item can be re-inserted at the
            '-- top of the list below
            Me._recentFileList.Remove(projectItem)
        End If

        '-- Insert the file at the top of the list
        Me._recentFileList.Insert(0, fileListItem)
        Me.SaveKeys()

        '-- Update the Recent file list menu items
        Me.UpdateMenuItems()
    End Sub
#End Region

#Region " Add File in eval "
    '------------------------------------------------------------------------------
    '                      ADD FILE IN RECENT LIST m EVAL
    'Provides an  overload to handle ToolStripMenuItems 
    '------------------------------------------------------------------------------
    Public Sub AddFileInEval(ByVal fileName As String, ByVal projectId As Long)
        Dim projectItem As RecentFileListItem = Nothing
        Dim fileListItem As New RecentFileListItem
        With fileListItem
            .Name = fileName
            .ProjectId = projectId
        End With

        ' Same as AddFile, but it refreshes ToolStripMenuItem entries instead of MenuItem
        ' entries.
        If Me.ListContainsProject(fileListItem, projectItem) Then
            '-- It is in the list, remove it here so the item can be re-inserted at the
            '-- top of the list below
            Me._recentFileList.Remove(projectItem)
        End If

        '-- Insert the file at the top of the list
        Me._recentFileList.Insert(0, fileListItem)
        Me.SaveKeys()

        '-- Update the Recent file list menu items
        Me.UpdateToolStripMenuItems()
    End Sub
#End Region

#Region " ListContainsProject "
    ''' <summary>
    ''' Returns to the user a value indicating whether the file is already in the 
    ''' list of recently opened files.
    ''' </summary>
    ''' <param name="fileListItem">The file to check</param>
    ''' <param name="projectItem">If method returns True then this parameter 
    ''' contains an item of the Recent File List that is the file to check.</param>
    ''' <returns>True if the file is in the list already.</returns>
    Private Function ListContainsProject(ByVal fileListItem As RecentFileListItem,
                                         ByRef projectItem As RecentFileListItem) As Boolean
        Dim item As RecentFileListItem
        For Each item In Me._recentFileList
            ' Both conditions are evaluated, because And does not short-circuit. The
            ' comparison has no side effects, so the result is the same.
            If item.ProjectId = fileListItem.ProjectId And item.Name = fileListItem.Name Then
                projectItem = item
                Return True
            End If
        Next
        Return False
    End Function
#End Region

#Region "FIleName - Overload of FileName"
    '--------------------------------------------------------------------------
    '                    FILENAME - OVERLOAD OF THE FILENAME
    'Overloads the filename functionality to receive an index instead 
    'of menu item.Overloading these functions allows the user to 
    'query the list with either method.
    '--------------------------------------------------------------------------
    ''' <summary>
    ''' Return the current path and filename for a specific item in the list
    ''' </summary>
    ''' <param name="index">The item number to query</param>
    ''' <value>The file name for the specified item</value>
    ''' <remarks>
    ''' - This is an overload so the user can query the recent file list with
    '''   either an item number or a MenuItem object
    ''' - We do this here to provide addressing into the recent list with
    '''   either the item number or the MenuItem itself
    ''' </remarks>
    Public ReadOnly Property FileName(ByVal index As Integer) As String
        Get
            ' Index 0 is the most recent entry. An index outside the list throws from the List
            ' indexer.
            Return _recentFileList(index).Name
        End Get
    End Property

    ''' <summary>
    ''' Returns the project ID for a given index.
    ''' </summary>
    ''' <param name="index">The index for which the project ID is requested.</param>
    ''' <returns>The ID of the project associated with an item in the Recent File
    ''' list.</returns>
    Default Public ReadOnly Property ProjectID(ByVal index As Integer) As Long
        Get
            ' This is the default property, so list(i) returns the project id of entry i.
            Return _recentFileList(index).ProjectId
        End Get
    End Property

    ''' <summary>
    ''' Return the path and filename for a specific item in the list
    ''' </summary>
    ''' <param name="fromMenu">The menu item that was clicked</param>
    ''' <value>The file name that was clicked from the menu</value>
    ''' <remarks>
    ''' - This is an overload so the user can query the recent file list with
    '''   either an item number or a MenuItem object
    ''' </remarks>
    Public ReadOnly Property FileName(ByVal fromMenu As MenuItem) As String
        Get
            ' A menu item's position in _menuItems is taken as its list index. This holds
            ' because the update methods label menu item i with entry i. An unregistered menu
            ' item returns Nothing.
            Dim index As Integer = 0
            Dim item As MenuItem

            For Each item In Me._menuItems
                If item Is fromMenu Then
                    Return Me._recentFileList(index).Name
                End If
                index += 1
            Next

            Return Nothing
        End Get
    End Property

#End Region

#Region " Load and save registry entries for recent file list "
    ''' <summary>
    ''' Load the recently opened file names from the registry
    ''' </summary>
    ''' <remarks>
    ''' - Loads up to _maxListLength file names
    ''' - Stops loading if a key is not found in the registry
    ''' </remarks>
    Private Sub LoadKeys()
        ' Replaces any in-memory list with what the registry holds.
        Me._recentFileList = New Generic.List(Of RecentFileListItem)

        '-- Open the key where we store the list of recent files
        Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Solrato\" &
                                                                    Me._productRegistryKey &
                                                                    "\Recent File List\" & Me._databaseConnectionId)
        ' Registry value names are 1-based: File1 and ProjectId1, File2 and ProjectId2, and so
        ' on.
        Dim fileCounter As Integer = 1
        Dim tempString As String

        ' A missing registry key leaves the list empty.
        If Not regKey Is Nothing Then
            While fileCounter <= Me._maxListLength
                tempString = regKey.GetValue("File" & fileCounter.ToString, "").ToString
                ' Loading stops at the first gap. With File1, File2 and File4 present, only
                ' two entries load.
                If tempString.Length = 0 Then
                    Exit While
                End If

                Dim projectIdString As String = regKey.GetValue("ProjectId" & fileCounter.ToString, "").ToString
                If projectIdString = "" Then
                    Exit While
                End If

                ' A non-numeric ProjectId value makes CLng throw, and the exception reaches
                ' the constructor.
                Dim loadedProjectId As Long = CLng(projectIdString)
                Dim fileListItem As New RecentFileListItem
                With fileListItem
                    .Name = tempString
                    .ProjectId = loadedProjectId
                End With
                Me._recentFileList.Add(fileListItem)
                fileCounter = fileCounter + 1
            End While
            regKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' Write the recent file information to the registry
    ''' </summary>
    ''' <remarks>
    ''' - The maximum number of file names can be set with _maxListLength
    ''' - The current recent file list is replaced with the current names
    ''' </remarks>
    Private Sub SaveKeys()
        '-- Open the folder in the registry to save the file names in
        Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Solrato\" &
                                                                    Me._productRegistryKey &
                                                                    "\Recent File List\" & _
                                                                    Me._databaseConnectionId, True)
        ' The key is opened writable. If it does not exist yet, it is created.
        If regKey Is Nothing Then
            '-- The key was not in the registry, create a new folder or key in the registry
            regKey = Registry.CurrentUser.CreateSubKey("Software\Solrato\" & _
                                                                    Me._productRegistryKey & _
                                                                    "\Recent File List\" & _
                                                                    Me._databaseConnectionId)
        End If

        '-- Used to remember how many files we had saved in the list before
        '-- so we can delete any extra ones
        Dim numberOfItemsSaved As Integer
        ' Every value name in the key is captured before writing. Each name not rewritten
        ' below is deleted afterwards, including names other than File or ProjectId.
        Dim existingValueNames As New StringCollection()
        '-- First we load all of the current recent file information from the registry
        '-- so we can build a list of current key values.  That way, we can delete those
        '-- keys that were not found during the save process.
        existingValueNames.AddRange(regKey.GetValueNames)
        numberOfItemsSaved = 1

        Dim item As RecentFileListItem
        For Each item In Me._recentFileList
            ' Only the first _maxListLength entries are written. Entries beyond that exist
            ' only in memory.
            If numberOfItemsSaved > Me._maxListLength Then Exit For
            Dim fileKey As String = "File" & numberOfItemsSaved.ToString
            Dim projectIdKey As String = "ProjectId" & numberOfItemsSaved.ToString
            regKey.SetValue(fileKey, item.Name)
            ' A Long is not stored as a DWORD, so the id is written as text, for example "42".
            ' LoadKeys reads it back with CLng.
            regKey.SetValue(projectIdKey, item.ProjectId)

            If existingValueNames.IndexOf(fileKey) >= 0 Then
                '-- The key was saved already, remove it from the list of
                '-- keys in the registry
                existingValueNames.Remove(fileKey)
            End If
            If existingValueNames.IndexOf(projectIdKey) >= 0 Then
                existingValueNames.Remove(projectIdKey)
            End If

            numberOfItemsSaved = numberOfItemsSaved + 1
        Next

        '-- Now delete all unused values
        Dim key As String
        For Each key In existingValueNames
            ' With False, a value that is already gone is ignored and does not throw.
            regKey.DeleteValue(key, False)
        Next
    End Sub
#End Region

#Region " UpdateMenuItems "
    ''' <summary>
    ''' Updates all of the menu items on the recent files list
    ''' </summary>
    Private Sub UpdateMenuItems()
        Dim menuIndex As Integer
        Dim itemFileName As String
        Dim itemProjectId As Long
        Dim currentItem As MenuItem

        For menuIndex = 0 To Me._menuItems.Count - 1
            currentItem = CType(Me._menuItems.Item(menuIndex), MenuItem)
            Try
                ' When menuIndex equals Count, this test is false and the indexer below
                ' throws. The Catch then hides that slot the same way.
                If menuIndex > Me._recentFileList.Count Then
                    '-- There is no recent file at the current position, so just make it
                    '-- the empty string
                    currentItem.Text = ""
                    currentItem.Visible = False
                    currentItem.Enabled = False
                Else
                    itemFileName = Me._recentFileList(menuIndex).Name
                    itemProjectId = Me._recentFileList(menuIndex).ProjectId
                    ' "&" makes the number an access key. Entry 0 shows as "1. " followed by
                    ' the full, unabbreviated name.
                    currentItem.Text = "&" & (menuIndex + 1).ToString & ". " & itemFileName
                    ' Tag carries the project id, boxed as Long, for the click handler.
                    currentItem.Tag = itemProjectId
                    currentItem.Enabled = True
                    currentItem.Visible = True
                End If
            Catch ex As Exception
                currentItem.Text = ""
                currentItem.Visible = False
                currentItem.Enabled = False
            End Try
        Next

        currentItem = Nothing
    End Sub
#End Region

#Region " UpdateToolStripMenuItems "
    ''' <summary>
    ''' Updates all of the ToolStripmenu items on the recent files list
    ''' </summary>
    Private Sub UpdateToolStripMenuItems()
        Dim menuIndex As Integer
        Dim itemFileName As String
        Dim itemProjectId As Long
        Dim currentItem As ToolStripMenuItem

        For menuIndex = 0 To Me._menuItems.Count - 1
            ' An entry that is not a ToolStripMenuItem throws here, outside the Try.
            currentItem = CType(Me._menuItems.Item(menuIndex), ToolStripMenuItem)
            Try
                ' As in UpdateMenuItems, the slot at index Count is hidden through the Catch
                ' below.
                If menuIndex > Me._recentFileList.Count Then
                    '-- There is no recent file at the current position, so just make it
                    '-- the empty string
                    currentItem.Text = ""
                    currentItem.Visible = False
                    currentItem.Enabled = False
                Else
                    itemFileName = Me._recentFileList(menuIndex).Name
                    itemProjectId = Me._recentFileList(menuIndex).ProjectId
                    currentItem.Text = "&" & (menuIndex + 1).ToString & ". " & itemFileName
                    currentItem.Tag = itemProjectId
                    currentItem.Enabled = True
                    currentItem.Visible = True
                End If
            Catch ex As Exception
                currentItem.Text = ""
                currentItem.Visible = False
                currentItem.Enabled = False
            End Try
        Next

        currentItem = Nothing
    End Sub
#End Region

#Region " AbbreviateFileName "
    ''' <summary>
    ''' Compacts the file path for display in the menu item
    ''' </summary>
    ''' <param name="fileName">The full file path to compact</param>
    ''' <param name="maxCharacters">The maximum number of file name characters to use</param>
    ''' <returns>A compacted file path with no longer characters than maxCharacters</returns>
    ''' <remarks>
    ''' - Abbreviates file names as long as the file name is longer than
    '''   MaxCharacters.  If the filename is still too long, then the file
    '''   name portion is truncated.
    '''   - truncating the file name is done for robustness
    ''' </remarks>
    Private Function AbbreviateFileName(ByVal fileName As String, ByVal maxCharacters As Integer) As String
        ' Any exception, such as an invalid path, returns "Bad file name" instead of
        ' propagating.
        Try
            If fileName.Length <= maxCharacters Then
                Return fileName
            End If

            ' For example, "C:\data\runs\sample.prj" gives root "C:\", title "sample.prj", and
            ' pathPart "data\runs" after GetDirectoryName.
            Dim pathRoot As String = Path.GetPathRoot(fileName)
            Dim fileNamePart As String = Me.GetFileTitle(fileName)
            Dim pathPart As String = fileName.Substring(pathRoot.Length)
            pathPart = Path.GetDirectoryName(pathPart)

            '-- First, we want to find out what the filename is and what
            '-- the root portion and the extension of the current path is

            '-- Try to shorten the path portion of the string to get
            '-- the filename length down less than MaxCharacters
            pathRoot = pathRoot & "..." & Path.DirectorySeparatorChar

            ' After "...\" is added, the root is "C:\...\" (7 characters). With maxCharacters
            ' 22 and title length 10, 7 + 10 + 4 = 21 fits, so whole directories are added
            ' back.
            If pathRoot.Length + fileNamePart.Length + 4 <= maxCharacters Then
                '-- Other words, after adding "&..." and a backslash (4 characters),
                '-- it would be ok to add directories to the short path
                ' Abbreviate the path!
                Do Until pathPart = ""
                    Dim directoryPart As String

                    '-- Take one directory from the file name
                    directoryPart = Path.GetFileName(pathPart)
                    ' On a relative path with no separator, GetDirectoryName returns "", which
                    ' ends the loop.
                    pathPart = Path.GetDirectoryName(pathPart)

                    ' Continuing the example: "runs" fits (7 + 10 + 1 + 4 = 22), but "data"
                    ' would not (27), so the result is "C:\...\runs\sample.prj".
                    If pathRoot.Length + fileNamePart.Length + 1 + directoryPart.Length > maxCharacters Then
                        '-- Including this directory would make the file name too long,
                        '-- so get out now
                        Return pathRoot & fileNamePart
                    End If

                    '-- We're ok, so add the file name and get another directory
                    fileNamePart = directoryPart & Path.DirectorySeparatorChar & fileNamePart
                Loop
            Else
                '-- The path is already too long, so truncate the name of the file
                Dim sizeNeeded As Integer = pathRoot.Length + 8
                ' The title is cut to leave room for "...". With maxCharacters 12 and root
                ' length 7, 2 characters are kept, giving "C:\...\sa...". If maxCharacters is
                ' below root length plus 3, Substring throws and the Catch applies.
                If pathRoot.Length + fileNamePart.Length > maxCharacters Then
                    '-- Including the full filename puts us over the size limit,
                    '-- so start truncating the file name
                    fileNamePart = fileNamePart.Substring(0, maxCharacters - pathRoot.Length - 3) & "..."
                End If
            End If

            Return pathRoot & fileNamePart

        Catch
            Return "Bad file name"
        End Try
    End Function

    ''' <summary>
    ''' Extracts the file title from a full file path.
    ''' </summary>
    ''' <param name="fileName">The full file path.</param>
    ''' <returns>The file title, or the file name if it is unable to load
    ''' the file title.</returns>
    Private Function GetFileTitle(ByVal fileName As String) As String
        ' Retrieve the required buffer size
        Dim buffer As String = " "
        ' Called with length 0 to ask for the required buffer size. A positive result is that
        ' size.
        Dim bufferSize As Short = APIGetFileTitle(fileName, buffer, 0)

        If bufferSize > 0 Then
            ' The buffer is sized as requested and filled with NULs, so the title ends at the
            ' first NUL.
            buffer = New String(ControlChars.NullChar, bufferSize)
            bufferSize = APIGetFileTitle(fileName, buffer, CShort(buffer.Length))
        End If

        ' GetFileTitle returns 0 on success. Any other result falls back to Path.GetFileName.
        If bufferSize = 0 Then
            ' Success. Trim the buffer for a file name with a Null character (for visual basic and C, etc.)
            Dim delimPos As Integer = buffer.IndexOf(ControlChars.NullChar)
            ' Cuts at the first NUL. If delimPos is 0, the buffer is returned whole.
            If delimPos > 0 Then
                buffer = buffer.Substring(0, delimPos)
            End If

            Return buffer
        Else
            ' Error. Return the file name portion of the path.
            Return System.IO.Path.GetFileName(fileName)
        End If
    End Function
#End Region

End Class
