Imports System.IO
Imports System.Text

''' <summary>
''' A temporary disk file which is used by ProjectItem to read and write
''' [potentially big] data. The file is deleted when this class is disposed
''' or when the finalizer is called.
''' </summary>
Public Class ProjectItemTempFile
  Implements IDisposable

  Private _tempFileName As String = ""
  Private Const FILENAME_PREFIX As String = "pi~"

  ''' <summary>
  ''' Creates an instance of the ProjectItemTempFile class, including
  ''' a new disk file.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    _tempFileName = ProjectItemTempFile.GetTempFileName()
  End Sub

  ''' <summary>
  ''' Creates a unique temporary file name for a project item.
  ''' The file is created to prevent other instances from being
  ''' created with the same name.
  ''' </summary>
  ''' <returns>Unique full file name</returns>
  Public Shared Function GetTempFileName() As String

    ' One Random per call. Two calls started in the same clock tick draw the same names, but the
    ' CreateNew open below still keeps each returned file unique.
    Dim thisRandom As New Random()
    Dim fileinfo As FileInfo
    Dim filename As StringBuilder
    Dim noOfTries As Integer = 0

    Do
      filename = New StringBuilder(20)
      filename.Append(FILENAME_PREFIX)
      ' Next(0, 65535) yields 0 to 65534, so the name part is one to four hex digits; 255 gives
      ' "pi~FF.tmp".
      filename.Append(thisRandom.Next(0, 65535).ToString("X"))
      filename.Append(".tmp")

      fileinfo = New FileInfo(Path.Combine(Path.GetTempPath(), filename.ToString()))

      If Not fileinfo.Exists Then
        Try
          ' CreateNew throws if the file appeared after the Exists check, so the name is
          ' reserved by the open itself. A failure moves on to the next name.
          fileinfo.Open(FileMode.CreateNew).Close()
          Return fileinfo.FullName
        Catch ex As Exception
          'Try again with new name.
        End Try
      End If
      ' The counter runs from 0 through 100, so at most 101 names are tried before the fallback.
      noOfTries += 1
    Loop While (noOfTries <= 100)

    'We have not been able to make a temp file that does not already exist!
    'Fall back to the original method.
    Return Path.GetTempFileName
  End Function


  ''' <summary>
  ''' Gets the full name of the temporary file.
  ''' </summary>
  ''' <value>Full file path</value>
  Public ReadOnly Property TempFileName() As String
    Get
      Return _tempFileName
    End Get
  End Property

  ''' <summary>
  ''' Deletes the temporary file and releases unsed resources.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Clearing the name makes a second call, including the one from the finalizer, do nothing.
    ' Delete errors are swallowed so Dispose never throws.
    If _tempFileName IsNot Nothing Then
      Try
        If File.Exists(_tempFileName) Then
          File.Delete(_tempFileName)
        End If
      Catch
      End Try
      _tempFileName = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Finalize method deletes the temporary file if necessary.
  ''' </summary>
  Protected Overrides Sub Finalize()
    Me.Dispose()
    MyBase.Finalize()
  End Sub

End Class
