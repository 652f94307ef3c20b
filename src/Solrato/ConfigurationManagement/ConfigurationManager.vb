#Region "Imports"

Imports System
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Configuration
Imports System.Reflection
Imports System.IO
Imports System.Resources
Imports System.Text
Imports System.Windows.Forms
Imports Solrato.ConfigurationManagement.Configuration
Imports Solrato.LogManagement
Imports Microsoft.VisualBasic


#End Region

Namespace ConfigurationManagement

    ''' <Namespace>Solrato.ConfigurationManagement</Namespace>
    ''' <Class>ConfigurationManager</Class>
    ''' <Purpose>
    ''' The configuration management class. Handles all access to the configuration settings. The
    ''' class is implemented as a singleton. The Instance property is the access point to
    ''' the class. The configuration management layer works as a preproccessor and replaces the
    ''' configured directory paths with the actual paths.
    ''' </Purpose>
    ''' <References>System.Collections
    '''     System.Collections.Specialized
    '''     System.Configuration
    '''     System.IO
    '''     System.Reflection
    '''     System.Threading
    '''     System.Windows.Forms
    '''     Solrato.LogManagment.LogManager</References>
    ''' <Classes>IConfiguration
    '''     IniConfiguration
    '''     XmlConfiguration
    '''     IConfigurationSection
    '''     Log4Net.ILog</Classes>
    ''' <Enums>none</Enums>
    ''' <Exceptions>none</Exceptions>
    ''' <Example>  Dim objConfig As ConfigurationManager
    '''
    '''    ' Get a reference to the configuration settings:
    '''    objConfig = ConfigurationManager.Instance
    '''
    '''    ' Get the value of intCount key:
    '''    intCount = objConfig.GetIntegerSetting("intCount")
    '''    </Example>

    Public Class ConfigurationManager

#Region "Declarations"

        Public Const SOLRATO_NAMESPACE As String = "Solrato"
        Private Const _APPLICATION_DIRECTORY As String = "$(APPLICATION_DIRECTORY)"
        ''' <summary>
        ''' Length 24 of this placeholder is hard-coded as the skip offset wherever it is replaced.
        ''' Renaming the placeholder means changing every "+ 24" too.
        ''' </summary>
        Private Const _ASSEMBLY_DIRECTORY As String = "$(ASSEMBLY_DIRECTORY)"
        ''' <summary>
        ''' Length 21 of this placeholder is hard-coded as the skip offset wherever it is replaced.
        ''' Renaming it means changing every "+ 21" too.
        ''' </summary>
        Private Const _RULES_CONFIGURATION As String = "Solrato.ConfigurationManagement/rulesConfiguration"

        Private Const _BOOLEAN_TRUE As String = "true"

        Private _configurations As New Hashtable()
        ''' <summary>
        ''' Cache keyed by bare file name only, for example "Foo.dll.config" or an INI file name,
        ''' never by full path. Two assemblies with the same file name in different folders share
        ''' one entry. XML and INI configurations live in the same table.
        ''' </summary>
        Private Shared _log As log4net.ILog
        Private _resourceManager As ResourceManager

        Private _rules As NameValueCollection

        Private _frameworkAssembly As Assembly
        Private _frameworkAssemblyLocation As String
        ''' <summary>
        ''' This is the application domain base directory, not the folder this assembly was loaded
        ''' from.
        ''' </summary>
        Private _frameworkAssemblyConfigName As String

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Builds the single instance. It loads the probing rules once. Rules are not reread later,
        ''' and Refresh does not reread them.
        ''' </summary>
        Private Sub New()
            _resourceManager = New System.Resources.ResourceManager("ConfigurationManagement", Me.GetType().Assembly)
            _log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

            _frameworkAssembly = Assembly.GetExecutingAssembly()
            _frameworkAssemblyLocation = AppDomain.CurrentDomain.BaseDirectory
            ' Executing assembly name plus ".dll.config". For an assembly named "X" this gives
            ' "X.dll.config".
            _frameworkAssemblyConfigName = Assembly.GetExecutingAssembly().GetName().Name & ".dll.config"

            If (_log.IsDebugEnabled) Then
                _log.Debug("New: FrameworkAssemblyConfigName=" & _frameworkAssemblyConfigName & "  location:" & _frameworkAssemblyLocation)
            End If


            ' What rules apply?
            _rules = System.Configuration.ConfigurationManager.GetSection(_RULES_CONFIGURATION)
            ' Rules from the application configuration take precedence. The library's own file is
            ' only consulted when that section is absent.
            If (_rules Is Nothing) Then
                If (_log.IsDebugEnabled) Then
                    _log.Debug("New: Found no rules in system configuration")
                End If
                Try
                    ' _rules is still Nothing here, so this search uses the fixed no-rules order:
                    ' this directory, base directory, startup path. A ConfigurationException while
                    ' reading leaves _rules as Nothing, so all later searches also use that fixed
                    ' order.
                    Dim config As Configuration.XmlConfiguration = FindXmlConfiguration(_frameworkAssembly, _frameworkAssemblyConfigName, _frameworkAssemblyLocation, True)
                    If Not config Is Nothing Then
                        _rules = config.GetSection(_RULES_CONFIGURATION)
                    End If
                Catch ex As System.Configuration.ConfigurationException
                End Try
            Else
                If (_log.IsDebugEnabled) Then
                    _log.Debug("New: Found rules in system configuration")
                End If
            End If
        End Sub

#End Region

#Region "Instance"

        Private Shared _instance As ConfigurationManager
        '''<Function>
        '''   <Name>Instance</Name>
        '''   <Summary>Properties, methods and events used to access the shared configuration manager.</Summary>
        '''   <Returns>A shared ConfigurationManager.</Returns>
        '''   <Remarks>None</Remarks>
        '''</Function>
        Public Shared ReadOnly Property Instance() As ConfigurationManager
            Get
                ' Lock on the interned literal "instance" so concurrent first calls build at most
                ' one instance.
                System.Threading.Monitor.Enter("instance")
                Try
                    If _instance Is Nothing Then
                        _instance = New ConfigurationManager
                    End If
                Finally
                    System.Threading.Monitor.Exit("instance")
                End Try
                Return _instance

            End Get
        End Property


