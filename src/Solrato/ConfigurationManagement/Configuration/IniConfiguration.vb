Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Resources
Imports Solrato.ExceptionManagement
Imports Solrato.LogManagement
Imports log4net

Namespace ConfigurationManagement.Configuration
    ''' <summary>
    ''' Represents an in-memory object for storing settings/variables for an application.
    ''' </summary>
    ''' <remarks>
    ''' Uses VB code conventions (1st letter of method is uppercase) 
    ''' </remarks>
    Public Class IniConfiguration
        Implements IConfiguration

#Region "Class Globals"

        ''' <summary>
        ''' Maps each lowered section name to its original spelling, so saved headers keep their
        ''' case. It holds one entry per lowered name across both section maps, so a name cannot be
        ''' both a key/value and a text section.
        ''' </summary>
        Private _filePath As String
        Private _name As String
        ''' <summary>
        ''' Lowered section name to a Hashtable of lowered key names and raw value strings.
        ''' </summary>
        Private _sectionNames As New Hashtable     '// Contains alternative section names
        ''' <summary>
        ''' Lowered section name to an ArrayList of trimmed lines, kept as written.
        ''' </summary>
        Private _keyValueSections As Hashtable
        Private _textSections As Hashtable
        Private _readonly As Boolean = False
        ''' <summary>
        ''' Shared, and reassigned by every constructor call.
        ''' </summary>
        Private Shared _log As ILog
        Private Shared _resourceManager As ResourceManager

#End Region

#Region " Constructors/Destructors "

        ''' <summary>
        ''' Creates an empty configuration with no file path. LoadConfiguration then does nothing,
        ''' and the parameterless SaveConfiguration throws NoFilePath.
        ''' </summary>
        Public Sub New(ByVal configurationName As String)
            MyBase.New()
            _name = configurationName
            '// Setup logging.
            _resourceManager = New ResourceManager("ConfigurationManagement", Me.GetType().Assembly)
            _log = Solrato.LogManagement.LogManager.GetLogger(MethodInfo.GetCurrentMethod.DeclaringType)
            _keyValueSections = New Hashtable
            _textSections = New Hashtable
        End Sub

        ''' <summary>
        ''' Reads the file at once, so a missing or unreadable file throws CannotReadFile from the
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal configurationName As String, ByVal filePath As String, _
         ByVal isReadonly As Boolean)
            MyBase.New()
            _name = configurationName
            _filePath = filePath
            _readonly = isReadonly
            '// Setup logging.
            _resourceManager = New ResourceManager("ConfigurationManagement", Me.GetType().Assembly)
            _log = Solrato.LogManagement.LogManager.GetLogger(MethodInfo.GetCurrentMethod.DeclaringType)
            LoadConfigurationFile(filePath)
        End Sub

#End Region

        '/* Properties
        '---------------------------------------------------------------------*/

#Region " Class Property Declarations "

        Public ReadOnly Property FilePath() As String Implements IConfiguration.FilePath
            Get
                Return _filePath
            End Get
        End Property

#End Region

        '/* Public methods
        '---------------------------------------------------------------------*/

