Imports System.IO
Imports System.Reflection           ' Assembly.GetExecutingAssembly().Location()
Imports Solrato.LogManagement       ' LogManager

Namespace DataAccessLayer
''' <summary>
''' Class for handling database connection string
''' </summary>
''' <remarks>
''' <list type="bullet">
''' <item>Access to Solrato.LogManagement<description>Needed by log system</description></item>
''' <item>Access to Solrato.X100.DatabaseInterface.My.InternalXmlHelper<description>Needed to access content of the connections.config file.</description></item>
''' <item>Access to Linq and System.Xml.Linq<description>Needed to access the content of the connections.config file.</description></item>
''' </list>
''' </remarks>
Public Class ConnectionStringHandler

#Region "Class properties"
    ''' <summary>
    ''' This field is shared, so it survives ResetConnection. It holds the requested alias until an
    ''' instance is built, then the name of the entry actually used.
    ''' </summary>
    Private Shared _selectedConnectionName As String
#End Region

#Region "Class properties"
    ''' <summary> flag specifing requested connection alias </summary>
    Public Const ConnectionNameFlag As String = "-alias"
#End Region

#Region "Singleton class"
    ''' <summary>Singleton representation of this class</summary>
    Private Shared _instance As ConnectionStringHandler = Nothing
#End Region

#Region "Class constructor(s)"
    ''' <remarks>Singleton constructor to avoid creating multiple instances with repeating access to DB.</remarks>
    Private Sub New()
        ' Any failure here, including a missing file or a file with no add entry, surfaces as
        ' DBCouldNotReadConnectionStringValues.
        Try
            Dim connectionElement As XElement = Me.GetSelectedConnectionString()
            ' This overwrites the requested name with the one used, so after a fallback
            ' SelectedConnectionName reports the first entry, not the requested alias.
            _selectedConnectionName = connectionElement.@name
            _connectionString = connectionElement.@connectionString
        Catch ex As Exception
            Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DBCouldNotReadConnectionStringValues)
        End Try

    End Sub


#End Region

#Region "Class methods"

    ''' <summary>
    ''' The copy under CommonApplicationData\Solrato\Solrato X100 is preferred and is seeded from
    ''' the assembly folder. If neither file exists the path is still returned, and loading it fails
    ''' later. A missing folder is created before the copy.
    ''' </summary>
    Public Shared Function GetFilePathFor(ByVal fileName As String) As String
        Dim connectionsFilePath As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Solrato/Solrato X100/"), fileName)
        If (Not File.Exists(connectionsFilePath)) Then
            Dim sourceFilesPath As String = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location()), fileName)
            If (File.Exists(sourceFilesPath)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(connectionsFilePath))
                File.Copy(sourceFilesPath, connectionsFilePath)
            End If
        ElseIf (File.ReadAllLines(connectionsFilePath).Length < 3) Then
            ' If there is not sufficiend data in the connections.config file then overwrite it
            Dim sourceFilesPath As String = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location()), fileName)
            If (File.Exists(sourceFilesPath)) Then
                ' File.Copy without the overwrite flag throws when the target exists, so the file
                ' is deleted first.
                File.Delete(connectionsFilePath)
                File.Copy(sourceFilesPath, connectionsFilePath)
            End If
        End If
        Return connectionsFilePath
    End Function

#End Region

#Region "Class properties"