#End Region

#Region "Add/Set methods"

        Public ReadOnly Property FrameworkAssambly() As Assembly
            Get
                Return Me._frameworkAssembly
            End Get
        End Property

        Public ReadOnly Property FrameworkAssamblyConfigName() As String
            Get
                Return Me._frameworkAssemblyConfigName
            End Get
        End Property

        Public ReadOnly Property FrameworkAssemblyLocation() As String
            Get
                Return Me._frameworkAssemblyLocation
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Replaces placeholders in an arbitrary string without reading any configuration. Nothing
        ''' is returned as Nothing. Only the first occurrence of each placeholder is replaced, and
        ''' matching is case-sensitive. With the caller in C:\App\Bin,
        ''' "$(ASSEMBLY_DIRECTORY)\Log\a.log" becomes "C:\App\Bin\Log\a.log".
        ''' </summary>
        Public Function TranslateDirectorySetting(ByVal setting As String) As String

            Dim startPath As String
            Dim assemblyPath As String

            ' Resolves to whichever assembly called this public method. Moving this line into a
            ' shared helper would make it report this library instead.
            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyLocation As String

            ' Find the common replacements
            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)
            startPath = Application.StartupPath
            assemblyPath = callingAssemblyLocation

            ' Do a replace
            If Not setting Is Nothing Then
                Dim index As Integer = setting.IndexOf(_ASSEMBLY_DIRECTORY)
                ' assembly path
                If index > -1 Then
                    ' Skip 21 characters, the length of "$(ASSEMBLY_DIRECTORY)". Directory names
                    ' from Path.GetDirectoryName have no trailing backslash, so the setting must
                    ' supply its own "\".
                    setting = setting.Substring(0, index) & assemblyPath & setting.Substring(index + 21)
                End If
                '  app
                index = setting.IndexOf(_APPLICATION_DIRECTORY)
                If index > -1 Then
                    setting = setting.Substring(0, index) & startPath & setting.Substring(index + 24)
                End If
            End If

            ' return the result
            TranslateDirectorySetting = setting

        End Function


        ''' <Function>
        '''   <Name>Refresh</Name>
        '''   <Summary> Refreshes the configuration in the configuration management.</Summary>
        '''   <Param name="Name">None</Param>
        '''   <Returns>None</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Sub Refresh()

            Dim config As IConfiguration
            ' Refresh all settings
            Dim configEntries As IDictionaryEnumerator = _configurations.GetEnumerator()
            While configEntries.MoveNext()
                config = CType(configEntries.Value, IConfiguration)
                config.Refresh()
            End While

        End Sub


        ''' <Function>
        '''   <Name>GetConfiguration</Name>
        '''   <Summary>Get a configuration reference to the collection corresponding to the
        '''            configuration file of the calling assembly. This function is used when configuration handling
        '''            beyond what is provided by the ConfigurationManager is necessary.
        '''            </Summary>
        '''   <Param name="isReadOnly">Whether the configuration is opened read only.</Param>
        '''   <Returns>The configuration.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetConfiguration(ByVal isReadOnly As Boolean) As IConfiguration

            ' Looks up the calling assembly's XML configuration, keyed by "<assembly file
            ' name>.config", for example "Foo.dll.config".
            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If _configurations.ContainsKey(callingAssemblyname) Then
                ' A read-only request reuses the cached instance whatever mode it was loaded in.
                If isReadOnly Then
                    GetConfiguration = CType(_configurations.Item(callingAssemblyname), IConfiguration)
                Else
                    ' A writable request always loads a fresh instance and replaces the cached
                    ' one. Read-only callers then receive that writable instance.
                    GetConfiguration = CType(FindXmlConfiguration(callingAssembly, callingAssemblyname, callingAssemblyLocation, isReadOnly), IConfiguration)
                    If Not GetConfiguration Is Nothing Then
                        _configurations.Item(callingAssemblyname) = GetConfiguration
                    End If
                End If
            Else
                ' First request for this file name. The Add below is guarded by the ContainsKey
                ' check, since Hashtable.Add throws on a key already present.
                GetConfiguration = CType(FindXmlConfiguration(callingAssembly, callingAssemblyname, callingAssemblyLocation, isReadOnly), IConfiguration)
                ' Remember it
                If Not GetConfiguration Is Nothing Then
                    _configurations.Add(callingAssemblyname, GetConfiguration)
                End If
            End If


        End Function


#Region "Retreve/Get methods for the calling assembly"

        ''' <Function>
        '''   <Name>GetSetting</Name>
        '''   <Summary>Gets a specific setting. The name of the setting is the key in the calling
        '''            assemblies configuration. .Config files are used as source for this setting. If
        '''            the reference to an XML section is being used it have to be in the following format:
        '''            &lt;appSettings&gt;
        '''                    &lt;add key="log4net/appender[AppenderLabel]" value="..." /&gt;
        '''            &lt;/appSettings&gt;
        '''            Where the part before the last '/' names the section in
        '''            the .config and the part after it specifies the value to be chosen.
        '''            </Summary>
        '''   <Param name="name">The name of the setting.</Param>
        '''   <Returns>The configuration as a string.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetSetting(ByVal name As String) As String

            ' Every public getter captures its own caller and derives the file name and folder
            ' here. Example: C:\App\Bin\Foo.dll gives "Foo.dll.config" and C:\App\Bin.
            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            Return Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)

        End Function

        ''' <Function>
        '''   <Name>GetSetting</Name>
        '''   <Summary>Gets a specific setting whose key is the given number.
        '''            </Summary>
        '''   <Param name="value">The number used as key.</Param>
        '''   <Returns>The configuration as a string.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetSetting(ByVal value As Integer) As String

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            ' The number is used as a key in its decimal text form, so 5 looks up key "5".
            Return Me.GetSetting(value.ToString(), callingAssembly, callingAssemblyLocation, callingAssemblyname)

        End Function

        ''' <Function>
        '''   <Name>GetBooleanSetting</Name>
        '''   <Summary>Gets a specific setting. The name of the setting is the key in the calling
        '''            assemblies configuration. .Config files are used as source for this setting. If
        '''            the reference to an XML section is being used it have to be in the following format:
        '''            &lt;appSettings&gt;
        '''                    &lt;add key="log4net/appender[AppenderLabel]" value="true" /&gt;
        '''            &lt;/appSettings&gt;
        '''            Where the part before the last '/' names the section in
        '''            the .config and the part after it specifies the value to be chosen.
        '''            </Summary>
        '''   <Param name="name">The name of the setting.</Param>
        '''   <Returns>The configuration as a boolean.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetBooleanSetting(ByVal name As String) As Boolean

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            ' A missing setting reads as False. A present setting is True only when it equals
            ' "true" in any letter case.
            If Not result Is Nothing Then
                If result.ToLower().Equals(_BOOLEAN_TRUE) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End Function

        ''' <Function>
        '''   <Name>GetIntegerSetting</Name>
        '''   <Summary>Gets a specific setting. The name of the setting is the key in the calling
        '''            assemblies configuration. .Config files are used as source for this setting. If
        '''            the reference to an XML section is being used it have to be in the following format:
        '''            &lt;appSettings&gt;
        '''                    &lt;add key="log4net/appender[AppenderLabel]" value="12" /&gt;
        '''            &lt;/appSettings&gt;
        '''            Where the part before the last '/' names the section in
        '''            the .config and the part after it specifies the value to be chosen.
        '''            </Summary>
        '''   <Param name="name">The name of the setting.</Param>
        '''   <Returns>The configuration as a integer.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetIntegerSetting(ByVal name As String) As Integer

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                ' CInt converts with the current culture and rounds fractions to even: "2.5"
                ' becomes 2 and "3.5" becomes 4. Empty or non-numeric text throws
                ' InvalidCastException. A missing setting returns 0.
                Return CInt(result)
            Else
                Return 0
            End If

        End Function

        ''' <Function>
        '''   <Name>GetLongSetting</Name>
        '''   <Summary>Gets a specific setting. The name of the setting is the key in the calling
        '''            assemblies configuration. .Config files are used as source for this setting. If
        '''            the reference to an XML section is being used it have to be in the following format:
        '''            &lt;appSettings&gt;
        '''                    &lt;add key="log4net/appender[AppenderLabel]" value="12" /&gt;
        '''            &lt;/appSettings&gt;
        '''            Where the part before the last '/' names the section in
        '''            the .config and the part after it specifies the value to be chosen.
        '''            </Summary>
        '''   <Param name="name">The name of the setting.</Param>
        '''   <Returns>The configuration a long.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetLongSetting(ByVal name As String) As Long

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                ' CLng follows the same rules as CInt, only with a 64-bit range. A missing setting
                ' returns 0.
                Return CLng(result)
            Else
                Return 0L
            End If

        End Function

        ''' <Function>
        '''   <Name>GetDoubleSetting</Name>
        '''   <Summary>Gets a specific setting. The name of the setting is the key in the calling
        '''            assemblies configuration. .Config files are used as source for this setting. If
        '''            the reference to an XML section is being used it have to be in the following format:
        '''            &lt;appSettings&gt;
        '''                    &lt;add key="log4net/appender[AppenderLabel]" value="12" /&gt;
        '''            &lt;/appSettings&gt;
        '''            Where the part before the last '/' names the section in
        '''            the .config and the part after it specifies the value to be chosen.
        '''            </Summary>
        '''   <Param name="name">The name of the setting.</Param>
        '''   <Returns>The configuration as a double.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetDoubleSetting(ByVal name As String) As Double

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                ' Parsed with invariant culture and NumberStyles.Float. "1.5" works on every
                ' machine, while "1,5" or "1,000" throws FormatException.
                Return Double.Parse(result, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo)
            Else
                Return 0.0
            End If

        End Function