#Region " Public Methods "

        ''' <summary>
        ''' Loads config from an Ini file.
        ''' </summary>
        Public Sub LoadConfiguration() Implements IConfiguration.LoadConfiguration
            ' Without a path this returns quietly. Refresh does not make this check.
            If Not _filePath Is Nothing Then
                LoadConfigurationFile(_filePath)
            End If
        End Sub

        ''' <summary>
        ''' Saves config to an Ini file.
        ''' </summary>
        Public Sub SaveConfiguration() Implements IConfiguration.SaveConfiguration
            ' The read-only check comes first, so a read-only configuration with no path reports
            ' IsReadOnly rather than NoFilePath.
            If Not _readonly Then
                If Not _filePath Is Nothing Then
                    Dim stream As StreamWriter = Nothing
                    ' The text is built before the file is opened. Opening with append False
                    ' empties the existing file.
                    Dim configuration As String = GenerateText()

                    ' Write failures are logged and rethrown, as by the overload taking a file name.
                    Try
                        ' StreamWriter instances can throw a variety of exceptions,
                        ' including I/O exceptions, if something goes wrong.
                        ' We catch that here and throw a ConfigurationException.
                        stream = New StreamWriter(_filePath, False, System.Text.Encoding.GetEncoding(1252))
                        ' Written as Windows-1252, the same encoding LoadConfigurationFile reads
                        ' with, so a reload sees the same characters.
                        stream.Write(configuration.ToCharArray)
                        stream.Flush()
                        stream.Close()
                    Catch ex As Exception
                        ExceptionManager.Instance.LogException(ex)
                        Throw New ConfigurationException(ConfigurationExceptionType.ConfigurationCouldNotBeSaved, ex)
                    Finally
                        If Not stream Is Nothing Then
                            ' A close after a failed write retries the flush and throws again; the
                            ' handle is released all the same.
                            Try
                                stream.Close()
                            Catch
                            End Try
                        End If
                    End Try
                Else
                    Throw New ConfigurationException(ConfigurationExceptionType.NoFilePath)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If
        End Sub

        ''' <summary>
        ''' Saves config to an Ini file.
        ''' </summary>
        ''' <param name="fileName">file name</param>
        Public Sub SaveConfiguration(ByVal fileName As String) Implements IConfiguration.SaveConfiguration
            ' Writes to the given file only. _filePath is not changed, so later saves and
            ' refreshes still use the original file.
            If Not _readonly Then
                Dim stream As StreamWriter = Nothing
                Dim configuration As String = GenerateText()

                Try
                    ' StreamWriter instances can throw a variety of exceptions,
                    ' including I/O exceptions, if something goes wrong.
                    ' We catch that here and throw a ConfigurationException.
                    stream = New StreamWriter(fileName, False, System.Text.Encoding.GetEncoding(1252))
                    stream.Write(configuration.ToCharArray)
                    stream.Flush()
                    stream.Close()
                Catch ex As Exception
                    ExceptionManager.Instance.LogException(ex)
                    ' Wraps the original exception so the cause of the failed write is kept.
                    Throw New ConfigurationException(ConfigurationExceptionType.ConfigurationCouldNotBeSaved, ex)
                Finally
                    If Not stream Is Nothing Then
                        Try
                            stream.Close()
                        Catch
                        End Try
                    End If
                End Try
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If
        End Sub

        ''' <summary>
        ''' Gets a value for a named setting.
        ''' </summary>
        ''' <param name="name">The name of the setting.  The name consists
        ''' of the section name concatenated with the key/item name. Ex:
        '''	Connections/Foo, where Connections is the section and Foo is the 
        '''	item (config key) which maps to a value.</param>
        ''' <returns>value as a string</returns>
        Public Overridable Function GetSetting(ByVal name As String) As String Implements IConfiguration.GetSetting
            Dim tmpKeyValueHashtable As Hashtable
            Dim setting As String
            Dim names() As String

            ' The name must split into exactly two parts. "Connections/Foo" looks up section
            ' "connections", key "foo"; "Foo" or "A/B/C" finds nothing. Only key/value sections
            ' are searched, never text sections.
            names = name.Split("/".ToCharArray)

            If names.Length = 2 Then
                If Not _keyValueSections.ContainsKey(names(0).ToLower()) Then
                    ' A missing section and a missing key both give Nothing. A key written as
                    ' "Foo=" gives an empty string, not Nothing.
                    Return Nothing
                End If
                tmpKeyValueHashtable = _keyValueSections(names(0).ToLower())

                If Not tmpKeyValueHashtable.ContainsKey(names(1).ToLower()) Then
                    Return Nothing
                End If
                setting = CType(_keyValueSections(names(0).ToLower()), Hashtable)(names(1).ToLower())
            Else
                Return Nothing
            End If

            Return setting
        End Function

        ''' <summary>
        ''' Gets a value for a named setting or a user-provided default value. 
        ''' </summary>
        ''' <param name="name">Setting name. The name of the setting.  
        ''' The name consists of the section name concatenated with the key/item name. 
        ''' Ex:	Connections/Foo, where Connections is the section and Foo is the item (config key) 
        ''' which maps to a value.</param>
        ''' <param name="defaultValue"> </param>
        ''' <returns>value as a string</returns>
        Public Overridable Function GetDefaultSetting(ByVal name As String, _
         ByVal defaultValue As String) As String Implements IConfiguration.GetDefaultSetting
            Dim tmpKeyValueHashtable As Hashtable
            Dim setting As String
            Dim names() As String

            ' Follows the same lookup rules as GetSetting. The default is used only when the
            ' setting is absent, not when its value is empty.
            names = name.Split("/".ToCharArray)
            If names.Length = 2 Then
                If Not _keyValueSections.ContainsKey(names(0).ToLower()) Then
                    Return defaultValue
                End If
                tmpKeyValueHashtable = _keyValueSections(names(0).ToLower())

                If Not tmpKeyValueHashtable.ContainsKey(names(1).ToLower()) Then
                    Return defaultValue
                End If
                setting = CType(_keyValueSections(names(0).ToLower()), Hashtable)(names(1).ToLower())
            Else
                Return defaultValue
            End If
            Return setting
        End Function

        ''' <summary>
        ''' Checks to see if the configuration contains a certain setting. 
        ''' </summary>
        ''' <param name="name">The name of the setting. The name of the section concatenated 
        ''' with the key/item name. Ex. Default/Entry, where Default is the section name, Entry is the key which maps 
        ''' to a value.</param>
        Public Overridable Function ContainsSetting(ByVal name As String) As Boolean Implements IConfiguration.ContainsSetting
            Dim tmpKeyValueHashtable As Hashtable
            Dim names() As String

            ' True only for a two-part name whose key exists in a key/value section. Text sections
            ' never match.
            names = name.Split("/".ToCharArray)

            If names.Length = 2 Then
                If Not _keyValueSections.ContainsKey(names(0).ToLower()) Then
                    Return False
                End If

                tmpKeyValueHashtable = _keyValueSections(names(0).ToLower())
                If tmpKeyValueHashtable.ContainsKey(names(1).ToLower()) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Updates a key-value setting to the configuration.
        ''' </summary>
        ''' <param name="name">Name. The section plus key name for the config file.  For example, "File/foo"</param>
        ''' <param name="value">Value. The config value that corresponds to the name parameter.</param>
        Public Overridable Sub UpdateSetting(ByVal name As String, ByVal value As String) _
         Implements IConfiguration.UpdateSetting
            Dim tmpKeyValueHashtable As Hashtable
            Dim names() As String

            ' The section must already exist. A missing key is added, so this acts as
            ' add-or-replace within an existing section.
            names = name.Split("/".ToCharArray)

            If names.Length = 2 Then
                If Not _keyValueSections.ContainsKey(names(0).ToLower()) Then
                    ' Reports the lowered section name. A badly formed name is reported in full.
                    Throw New ConfigurationException(ConfigurationExceptionType.CouldNotUpdateSetting, _
                                                     names(0).ToLower, _
                                                     _name)
                End If
                tmpKeyValueHashtable = _keyValueSections(names(0).ToLower())
                If tmpKeyValueHashtable.ContainsKey(names(1).ToLower()) Then
                    tmpKeyValueHashtable(names(1).ToLower()) = value
                Else
                    tmpKeyValueHashtable.Add(names(1).ToLower(), value)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.CouldNotUpdateSetting, _
                                                 name, _
                                                 _name)
            End If
        End Sub

        ''' <summary>
        ''' Adds a key-value setting to the configuration.
        ''' </summary>
        ''' <param name="name">Name. The section plus key name for the config file.  For example, "File/foo"</param>
        ''' <param name="value">Value. The config value that corresponds to the name parameter.</param>
        Public Overridable Sub AddSetting(ByVal name As String, ByVal value As String) _
         Implements IConfiguration.AddSetting
            Dim tmpKeyValueHashtable As Hashtable
            Dim names() As String

            ' The name is split before the read-only check, so a Nothing name fails even on a
            ' read-only configuration.
            names = name.Split("/".ToCharArray)

            If Not _readonly Then
                If names.Length = 2 Then
                    If Not _keyValueSections.ContainsKey(names(0).ToLower()) Then
                        Throw New ConfigurationException(ConfigurationExceptionType.CouldNotUpdateSetting, _
                                                         names(0).ToLower, _
                                                         _name)
                    End If
                    tmpKeyValueHashtable = _keyValueSections(names(0).ToLower())
                    ' Keys are compared lowered, so "Foo" and "foo" count as the same setting.
                    If tmpKeyValueHashtable.ContainsKey(names(1).ToLower()) Then
                        Throw New ConfigurationException(ConfigurationExceptionType.SettingAlreadyExists, _
                                                         name, _
                                                         names(0).ToLower, _
                                                         _name)
                    Else
                        tmpKeyValueHashtable.Add(names(1).ToLower(), value)
                    End If
                Else
                    Throw New ConfigurationException(ConfigurationExceptionType.CouldNotUpdateSetting, _
                                                     name, _
                                                     _name)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If
        End Sub

        ''' <summary>
        ''' Gets a section of entries from a configuration file.
        ''' </summary>
        ''' <param name="name">Name of the section.</param>
        ''' <returns>Hashtable of key/value pairs, or ArrayList of text lines for a text section.</returns>
        Public Overridable Function GetSection(ByVal name As String) As Object Implements IConfiguration.GetSection
            ' The result must be type-checked by the caller: Hashtable for key/value sections,
            ' ArrayList for text sections. Key/value sections are checked first.
            Dim loweredName As String

            loweredName = name.ToLower()

            If Not _keyValueSections.ContainsKey(loweredName) Then
                If _log.IsDebugEnabled Then
                    _log.Debug("GetSection: The section '" & loweredName & "' does NOT exist as a KeyValueSection in '" & _name & "'.")
                End If

                If _textSections.ContainsKey(loweredName) Then
                    If _log.IsDebugEnabled Then
                        _log.Debug("GetSection: Returning the TextSection named '" & loweredName & "'")
                    End If
                    Return (_textSections(loweredName))
                Else
                    If _log.IsDebugEnabled Then
                        _log.Debug("GetSection: The section '" & loweredName & "' does NOT exist as a TextSection in '" & _name & "'.")
                    End If
                    Return Nothing
                End If
            End If

            If _log.IsDebugEnabled Then
                _log.Debug("GetSection: Returning the KeyValueSection named '" & loweredName & "'")
            End If
            Return (_keyValueSections(loweredName))
        End Function

        ''' <summary>
        ''' Checks to see if the configuration contains a certain section. 
        ''' </summary>
        ''' <param name="name">The name of the section.</param>
        Public Overridable Function ContainsSection(ByVal name As String) As Boolean Implements IConfiguration.ContainsSection
            Dim loweredName As String = name.ToLower

            If Not _keyValueSections.ContainsKey(loweredName) AndAlso _
                Not _textSections.ContainsKey(loweredName) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Updates a section to the configuration.
        ''' </summary>
        ''' <param name="name">Name of the section to be updated.</param>
        ''' <param name="section">Hashtable of keys and values for that section.</param>
        Public Overridable Sub UpdateSection(ByVal name As String, ByVal section As Hashtable)
            ' Replaces the whole table by reference, so later changes to the caller's table show
            ' up here. GetSetting lowers the key before lookup, so keys in the supplied table must
            ' be lowercase to be found.
            If Not _readonly Then
                If Not _keyValueSections.ContainsKey(name.ToLower) Then
                    Throw New ConfigurationException(ConfigurationExceptionType.CouldNotUpdateSetting, _
                                                     name, _
                                                     _name)
                Else
                    _keyValueSections(name.ToLower) = section
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If
        End Sub

        ''' <summary>
        ''' Updates a section to the configuration.
        ''' </summary>
        ''' <param name="name">Name of the section to be updated.</param>
        ''' <param name="section">ArrayList of items for that section.</param>
        Public Overridable Sub UpdateSection(ByVal name As String, ByVal section As ArrayList)
            ' Replaces the list by reference. The header name stored in _sectionNames is kept.
            If Not _readonly Then
                If Not _textSections.ContainsKey(name.ToLower) Then
                    Throw New ConfigurationException(ConfigurationExceptionType.CouldNotUpdateSetting, _
                                                     name, _
                                                     _name)
                Else
                    _textSections(name.ToLower) = section
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If
        End Sub

        ''' <summary>
        ''' Adds a section to the configuration.
        ''' </summary>
        ''' <param name="name">Name of the section to be added.</param>
        ''' <param name="section">Hashtable of keys and values for that section.</param>
        Public Overridable Sub AddSection(ByVal name As String, ByVal section As Hashtable)
            If Not _readonly Then
                ' The duplicate check covers key/value sections only. If a text section already
                ' uses the lowered name, _sectionNames.Add throws ArgumentException.
                If _keyValueSections.ContainsKey(name.ToLower) Then
                    Throw New ConfigurationException(ConfigurationExceptionType.CouldNotAddSection, _
                                                     name, _
                                                     _name)
                Else
                    _keyValueSections.Add(name.ToLower, section)
                    _sectionNames.Add(name.ToLower, name)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If
        End Sub

        ''' <summary>
        ''' Adds a section to the configuration.
        ''' </summary>
        ''' <param name="name">Name of the section to be added.</param>
        ''' <param name="section">ArrayList of items for that section.</param>
        Public Overridable Sub AddSection(ByVal name As String, ByVal section As ArrayList)
            If Not _readonly Then
                ' The duplicate check covers text sections only. If a key/value section already
                ' uses the lowered name, _sectionNames.Add throws ArgumentException.
                If _textSections.ContainsKey(name.ToLower) Then
                    Throw New ConfigurationException(ConfigurationExceptionType.CouldNotAddSection, _
                                                     name, _
                                                     _name)
                Else
                    _textSections.Add(name.ToLower, section)
                    _sectionNames.Add(name.ToLower, name)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If
        End Sub

        ''' <summary>
        ''' Refreshes the configuration from a file.
        ''' </summary>
        Public Overridable Sub Refresh() Implements IConfiguration.Refresh
            ' Discards every in-memory change. With no path the read fails and the configuration
            ' is left empty.
            LoadConfigurationFile(_filePath)
        End Sub

        ''' <summary>
        ''' Returns a section
        ''' </summary>
        ''' <param name="name">Name of section.</param>
        ''' <param name="rowSeparator">String that represents either newline or carriage return/newline</param>
        ''' <returns>section as string</returns>
        Public Function GetSectionAsString(ByVal name As String, ByVal rowSeparator As String) As String
            Dim result As StringBuilder = New StringBuilder
            Dim dic As DictionaryEntry
            Dim str As String

            ' Keys come out lowercase and in Hashtable order, not file order. Each row, including
            ' the last, ends with rowSeparator: {"foo": "1"} with vbCrLf gives "foo=1" & vbCrLf.
            If _keyValueSections.ContainsKey(name.ToLower) Then
                For Each dic In CType(_keyValueSections(name.ToLower), Hashtable)
                    result.Append(dic.Key.ToString & "=" & dic.Value.ToString & rowSeparator)
                Next
                Return result.ToString
            ElseIf _textSections.ContainsKey(name.ToLower) Then
                For Each str In CType(_textSections(name.ToLower), ArrayList)
                    result.Append(str & rowSeparator)
                Next
                Return result.ToString
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns the configuration as a string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return GenerateText()
        End Function

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Loads the file specified by the class property FilePath into memory.
        ''' </summary>
        ''' <param name="filePath">Path to the config file.</param>
        Private Sub LoadConfigurationFile(ByVal filePath As String)
            Dim equals As Integer
            Dim line As String
            Dim isTextSection As Boolean = False
            Dim keyName As String
            Dim currentKeyValueHashtable As Hashtable = Nothing    '// the current Hashtable to fill with values
            Dim sectionName As String
            Dim currentLoweredSection As String
            Dim currentList As ArrayList = Nothing
            Dim value As String

            line = Nothing
            currentLoweredSection = Nothing
            keyName = Nothing
            Dim curInput As StreamReader = Nothing
            Dim removeName As String = Nothing

            ' All maps are replaced before reading, so a failed read leaves an empty
            ' configuration, not the previous one.
            _sectionNames = New Hashtable
            _keyValueSections = New Hashtable
            _textSections = New Hashtable

            If _log.IsDebugEnabled Then
                _log.Debug("LoadConfigurationFile: " & filePath)
            End If

            '// read the file into memory.
            Try
                ' A byte order mark in the file overrides Windows-1252.
                curInput = New StreamReader(filePath, System.Text.Encoding.GetEncoding(1252), True)

                '// read one line at a time 
                line = curInput.ReadLine()
                While Not line Is Nothing
                    '// delete white space
                    line = line.Trim()

                    '// skip comments (we don't store commments) and blank lines
                    If Not line.StartsWith(";") AndAlso Not line.Equals("") Then
                        ' A line is a comment only when ";" is its first character after trimming.
                        ' A ";" later in a line stays part of the value.
                        If line.StartsWith("[") Then    'found a section entry, so create a new hashtable 
                            ' While a section is read it sits in both maps. When the next header
                            ' arrives, the map that does not match its kind drops it.
                            If Not currentLoweredSection Is Nothing Then
                                If isTextSection Then
                                    _keyValueSections.Remove(currentLoweredSection)
                                Else
                                    _textSections.Remove(currentLoweredSection)
                                End If
                            End If
                            ' Each section starts as key/value. A single non-pair line turns it
                            ' into text.
                            isTextSection = False
                            currentKeyValueHashtable = New Hashtable
                            currentList = New ArrayList
                            '// grab the name, which goes to the end of line but doesn't include the brackets
                            sectionName = line.Substring(1, line.LastIndexOf("]") - 1)
                            '// hash the name case-insensitively
                            currentLoweredSection = sectionName.ToLower()
                            '// add the new hashtable to the data structure
                            _sectionNames.Add(currentLoweredSection, sectionName)
                            ' The name runs from after "[" to the last "]": "[Main] x" gives
                            ' "Main". A header with no "]" fails the Substring. A repeated header,
                            ' compared ignoring case, makes _sectionNames.Add throw. Either way
                            ' the whole load fails with CannotReadFile.
                            _keyValueSections.Add(currentLoweredSection, currentKeyValueHashtable)
                            _textSections.Add(currentLoweredSection, currentList)  '// this throws an exception if the section already exists
                            If _log.IsDebugEnabled Then
                                _log.Debug("LoadConfigurationFile: Found section:[" & currentLoweredSection & "]")
                            End If
                            '// See if its a name/value pair entry
                        Else
                            ' Lines before the first header other than comments or blanks have no
                            ' section table to go into. They fail the load with CannotReadFile.
                            equals = line.IndexOf("=")   '// search for an equals sign

                            removeName = Nothing

                            If equals > -1 Then    '// found a name/value pair
                                ' Splits at the first "=", so "a=b=c" gives key "a" and value
                                ' "b=c". The key is lowered; the value keeps its case.
                                keyName = line.Substring(0, equals).ToLower '// take everything left of the equals sign as the key name                 
                                value = line.Substring(equals + 1)
                                ' Any space in the key makes the line text. "Foo = bar" has key
                                ' "foo " and so turns its section into a text section.
                                If keyName.IndexOf(" ") = -1 Then
                                    ' A key repeated within a section makes Add throw, and the
                                    ' whole load fails.
                                    currentKeyValueHashtable.Add(keyName, value)
                                    ' Every pair is also kept as its original line, so the section
                                    ' can still be written out in full if it later turns out to be
                                    ' text.
                                    currentList.Add(line)
                                    If _log.IsDebugEnabled Then
                                        _log.Debug("LoadConfigurationFile: Found " & keyName & "=" & value)
                                    End If
                                Else
                                    ' Lines already parsed as pairs stay in currentList, so a text
                                    ' section keeps every line in order.
                                    isTextSection = True
                                    currentList.Add(line)
                                    If _log.IsDebugEnabled Then
                                        _log.Debug("LoadConfigurationFile: Found " & line)
                                    End If
                                End If
                            Else    '// This is text so probably not a section
                                isTextSection = True
                                currentList.Add(line)
                                If _log.IsDebugEnabled Then
                                    _log.Debug("LoadConfigurationFile: Found " & line)
                                End If
                            End If
                        End If
                    End If
                    line = curInput.ReadLine()
                End While

                '// remember to add the last section
                If Not currentLoweredSection Is Nothing Then
                    ' Resolves the final section the same way a following header would.
                    If isTextSection Then
                        _keyValueSections.Remove(currentLoweredSection)
                    Else
                        _textSections.Remove(currentLoweredSection)
                    End If
                End If

                curInput.Close()
            Catch ex As Exception
                ' Only the message of the original exception is passed on, together with the path.
                Throw New ConfigurationException(ConfigurationExceptionType.CannotReadFile, _
                                                 filePath, _
                                                 ex.Message)
            Finally
                If Not curInput Is Nothing Then
                    curInput.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Generates configuration in ini format.
        ''' </summary>
        Private Function GenerateText() As String
            Dim buffer As New StringBuilder
            Dim key As String
            Dim sectionNumber As Integer = 0

            ' Key/value sections are written before text sections, each group in Hashtable order.
            ' The file order, comments and blank lines are not reproduced.
            For Each key In _keyValueSections.Keys
                GenerateKeyValueSection(key.ToString, buffer)
                sectionNumber = sectionNumber + 1
                ' The count is already at least 1 here, so every section is followed by a blank
                ' line.
                If sectionNumber > 0 Then
                    buffer.Append(vbCrLf)
                End If
            Next

            For Each key In _textSections.Keys
                GenerateTextSection(key, buffer)
                sectionNumber = sectionNumber + 1
                If sectionNumber > 0 Then
                    buffer.Append(vbCrLf)
                End If
            Next

            Return buffer.ToString
        End Function

        ''' <summary>
        ''' Generates a KeyValue section.
        ''' </summary>
        '''<param name="name">The name of the section to generate.</param>
        '''<param name="buffer">The string buffer to put it in.</param>
        Private Sub GenerateKeyValueSection(ByVal name As String, ByVal buffer As StringBuilder)
            Dim key As String

            ' The header uses the original spelling of the name, but keys are written lowercase.
            ' "[Main]" with "Foo=1" is saved as "[Main]" and "foo=1".
            buffer.Append("[" & _sectionNames(name).ToString & "]" & vbCrLf)

            Dim keyValueHashtable As Hashtable = _keyValueSections(name)
            For Each key In keyValueHashtable.Keys
                buffer.Append(key & "=" & keyValueHashtable(key).ToString & vbCrLf)
            Next
        End Sub

        ''' <summary>
        ''' Writes the header and then each stored line as it was read.
        ''' </summary>
        Private Sub GenerateTextSection(ByVal name As String, ByVal buffer As StringBuilder)
            Dim key As String

            buffer.Append("[" & _sectionNames(name).ToString & "]" & vbCrLf)

            Dim list As ArrayList = _textSections(name)
            For Each key In list
                buffer.Append(key & vbCrLf)
            Next
        End Sub

#End Region

    End Class
End Namespace