#Region "Get"

    ''' <summary>Readonly property connection string gets the current connection string.</summary>
    Public ReadOnly Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
    End Property

    Public ReadOnly Property SelectedConnectionName() As String
        Get
            Return _selectedConnectionName
        End Get
    End Property

    ''' <summary>
    ''' The last -alias wins and needs a value after it. Both tokens are removed so later argument
    ''' parsing does not see them. Example: {"-x", "-ALIAS", "Lab2"} gives "Lab2" and leaves {"-x"}.
    ''' A trailing -alias without a value stays in the list and the name becomes empty, which
    ''' selects the first entry.
    ''' </summary>
    Public Shared Sub ExtractSelectedConnectionName(ByVal commandLineArgs As List(Of String))
        Dim selectedConnectionNameIndex As Int32 = commandLineArgs.FindLastIndex(Function(arg) String.Equals(arg, ConnectionStringHandler.ConnectionNameFlag, _
                                                                                                StringComparison.OrdinalIgnoreCase))
        Dim connectionName As String = String.Empty
        If (selectedConnectionNameIndex >= 0) And (selectedConnectionNameIndex < commandLineArgs.Count - 1) Then
            connectionName = commandLineArgs(selectedConnectionNameIndex + 1).Trim()
            commandLineArgs.RemoveRange(selectedConnectionNameIndex, 2) ' Delete command line alias argument and value
        End If
        ' Assign new connection name
        AssignSelectedConnectionName(connectionName)
    End Sub

    ''' <summary>
    ''' Dropping the instance makes the next Instance access reread the file with the new name.
    ''' </summary>
    Public Shared Sub AssignSelectedConnectionName(ByVal selectedConnectionName As String)
        _selectedConnectionName = selectedConnectionName
        ResetConnection()
    End Sub

    ''' <summary>
    ''' The order follows the file, which matters because the first entry is the fallback.
    ''' </summary>
    Public Shared Function GetConnectionElements() As XElement()
        Dim elements As IEnumerable(Of XElement) = XElement.Load( _
                                    ConnectionStringHandler.GetFilePathFor("connections.config")) _
                                    .Descendants("add")
        Return elements.Select(Function(conn As XElement) conn).ToArray
    End Function

    ''' <summary>
    ''' The name match is ordinal and case-sensitive, unlike the match on the -alias flag itself.
    ''' </summary>
    Private Shared Function GetSelectedConnectionString() As XElement
        ' Get all elements from connections.config
        Dim elements As XElement() = GetConnectionElements()

        ' Check if a required connection name was selected
        Dim selectedConnection As XElement = elements _
                                            .FirstOrDefault(Function(conn As XElement) String.Equals(conn.@name, _
                                                                                                     _selectedConnectionName, _
                                                                                                     StringComparison.Ordinal))

        ' In case no connection name was selected or invalid connection name was selected 
        ' use the first connection in the connections.config
        If (selectedConnection Is Nothing) Then
            ' First throws InvalidOperationException when the file has no add entries.
            selectedConnection = elements.First
        End If

        ' Log used connection information
        Dim log As log4net.ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)
        If (log.IsInfoEnabled = True) Then
            log.Info(String.Concat("Selected connection name: ", If(Not String.IsNullOrEmpty(_selectedConnectionName), _selectedConnectionName, "N/A")))
            log.Info(String.Concat("Used connection name: ", selectedConnection.@name))
            ' Password and pwd values are masked before logging, keeping the key's case:
            ' "Pwd=abc;Server=s" logs as "Pwd=*****;Server=s". The If covers a missing
            ' connectionString attribute, since Regex.Replace rejects Nothing.
            log.Info(String.Concat("Used connection string: ", System.Text.RegularExpressions.Regex.Replace(If(selectedConnection.@connectionString, String.Empty), "(password|pwd)\s*=[^;]*", "$1=*****", System.Text.RegularExpressions.RegexOptions.IgnoreCase)))
        End If

        Return selectedConnection
    End Function

    ''' <summary>
    ''' Entries without a name attribute yield Nothing.
    ''' </summary>
    Public Shared Function GetConnectionNames() As IEnumerable(Of String)
        Return GetConnectionElements() _
               .Select(Function(conn As XElement) conn.@name)
    End Function


    Private _connectionString As String

#End Region

#End Region

    Public Shared ConnectionResult As String = "test"

    ''' <summary>Readonly property Instance gets the singelton instance.</summary>
    ''' <value>Instance</value>
    ''' <returns>The singleton instance.</returns>
    Public Shared ReadOnly Property Instance() As ConnectionStringHandler
        Get
            ' The instance is built lazily, so the file is read on the first access after each
            ' reset.
            If (_instance Is Nothing) Then
                _instance = New ConnectionStringHandler()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Only the instance is cleared; the shared selected name is kept.
    ''' </summary>
    Public Shared Sub ResetConnection()
        _instance = Nothing
    End Sub

End Class
End Namespace