#End Region

#Region "Retreve/Get directory methods for the calling assembly"

        ''' <summary>
        ''' The default applies only when the setting is missing (Nothing). An empty value is
        ''' returned as "", not replaced by the default.
        ''' </summary>
        Public Function GetDefaultSetting(ByVal name As String, ByVal defaultValue As String) As String

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                Return result
            Else
                Return defaultValue
            End If

        End Function

        ''' <summary>
        ''' The integer is the key, in decimal text, not a value.
        ''' </summary>
        Public Function GetDefaultSetting(ByVal value As Integer, ByVal defaultValue As String) As String

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(value.ToString(), callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                Return result
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultBooleanSetting(ByVal name As String, ByVal defaultValue As Boolean) As Boolean

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            ' Only a missing setting yields defaultValue. Any present text other than "true" in
            ' some letter case yields False, even when the default is True.
            If Not result Is Nothing Then
                If result.ToLower().Equals(_BOOLEAN_TRUE) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return defaultValue
            End If

        End Function

        ''' <summary>
        ''' The first argument is the key in decimal text, for example 7 looks up "7". It is not a
        ''' value.
        ''' </summary>
        Public Function GetDefaultIntegerSetting(ByVal value As Integer, ByVal defaultValue As Integer) As Integer

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(value.ToString(), callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                ' A present but non-numeric or empty value throws instead of falling back to
                ' defaultValue.
                Return CInt(result)
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultIntegerSetting(ByVal name As String, ByVal defaultValue As Integer) As Integer

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                Return CInt(result)
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultLongSetting(ByVal name As String, ByVal defaultValue As Long) As Long

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                Return CLng(result)
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultDoubleSetting(ByVal name As String, ByVal defaultValue As Double) As Double

            Dim callingAssembly As Assembly = Assembly.GetCallingAssembly()
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim result As String

            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            result = Me.GetSetting(name, callingAssembly, callingAssemblyLocation, callingAssemblyname)
            If Not result Is Nothing Then
                ' A present but malformed value throws FormatException instead of falling back to
                ' defaultValue.
                Return Double.Parse(result, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo)
            Else
                Return defaultValue
            End If

        End Function

#Region "GetDirectorySetting"

        ''' <Function>
        '''   <Name>GetDirectorySetting</Name>
        '''   <Summary>Gets a specific setting. The name of the setting is the key in the calling
        '''            assemblies configuration. .Config files are used as source for this setting. If
        '''            the reference to an XML section is being used it have to be in the following format:
        '''            &lt;appSettings&gt;
        '''                    &lt;add key="log4net/appender[AppenderLabel]" value="$(APPLICATION_DIRECTORY)" /&gt;
        '''            &lt;/appSettings&gt;
        '''            Where the part before the last '/' names the section in
        '''            the .config and the part after it specifies the value to be chosen. The string replacement
        '''            is used then the configuration is retreved, i.e a replacement is done in the  values
        '''            of the setting as follows:
        '''            Real Path = System.Windows.Forms.Application.StartupPath
        '''            Configured Setting = "$(APPLICATION_DIRECTORY)\Log\Application.log"
        '''            New Setting = Real Path & "\Log\Application.log"
        '''            </Summary>
        '''   <Param name="name">The name of the setting.</Param>
        '''   <Returns>The configuration as a directory string.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetDirectorySetting(ByVal name As String) As String

            ' Like GetSetting, but placeholders in the value are resolved. $(ASSEMBLY_DIRECTORY)
            ' becomes the caller's folder and $(APPLICATION_DIRECTORY) becomes
            ' Application.StartupPath. Only the first occurrence of each is replaced. A missing
            ' setting returns Nothing.
            Dim startPath As String
            Dim assemblyPath As String

            Dim callingAssembly As Assembly
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim value As String

            callingAssembly = Assembly.GetCallingAssembly()
            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            assemblyPath = Path.GetDirectoryName(callingAssemblyLocation)
            startPath = Application.StartupPath


            value = Me.GetSetting(name, callingAssembly, assemblyPath, callingAssemblyname)

            If Not value Is Nothing Then
                Dim index As Integer
                index = value.IndexOf(_ASSEMBLY_DIRECTORY)
                If index > -1 Then
                    ' "$(ASSEMBLY_DIRECTORY)\Log" with the caller in C:\App\Bin gives
                    ' "C:\App\Bin\Log".
                    value = value.Substring(0, index) & assemblyPath & value.Substring(index + 21)
                End If
                ' app dir
                index = value.IndexOf(_APPLICATION_DIRECTORY)
                If index > -1 Then
                    value = value.Substring(0, index) & startPath & value.Substring(index + 24)
                End If
            End If

            GetDirectorySetting = value

        End Function

        Public Function GetDefaultDirectorySetting(ByVal name As String, ByVal defaultValue As String) As String

            Dim startPath As String
            Dim assemblyPath As String

            Dim callingAssembly As Assembly
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim value As String

            callingAssembly = Assembly.GetCallingAssembly()
            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            assemblyPath = Path.GetDirectoryName(callingAssemblyLocation)
            startPath = Application.StartupPath


            value = Me.GetSetting(name, callingAssembly, assemblyPath, callingAssemblyname)

            ' Placeholders are resolved only in configured values. defaultValue is returned as
            ' given, with no replacement.
            If Not value Is Nothing Then
                Dim index As Integer
                ' assembly path
                index = value.IndexOf(_ASSEMBLY_DIRECTORY)
                If index > -1 Then
                    value = value.Substring(0, index) & assemblyPath & value.Substring(index + 21)
                End If
                ' app
                index = value.IndexOf(_APPLICATION_DIRECTORY)
                If index > -1 Then
                    value = value.Substring(0, index) & startPath & value.Substring(index + 24)
                End If
                GetDefaultDirectorySetting = value
            Else
                GetDefaultDirectorySetting = defaultValue
            End If

        End Function

#End Region

#Region "GetBaseDirectorySetting"

        ''' <summary>
        ''' Same as GetDirectorySetting, except that $(ASSEMBLY_DIRECTORY) resolves to the
        ''' application domain base directory, not the caller's folder. The file searched is still
        ''' the caller's config.
        ''' </summary>
        Public Function GetBaseDirectorySetting(ByVal name As String) As String

            Dim startPath As String
            Dim basePath As String

            Dim callingAssembly As Assembly
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim value As String

            callingAssembly = Assembly.GetCallingAssembly()
            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            basePath = AppDomain.CurrentDomain.BaseDirectory
            startPath = Application.StartupPath

            value = Me.GetSetting(name, callingAssembly, Path.GetDirectoryName(callingAssemblyLocation), callingAssemblyname)

            If Not value Is Nothing Then
                Dim index As Integer
                index = value.IndexOf(_ASSEMBLY_DIRECTORY)
                If index > -1 Then
                    value = value.Substring(0, index) & basePath & value.Substring(index + 21)
                End If
                ' app dir
                index = value.IndexOf(_APPLICATION_DIRECTORY)
                If index > -1 Then
                    value = value.Substring(0, index) & startPath & value.Substring(index + 24)
                End If
            End If

            GetBaseDirectorySetting = value

        End Function

        ''' <summary>
        ''' Base directory variant with a default. As above, the default is returned without
        ''' placeholder replacement.
        ''' </summary>
        Public Function GetDefaultBaseDirectorySetting(ByVal name As String, ByVal defaultValue As String) As String

            Dim startPath As String
            Dim basePath As String

            Dim callingAssembly As Assembly
            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim value As String

            callingAssembly = Assembly.GetCallingAssembly()
            callingAssemblyLocation = callingAssembly.Location
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            basePath = AppDomain.CurrentDomain.BaseDirectory
            startPath = Application.StartupPath


            value = Me.GetSetting(name, callingAssembly, Path.GetDirectoryName(callingAssemblyLocation), callingAssemblyname)

            If Not value Is Nothing Then
                Dim index As Integer
                index = value.IndexOf(_ASSEMBLY_DIRECTORY)
                If index > -1 Then
                    value = value.Substring(0, index) & basePath & value.Substring(index + 21)
                End If
                ' app dir
                index = value.IndexOf(_APPLICATION_DIRECTORY)
                If index > -1 Then
                    value = value.Substring(0, index) & startPath & value.Substring(index + 24)
                End If
                GetDefaultBaseDirectorySetting = value
            Else
                GetDefaultBaseDirectorySetting = defaultValue
            End If

        End Function

#End Region

#End Region

#Region "Get a section"

        ''' <Function>
        '''   <Name>GetSection</Name>
        '''   <Summary>Gets a specific section for the calling assembly. The section is looked up
        '''            in the system configuration first and then in the configuration file of
        '''            the calling assembly. The return value may differ depending on the section read,
        '''            e.g. a NameValueCollection, a dictionary or a configuration section to be
        '''            interpreted by the caller.
        '''            </Summary>
        '''   <Param name="sectionName">The name of the section.</Param>
        '''   <Returns>The configuration.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>
        Public Function GetSection(ByVal sectionName As String) As Object

            Dim callingAssemblyname As String
            Dim callingAssemblyLocation As String
            Dim callingAssembly As Assembly

            callingAssembly = Assembly.GetCallingAssembly()
            callingAssemblyLocation = callingAssembly.Location
            ' C:\App\Bin\Foo.dll gives "Foo.dll.config" and "C:\App\Bin", the same as the
            ' Path-based split used elsewhere.
            callingAssemblyname = Path.GetFileName(callingAssemblyLocation) & ".config"
            callingAssemblyLocation = Path.GetDirectoryName(callingAssemblyLocation)

            If (_log.IsDebugEnabled) Then
                _log.Debug("GetSection: CallingAssemblyConfigName=" & callingAssemblyname & "  location:" & callingAssemblyLocation)
            End If

            Return GetXmlSection(callingAssembly, callingAssemblyname, callingAssemblyLocation, sectionName)

        End Function

#End Region

#Region "Non-calling assembly Get methods"

        ''' <summary>
        ''' INI files share the cache with XML configurations, keyed by the given file name. A file
        ''' name that is already cached returns that entry without searching again.
        ''' </summary>
        Public Function GetConfiguration(ByVal isReadOnly As Boolean, ByVal fileName As String) As IConfiguration

            If _configurations.ContainsKey(fileName) Then
                Return CType(_configurations.Item(fileName), IniConfiguration)
            Else
                Dim newConfig As IConfiguration = FindIniConfiguration(fileName)
                ' Remember it
                If Not newConfig Is Nothing Then
                    _configurations.Add(fileName, newConfig)
                End If
                Return newConfig
            End If

        End Function


        ''' <summary>
        ''' Reads a named INI file found through the rules. The name is passed whole: there is no
        ''' section/key split on "/" and no appSettings lookup. When no file is found, the result is
        ''' Nothing and nothing is cached.
        ''' </summary>
        Public Function GetSetting(ByVal name As String, ByVal fileName As String) As String

            Dim configObject As IConfiguration
            Dim result As String

            If (_log.IsDebugEnabled) Then
                _log.Debug("GetSetting: Name=" & name & " fileName=" & fileName)
            End If

            ' Do we have a configuration for the file?
            If _configurations.ContainsKey(fileName) Then
                ' A Cache object contains the configuration
                If (_log.IsDebugEnabled) Then
                    _log.Debug("GetSection: Cache contains configuration: '" & fileName & "'")
                End If
                configObject = CType(_configurations.Item(fileName), IConfiguration)
                result = configObject.GetSetting(name)
            Else
                If (_log.IsDebugEnabled) Then
                    _log.Debug("GetSection: Cache does NOT contain configuration: '" & fileName & "'")
                End If
                configObject = FindIniConfiguration(fileName)

                If Not configObject Is Nothing Then
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("GetSection: Loaded configuration")
                    End If
                    ' Remember the configuration
                    _configurations.Add(fileName, configObject)
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("GetSection: Added configuration to cache with as '" & fileName & "'")
                    End If
                    result = configObject.GetSetting(name)
                Else
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("GetSection: Found no configuration, returning nothing")
                    End If
                    Return Nothing
                End If
            End If
            Return result
        End Function


        Public Function GetDefaultSetting(ByVal name As String, ByVal defaultValue As String, ByVal fileName As String) As String

            Dim result As String
            ' Because the file-based GetSetting returns Nothing for a missing file as well as a
            ' missing key, the default also covers a file that cannot be found.
            result = Me.GetSetting(name, fileName)
            If Not result Is Nothing Then
                Return result
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultBooleanSetting(ByVal name As String, ByVal defaultValue As Boolean, ByVal fileName As String) As Boolean

            Dim result As String
            result = Me.GetSetting(name, fileName)
            If Not result Is Nothing Then
                If result.ToLower().Equals(_BOOLEAN_TRUE) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultIntegerSetting(ByVal name As String, ByVal defaultValue As Integer, ByVal fileName As String) As Integer

            Dim result As String
            result = Me.GetSetting(name, fileName)
            If Not result Is Nothing Then
                ' A present value that is empty or non-numeric throws InvalidCastException instead
                ' of returning defaultValue.
                Return CInt(result)
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultLongSetting(ByVal name As String, ByVal defaultValue As Long, ByVal fileName As String) As Long

            Dim result As String
            result = Me.GetSetting(name, fileName)
            If Not result Is Nothing Then
                Return CLng(result)
            Else
                Return defaultValue
            End If

        End Function

        Public Function GetDefaultDoubleSetting(ByVal name As String, ByVal defaultValue As Double, ByVal fileName As String) As Double

            Dim result As String
            result = Me.GetSetting(name, fileName)
            If Not result Is Nothing Then
                Return Double.Parse(result, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo)
            Else
                Return defaultValue
            End If

        End Function

        ''' <Function>
        '''   <Name>GetSection</Name>
        '''   <Summary>Gets a specific section in a file with the sectionName as root node. If the current
        '''            assembly has no relation to the file, other then the fact that solrato.configurationManagement
        '''            is run inside the assembly, this is the getsection method to use.
        '''            The section is read from an INI file.
        '''            </Summary>
        '''   <Param name="sectionName">The name of the section.</Param>
        '''   <Returns>The configuration.</Returns>
        '''   <Remarks>None</Remarks>
        ''' </Function>

        Public Function GetSection(ByVal sectionName As String, ByVal fileName As String) As Object

            ' A section read from a named INI file. The lookup order is cache, then search through
            ' the rules. When no file is found, the result is Nothing and nothing is cached.
            Dim configObject As IConfiguration
            Dim result As Object

            If (_log.IsDebugEnabled) Then
                _log.Debug("GetSection: sectionName=" & sectionName & " fileName=" & fileName)
            End If

            ' Do we have a configuration for the file?
            If _configurations.ContainsKey(fileName) Then
                ' A Cache object contains the configuration
                If (_log.IsDebugEnabled) Then
                    _log.Debug("GetSection: Cache contains configuration: '" & fileName & "'")
                End If
                configObject = CType(_configurations.Item(fileName), IConfiguration)
                result = configObject.GetSection(sectionName)
            Else
                If (_log.IsDebugEnabled) Then
                    _log.Debug("GetSection: Cache does NOT contain configuration: '" & fileName & "'")
                End If
                configObject = FindIniConfiguration(fileName)

                If Not configObject Is Nothing Then
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("GetSection: Loaded configuration")
                    End If
                    ' Remember the configuration
                    _configurations.Add(fileName, configObject)
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("GetSection: Added configuration to cache as '" & fileName & "'")
                    End If
                    result = configObject.GetSection(sectionName)
                Else
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("GetSection: Found no configuration, returning nothing")
                    End If
                    Return Nothing
                End If
            End If
            Return result
        End Function


#End Region

#Region "Deffered methods"

        ''' <summary>
        ''' Application configuration always wins. The caller's own file is only consulted when the
        ''' section is absent or unreadable there. A file found here is cached under its bare name
        ''' for every later lookup.
        ''' </summary>
        Friend Function GetXmlSection(ByVal callingAssembly As Assembly, ByVal callingAssemblyConfigName As String, ByVal callingAssemblyLocation As String, ByVal sectionName As String) As Object

            Dim configObject As XmlConfiguration
            Dim result As Object = Nothing

            If (_log.IsDebugEnabled) Then
                _log.Debug("GetXmlSection: sectionName=" & sectionName & " callingAssemblyConfigName=" & callingAssemblyConfigName & "  location:" & callingAssemblyLocation)
            End If

            ' is there a section for us in system configuration
            Try
                ' A malformed section in the application configuration throws
                ' ConfigurationException. It is logged and treated as missing, so the search falls
                ' through to the caller's file.
                result = System.Configuration.ConfigurationManager.GetSection(sectionName)
            Catch ex As System.Configuration.ConfigurationException
                If (_log.IsDebugEnabled) Then
                    _log.Debug("Private GetSection: got an configuration exception: " & ex.Message)
                End If
            End Try

            ' Nothing in the system configiguration
            If result Is Nothing Then
                If (_log.IsDebugEnabled) Then
                    _log.Debug("GetXmlSection: Section does NOT exist in System Configuration")
                End If

                ' Do we have a file configuration for our calling assembly?
                If _configurations.ContainsKey(callingAssemblyConfigName) Then
                    result = CType(_configurations.Item(callingAssemblyConfigName), IConfiguration).GetSection(sectionName)
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("GetXmlSection: _configurations.ContainsKey " & callingAssemblyConfigName)
                    End If

                Else
                    ' Read-only load. A later writable GetConfiguration replaces this cached
                    ' entry.
                    configObject = FindXmlConfiguration(callingAssembly, callingAssemblyConfigName, callingAssemblyLocation, True)

                    If Not configObject Is Nothing Then
                        ' Remember the configuration
                        SyncLock _configurations
                            _configurations.Item(callingAssemblyConfigName) = configObject
                        End SyncLock
                        result = configObject.GetSection(sectionName, callingAssembly)
                    Else
                        If (_log.IsDebugEnabled) Then
                            _log.Debug("GetXmlSection: configuration is nothing")
                        End If
                        Return Nothing
                    End If
                End If
            ElseIf (_log.IsDebugEnabled) Then
                _log.Debug("GetXmlSection: Section exist in System Configuration: " & result.ToString())
            End If

            Return result

        End Function


        ''' <summary>
        ''' Shared lookup behind all caller-based getters. name must not be Nothing.
        ''' </summary>
        Private Function GetSetting(ByVal name As String, ByVal callingAssembly As Assembly, ByVal callingAssemblyLocation As String, ByVal callingAssemblyConfigName As String) As String

            Dim configObject As IConfiguration
            Dim result As String = Nothing
            Dim mainSection As Object
            Dim sectionName As String
            Dim valueName As String
            Dim lastIndex As Integer

            If (_log.IsDebugEnabled) Then
                _log.Debug("GetSetting: name=" & name & " callingAssemblyConfigName=" & callingAssemblyConfigName & "  location:" & callingAssemblyLocation)
            End If

            'Find the section name and the key name
            If name.IndexOf("/") > -1 Then
                ' The split is at the last "/": "log4net/appender[A]" gives section "log4net" and
                ' key "appender[A]", and "a/b/c" gives section "a/b" and key "c".
                lastIndex = name.LastIndexOf("/")
                sectionName = name.Substring(0, lastIndex)
                valueName = name.Substring(lastIndex + 1)

                'Get the setting
                mainSection = GetXmlSection(callingAssembly, callingAssemblyConfigName, callingAssemblyLocation, sectionName)
                ' What kind of section do we have?
                If TypeOf mainSection Is NameValueCollection Then
                    result = CType(mainSection, NameValueCollection)(valueName)
                ElseIf TypeOf mainSection Is IDictionary Then
                    result = CStr(CType(mainSection, IDictionary)(valueName))

                ElseIf TypeOf mainSection Is IConfigurationSection Then
                    result = CType(mainSection, IConfigurationSection).GetSetting(valueName)
                End If
            Else
                ' A plain key is looked up in the application's appSettings first. The caller's
                ' own file is read only when it is absent there, so an application can override
                ' any plain key.
                result = System.Configuration.ConfigurationManager.AppSettings.Item(name)
                If result Is Nothing Then
                    ' Do we have a file configuration for our calling assembly?
                    If _configurations.ContainsKey(callingAssemblyConfigName) Then
                        configObject = CType(_configurations.Item(callingAssemblyConfigName), IConfiguration)
                        result = configObject.GetSetting(name)
                    Else
                        configObject = FindXmlConfiguration(callingAssembly, callingAssemblyConfigName, callingAssemblyLocation, True)

                        If Not configObject Is Nothing Then
                            ' Remember the configuration
                            SyncLock _configurations
                                _configurations.Item(callingAssemblyConfigName) = configObject
                            End SyncLock
                            result = configObject.GetSetting(name)
                        Else
                            Return Nothing
                        End If
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Finds "&lt;assembly&gt;.config" for a caller and returns Nothing, with an error logged
        ''' listing every path tried, when no candidate exists. The first existing file wins. An
        ''' existing file is returned even if its content is not checked here.
        ''' </summary>
        Private Function FindXmlConfiguration(ByVal callingAssembly As Assembly, ByVal callingAssemblyName As String, ByVal callingAssemblyDirectory As String, ByVal isReadOnly As Boolean) As XmlConfiguration

            Dim startPath As String
            Dim configurationPath As String = Nothing
            Dim sb As StringBuilder
            startPath = Application.StartupPath
            sb = New StringBuilder
            ' Do we have any configuration files to rely on?
            If _rules Is Nothing Then
                ' We have no rules, just the name of the file
                If Not callingAssemblyDirectory.EndsWith("\") Then
                    callingAssemblyDirectory &= "\"
                End If
                If Not startPath.EndsWith("\") Then
                    startPath &= "\"
                End If
                If (_log.IsDebugEnabled) Then
                    _log.Debug("FindXmlConfiguration: Found no rules")
                End If
                ' First try with assembly directory
                sb.Append(callingAssemblyDirectory & callingAssemblyName & vbCrLf)
                sb.Append(startPath & callingAssemblyName)

                If (_log.IsDebugEnabled) Then
                    _log.Debug("FindXmlConfiguration: Trying " & callingAssemblyDirectory & callingAssemblyName)
                End If
                ' Already there, isn't it?
                If File.Exists(callingAssemblyDirectory & callingAssemblyName) Then
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("Found a '" & callingAssemblyName & "' in :" & callingAssemblyDirectory)
                    End If
                    configurationPath = callingAssemblyDirectory & callingAssemblyName
                Else
                    ' Try with the base directory (ie. the place where solrato.framework.dll is)
                    callingAssemblyDirectory = AppDomain.CurrentDomain.BaseDirectory & "\"
                    sb.Append(callingAssemblyDirectory & callingAssemblyName & vbCrLf)
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("FindXmlConfiguration: Trying " & callingAssemblyDirectory & callingAssemblyName)
                    End If
                    ' Already there, isn't it?
                    If File.Exists(callingAssemblyDirectory & callingAssemblyName) Then
                        If (_log.IsDebugEnabled) Then
                            _log.Debug("Found a '" & callingAssemblyName & "' in :" & callingAssemblyDirectory)
                        End If
                        configurationPath = callingAssemblyDirectory & callingAssemblyName
                    Else

                        ' Lets try with the current directory
                        sb.Append(startPath & callingAssemblyName)
                        If (_log.IsDebugEnabled) Then
                            _log.Debug("FindXmlConfiguration: Trying " & startPath & "\" & callingAssemblyName)
                        End If

                        ' Already there, isn't it?
                        If File.Exists(startPath & callingAssemblyName) Then
                            If (_log.IsDebugEnabled) Then
                                _log.Debug("Found '" & callingAssemblyName & "' in :" & startPath)
                            End If
                            configurationPath = startPath & callingAssemblyName
                        Else
                            ' No luck, the configuration is not where expected
                            _log.Error("FindXmlConfiguration: No success in locating the configuration in:" & vbCrLf & sb.ToString())
                            Return Nothing
                        End If
                    End If
                End If
            Else
                ' We have some rules. Go through them and find out the configuration file
                If (_log.IsDebugEnabled) Then
                    _log.Debug("FindXmlConfiguration: Found rules")
                End If
                Dim ruleValue, ruleValueOrg As String
                ruleValue = Nothing
                Dim rules, index As Int32
                Dim folderOrg As String = Nothing
                Dim found As Boolean = False
                ' Rules are tried in numeric order. A lower number means higher priority, and the
                ' loop stops at the first existing file.
                For rules = 1 To _rules.Count
                    ruleValue = _rules.Item("rule" & rules)
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("FindXmlConfiguration: rule" & rules & "=" & ruleValue)
                    End If

                    ' First check if the directory contains ASSEMBLY_DIRECTORY variable. If so
                    ' Copy the rule and replace it with AppDomain.Current.BaseDirectory.
                    ' That means that we first try the calling assembly Directory
                    ' (e.g. Cpe.Messageserver.Service, then try the base directory (i.e. the place where the framework is) 
                    ' P.S: The ruleValue for the framework itself mentions only ASSEMBLY_DIRECTORY as source.
                    ' P.S.1: The assemblyPath given to GetConfiguration is always the calling assembly directory. 
                    ' In the case that solrato.framework is the calling assembly, both directories gives the same result (i.e. the framework folder)
                    ' First check for AssemblyDirectory
                    index = ruleValue.IndexOf(_ASSEMBLY_DIRECTORY)
                    ' A rule with $(ASSEMBLY_DIRECTORY) yields two candidates: first the caller's
                    ' folder, then the application domain base directory. With rule
                    ' "$(ASSEMBLY_DIRECTORY)\Cfg" and the caller in C:\App\Plugins, the first
                    ' probe is C:\App\Plugins\Cfg\<name>.
                    If index > -1 Then
                        ruleValueOrg = ruleValue
                        ruleValue = ruleValue.Substring(0, index) & callingAssemblyDirectory & ruleValue.Substring(index + 21)
                        folderOrg = ruleValueOrg.Substring(0, index) & AppDomain.CurrentDomain.BaseDirectory & ruleValueOrg.Substring(index + 21)
                    End If
                    ' Then check for AppDomain stuff
                    index = ruleValue.IndexOf(_APPLICATION_DIRECTORY)
                    ' $(APPLICATION_DIRECTORY) is replaced after the assembly placeholder. It is
                    ' applied only to the first candidate; the base-directory candidate keeps it
                    ' as literal text.
                    If index > -1 Then
                        ruleValue = ruleValue.Substring(0, index) & startPath & ruleValue.Substring(index + 24)
                    End If

                    ' Add a tailing '\' if missing
                    If Not ruleValue.EndsWith("\") Then
                        ruleValue = ruleValue & "\"
                    End If
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("FindXmlConfiguration: Trying " & ruleValue & callingAssemblyName)
                    End If
                    sb.Append(ruleValue & callingAssemblyName & vbCrLf)
                    ' Already there, isn't it?
                    If File.Exists(ruleValue & callingAssemblyName) Then
                        If (_log.IsDebugEnabled) Then
                            _log.Debug("Found a '" & callingAssemblyName & "' in :" & ruleValue)
                        End If
                        configurationPath = ruleValue & callingAssemblyName
                        found = True
                        Exit For
                    ElseIf Not folderOrg Is Nothing Then
                        ' We didn't find it in the first place. Try with the second one
                        ' Add a tailing '\' if missing
                        If Not folderOrg.EndsWith("\") Then
                            folderOrg = folderOrg & "\"
                        End If
                        If (_log.IsDebugEnabled) Then
                            _log.Debug("FindXmlConfiguration: and " & folderOrg & callingAssemblyName)
                        End If
                        sb.Append(folderOrg & callingAssemblyName & vbCrLf)
                        ' Already there, isn't it?
                        If File.Exists(folderOrg & callingAssemblyName) Then
                            If (_log.IsDebugEnabled) Then
                                _log.Debug("Found a '" & callingAssemblyName & "' in :" & folderOrg)
                            End If
                            configurationPath = folderOrg & callingAssemblyName
                            found = True
                            Exit For
                        End If
                    End If
                    ' If not found make folderOrg nothing
                    ' so that we don't use the historic value
                    folderOrg = Nothing
                Next


                ' No rule matched. No further fallback is attempted, even to the fixed no-rules
                ' folders.
                If Not found Then
                    _log.Error("FindXmlConfiguration: No success in locating the configuration in:" & vbCrLf & sb.ToString())
                    Return Nothing
                End If
            End If


            ' configurationPath is set on every path that reaches here, since each "not found"
            ' branch has already returned Nothing.
            Return New Configuration.XmlConfiguration(callingAssemblyName, configurationPath, isReadOnly, callingAssembly)

        End Function

        ''' <summary>
        ''' Finds an INI file by bare file name. Without rules, only Application.StartupPath is
        ''' searched. With rules, each rule folder is searched in numeric order.
        ''' </summary>
        Private Function FindIniConfiguration(ByVal fileName As String) As IConfiguration

            Dim startPath As String
            Dim configurationPath As String = Nothing
            Dim sb As StringBuilder
            startPath = Application.StartupPath
            sb = New StringBuilder

            ' Do we have any configuration files to rely on?

            If Not startPath.EndsWith("\") Then
                startPath = startPath & "\"
            End If

            If _rules Is Nothing Then
                ' We have no rules, just the name of the file
                If (_log.IsDebugEnabled) Then
                    _log.Debug("FindIniConfiguration: Found no rules")
                End If
                sb.Append(startPath & fileName & vbCrLf)

                If (_log.IsDebugEnabled) Then
                    _log.Debug("FindXmlConfiguration: Trying " & startPath & fileName)
                End If
                ' Already there, isn't it?
                If File.Exists(startPath & fileName) Then
                    If (_log.IsDebugEnabled) AndAlso (_log.IsDebugEnabled) Then
                        _log.Debug("Found '" & fileName & "' in :" & startPath)
                    End If
                    configurationPath = startPath & fileName
                Else
                    ' No luck, the configuration is not where expected
                    _log.Error("FindIniConfiguration: No success in locating the configuration in:" & vbCrLf & sb.ToString())
                    Return Nothing
                End If
            Else
                ' We have some rules. Go through them and find out the configuration file
                Dim found As Boolean = False
                Dim ruleValue As String
                Dim rules, index As Int32

                ' Only $(APPLICATION_DIRECTORY) is resolved for INI files. A rule using
                ' $(ASSEMBLY_DIRECTORY) keeps that text literally in the probed path. The same
                ' rule1 to ruleN numbering applies as in FindXmlConfiguration.
                For rules = 1 To _rules.Count
                    ruleValue = _rules.Item("rule" & rules)
                    index = ruleValue.IndexOf(_APPLICATION_DIRECTORY)
                    If index > -1 Then
                        ruleValue = ruleValue.Substring(0, index) & startPath & ruleValue.Substring(index + 24)
                    End If

                    ' Add a tailing '\' if missing
                    If Not ruleValue.EndsWith("\") Then
                        ruleValue = ruleValue & "\"
                    End If
                    If (_log.IsDebugEnabled) Then
                        _log.Debug("FindIniConfiguration: Trying " & ruleValue & fileName)
                    End If
                    sb.Append(ruleValue & fileName & vbCrLf)
                    ' Already there, isn't it?
                    If File.Exists(ruleValue & fileName) Then
                        configurationPath = ruleValue & fileName
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    _log.Error("FindIniConfiguration: No success in locating the configuration in:" & vbCrLf & sb.ToString())
                    Return Nothing
                End If
            End If
            ' INI configurations are always opened read-only.
            Return New Configuration.IniConfiguration(fileName, configurationPath, True)
        End Function

#End Region

    End Class

End Namespace
