' Loads an XML configuration document from a file, a string or an XmlNode. It exposes the
' appSettings element as key/value settings. Each section declared under configSections becomes an
' object built by an IConfigurationSectionHandler. Constructors first set _document and _root,
' then ProcessAppSettings fills _appSettings, and writable instances then run LoadConfiguration,
' which sends each declaration through ProcessSection to fill _sections and _handlers side by
' side; read-only file instances skip that pass, and GetSection resolves sections on first
' request. Edits set _dirty, and GenerateXml then rebuilds the whole document from _handlers,
' _appSettings and _sections for Navigator, ToXml and the save methods.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports System.Reflection
Imports System.Resources
Imports Solrato.LogManagement
Imports Solrato.ExceptionManagement
Imports Solrato.Exceptions
Imports Solrato.XmlManagement
Imports Solrato.XmlManagement.SectionHandlers
Imports System.Configuration
Imports log4net

Namespace ConfigurationManagement.Configuration

    ''' <summary>
    ''' _sections and _handlers share keys, where "/" joins a group name and a section name.
    ''' GenerateXml writes the two tables separately, so a name present in only one of them produces
    ''' only its declaration or only its content.
    ''' </summary>
    Public Class XmlConfiguration
        Implements IConfiguration

#Region "Constants"
        ''' <summary>
        ''' The root element name. Both loaders select it as _root and reject a document whose root
        ''' element has any other name.
        ''' </summary>
        Private Const _CONFIGURATION As String = "configuration"
        ''' <summary>
        ''' The element holding section and sectionGroup declarations. GenerateXml and the default
        ''' constructor always write it, even when it is empty.
        ''' </summary>
        Private Const _CONFIGURATION_SECTIONS As String = "configSections"

        ''' <summary>
        ''' The settings element name. It also names a new XmlHashTable when the loaded document has
        ''' no settings element.
        ''' </summary>
        Private Const _APPLICATION_SETTINGS As String = "appSettings"
        Private Const _SECTION As String = "section"
        Private Const _SECTION_GROUP As String = "sectionGroup"

        Private Const _NAME_ATTRIBUTE As String = "name"
        Private Const _TYPE_ATTRIBUTE As String = "type"
        Private Const _KEY_ATTRIBUTE As String = "key"
        Private Const _VALUE_ATTRIBUTE As String = "value"

        Private Const _ADD_ELEMENT As String = "add"

        ''' <summary>
        ''' Passed to CreateXmlDeclaration in both loaders, but the created node is never appended,
        ''' so the declaration actually saved comes from the loaded or generated text.
        ''' </summary>
        Private Const _XML_CHAR_SET As String = "iso8859-1"
        Private Const _XML_VERSION As String = "1.0"

#End Region

#Region "Members"
        ''' <summary>
        ''' Shared, so each constructor reassigns the one logger that every instance uses.
        ''' </summary>
        Private Shared _log As ILog
        ''' <summary>
        ''' Set only by the four-argument constructor. When its simple name matches a section's
        ''' assembly name, ProcessSection reuses it instead of loading by name.
        ''' </summary>
        Private _callingAssembly As Assembly
        ''' <summary>
        ''' Nothing for instances built from a string, a node or the default constructor. The
        ''' parameterless SaveConfiguration then throws NoFilePath, and ConfigName falls back to
        ''' _name.
        ''' </summary>
        Private _filePath As String
        Private _document As XmlDocument
        Private _root As XmlNode
        Private _name As String
        ''' <summary>
        ''' Assigned by ProcessAppSettings in every constructor and in Refresh. AddSetting also
        ''' creates it when it is Nothing.
        ''' </summary>
        Private _appSettings As XmlHashTable
        ''' <summary>
        ''' Maps a section name to the object its handler's Create returned, or to the object given
        ''' to UpdateSection/AddSection. Both loaders recreate it, so it holds only sections
        ''' processed since the last load.
        ''' </summary>
        Private _sections As Hashtable
        ''' <summary>
        ''' Maps a section name to a HandlerWrapper; used only to regenerate declarations.
        ''' Hashtable.Add throws ArgumentException on a repeated key, so a section declared twice
        ''' makes LoadConfiguration fail.
        ''' </summary>
        Private _handlers As New Hashtable()
        ''' <summary>
        ''' Set only by the file constructors. When true, every mutating method and both saves throw
        ''' IsReadOnly, and the eager LoadConfiguration pass is skipped.
        ''' </summary>
        Private _readonly As Boolean = False
        ''' <summary>
        ''' Set by any setting or section edit. While true, Navigator and ToXml serialize the
        ''' in-memory state instead of the loaded document. Refresh clears it; the save methods
        ''' leave it set.
        ''' </summary>
        Private _dirty As Boolean = False
        Private Shared _resourceManager As ResourceManager
#End Region

#Region "Private Class"

        ''' <summary>
        ''' Holds a section's handler type name and assembly name, so GenerateConfigSectionsXml can
        ''' write them back as a "type,assembly" attribute.
        ''' </summary>
        Private Class HandlerWrapper
            Private _assemlyName, _typeName As String

            Public Sub New(ByVal assemblyName As String, ByVal typeName As String)
                Me._assemlyName = assemblyName
                Me._typeName = typeName
            End Sub

            Public ReadOnly Property AssemblyName() As String
                Get
                    Return Me._assemlyName
                End Get
            End Property

            Public ReadOnly Property TypeName() As String
                Get
                    Return Me._typeName
                End Get
            End Property
        End Class
#End Region

#Region "Properties"

        Public ReadOnly Property IsReadOnly() As Boolean
            Get
                Return Me._readonly
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return Me._name
            End Get
        End Property

        ''' <summary>
        ''' When dirty, every call reparses GenerateXml into a new document. The navigator is then a
        ''' snapshot, and _document itself stays as loaded.
        ''' </summary>
        Public ReadOnly Property Navigator() As XPathNavigator
            Get
                If Me._dirty Then
                    Dim doc As New XmlDocument
                    doc.LoadXml(Me.GenerateXml)
                    Return doc.CreateNavigator()
                Else
                    Return Me._document.CreateNavigator()
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the document as last loaded or saved. Edits made since then appear only after
        ''' SaveConfiguration reparses the generated XML into it.
        ''' </summary>
        Public ReadOnly Property Document() As XmlDocument
            Get
                Return Me._document
            End Get
        End Property

        Public ReadOnly Property Root() As XmlNode
            Get
                Return Me._root
            End Get
        End Property

        ''' <summary>
        ''' The name used in error and log messages: the file path when there is one, otherwise the
        ''' configuration name.
        ''' </summary>
        Private ReadOnly Property ConfigName() As String
            Get
                If Me._filePath Is Nothing Then
                    Return Me._name
                Else
                    Return Me._filePath
                End If
            End Get
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Starts from a configuration with an empty configSections and no appSettings element.
        ''' _appSettings becomes an empty table and _sections stays empty, so no declaration pass is
        ''' needed.
        ''' </summary>
        Public Sub New(ByVal configurationName As String)

            Dim strConfig As New StringBuilder()

            Me._name = configurationName
            Me._resourceManager = New ResourceManager("ConfigurationManagement", Me.GetType().Assembly)

            _log = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

            'Build a default XmlConfiguration
            strConfig.Append("<?xml version=""1.0"" encoding=""iso8859-1"" ?>")
            strConfig.Append("<configuration>")
            strConfig.Append("<configSections>")
            strConfig.Append("</configSections>")
            strConfig.Append("</configuration>")

            LoadConfiguration(strConfig.ToString)
            ProcessAppSettings()

        End Sub

        ''' <summary>
        ''' The order matters: LoadConfigurationFile sets _root, which ProcessAppSettings and
        ''' LoadConfiguration both query. A read-only instance creates sections later, one at a
        ''' time, through GetSection.
        ''' </summary>
        Public Sub New(ByVal configurationName As String, ByVal filePath As String, ByVal isReadonly As Boolean)

            Me._filePath = filePath
            Me._name = configurationName
            Me._readonly = isReadonly
            Me._resourceManager = New ResourceManager("ConfigurationManagement", Me.GetType().Assembly)

            _log = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)
            If _log.IsDebugEnabled Then
                _log.Debug("New: filePath='" + filePath + "' configurationName='" + configurationName + "'")
            End If

            LoadConfigurationFile()
            ProcessAppSettings()
            If Not isReadonly Then
                LoadConfiguration()
            End If

        End Sub

        ''' <summary>
        ''' Same as the three-argument form, except callingAssembly is stored first so the eager
        ''' LoadConfiguration pass can reuse it for handlers that live in that assembly.
        ''' </summary>
        Public Sub New(ByVal configurationName As String, ByVal filePath As String, ByVal isReadonly As Boolean, ByVal callingAssembly As Assembly)

            Me._callingAssembly = callingAssembly
            Me._filePath = filePath
            Me._name = configurationName
            Me._readonly = isReadonly
            Me._resourceManager = New ResourceManager("ConfigurationManagement", Me.GetType().Assembly)

            _log = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)
            If _log.IsDebugEnabled Then
                _log.Debug("New: filePath='" + filePath + "' configurationName='" + configurationName + "'")
            End If

            LoadConfigurationFile()
            ProcessAppSettings()
            If Not isReadonly Then
                LoadConfiguration()
            End If

        End Sub

        ''' <summary>
        ''' Parses configurationSource as the whole document. Sections are always processed eagerly,
        ''' because this form never sets _readonly; _filePath stays Nothing.
        ''' </summary>
        Public Sub New(ByVal configurationName As String, ByVal configurationSource As String)

            Me._name = configurationName
            Me._resourceManager = New ResourceManager("ConfigurationManagement", Me.GetType().Assembly)

            _log = Solrato.LogManagement.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

            LoadConfiguration(configurationSource)
            ProcessAppSettings()
            LoadConfiguration()

        End Sub

        ''' <summary>
        ''' Converts rootNode with XmlSection.Node2Xml and hands the result to the string
        ''' constructor, so that result must parse to a document whose root element is
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal configurationName As String, ByVal rootNode As XmlNode)
            Me.New(configurationName, XmlSection.Node2Xml(rootNode))
            Me._name = configurationName
        End Sub

#End Region

#Region "Methods and Functions"

        Public ReadOnly Property FilePath() As String Implements IConfiguration.FilePath
            Get
                Return _filePath
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds _sections and _handlers from the children of configSections. Each section, and
        ''' the first section of each sectionGroup, goes through ProcessSection, which creates the
        ''' section object, and then its handler is recorded. Comment nodes are skipped; any other
        ''' child throws InvalidConfiguration, which aborts the pass partway with the tables half
        ''' filled.
        ''' </summary>
        Public Overridable Sub LoadConfiguration() Implements IConfiguration.LoadConfiguration

            Dim sectionName As String
            Dim section As XmlNode
            Dim assemblyName, handlerTypeName, typeName As String

            ' Both tables are replaced, so sections fetched lazily before and any unsaved section
            ' edits are dropped.
            Me._sections = New Hashtable
            Me._handlers = New Hashtable

            ' get sections from configSections
            Dim configSections As XmlNode = Me._root.SelectSingleNode(_CONFIGURATION_SECTIONS)

            If configSections IsNot Nothing Then

                Dim nodes As XmlNodeList = configSections.ChildNodes()

                For Each section In nodes

                    If _log.IsDebugEnabled Then
                        _log.Debug("LoadConfiguration: node=" + section.Name.ToLower)
                    End If

                    If Not section.NodeType = XmlNodeType.Comment Then

                        If section.Name.Equals(_SECTION_GROUP) Then

                            ' Reading the name attribute on an element that lacks it returns
                            ' Nothing, so .Value then throws NullReferenceException.
                            Dim sectionGroupName As String = section.Attributes(_NAME_ATTRIBUTE).Value

                            If _log.IsDebugEnabled Then
                                _log.Debug("LoadConfiguration: found group")
                            End If

                            ' Only the first child element of a sectionGroup is read, and its name is
                            ' joined to the group's name. For example, group "app" with section
                            ' "db" gives "app/db". An empty group is skipped. GenerateConfigSectionsXml writes one
                            ' sectionGroup element per two-level section, which keeps this shape
                            ' when the file is reloaded.
                            section = section.SelectSingleNode("*")

                            If section IsNot Nothing Then
                            sectionName = sectionGroupName & "/" & section.Attributes(_NAME_ATTRIBUTE).Value

                            typeName = section.Attributes(_TYPE_ATTRIBUTE).Value
                            ' The type attribute is split at its first comma. "A.Handler, A.Lib"
                            ' gives handler "A.Handler" and assembly " A.Lib", keeping the leading
                            ' space that ProcessSection trims. Without a comma, IndexOf returns -1
                            ' and Substring throws ArgumentOutOfRangeException.
                            handlerTypeName = typeName.Substring(0, typeName.IndexOf(","))
                            assemblyName = typeName.Substring(typeName.IndexOf(",") + 1)

                            If _log.IsDebugEnabled Then
                                _log.Debug("LoadConfiguration: sectionName=" & sectionName & " assemblyName=" & assemblyName & " handlerTypeName=" & handlerTypeName)
                            End If

                            ' ProcessSection adds the object to _sections first. The handler is
                            ' recorded only if that succeeds, since any failure throws out of the
                            ' loop.
                            ProcessSection(sectionName, assemblyName, handlerTypeName)
                            Me._handlers.Add(sectionName, New HandlerWrapper(assemblyName, handlerTypeName))
                            End If
                        ElseIf section.Name.Equals(_SECTION) Then
                            sectionName = section.Attributes(_NAME_ATTRIBUTE).Value
                            typeName = section.Attributes(_TYPE_ATTRIBUTE).Value

                            handlerTypeName = typeName.Substring(0, typeName.IndexOf(","))
                            assemblyName = typeName.Substring(typeName.IndexOf(",") + 1)

                            If _log.IsDebugEnabled Then
                                _log.Debug("LoadConfiguration: sectionName=" & sectionName & " assemblyName=" & assemblyName & " handlerTypeName=" & handlerTypeName)
                            End If

                            Me.ProcessSection(sectionName, assemblyName, handlerTypeName)
                            Me._handlers.Add(sectionName, New HandlerWrapper(assemblyName, handlerTypeName))
                        Else
                            ' Logged before throwing, because the exception itself carries no
                            ' element name.
                            _log.Error("Found invalid element in source: " & section.Name)
                            Throw New ConfigurationException(ConfigurationExceptionType.InvalidConfiguration)
                        End If

                    End If

                Next
            End If


        End Sub

        ''' <summary>
        ''' Regenerates the document from memory and reparses it, so _document, _root and _sections
        ''' match what is written, then saves it. The rebuild runs every handler again, so a handler
        ''' or assembly that cannot load makes the save throw before the file is touched, with
        ''' _document already replaced.
        ''' </summary>
        Public Overridable Sub SaveConfiguration() Implements IConfiguration.SaveConfiguration

            If Not Me._readonly Then

                If Not Me._filePath Is Nothing Then

                    Dim xml As String = Me.GenerateXml
                    ' LoadConfiguration(xml) must run first, because it sets the new _root that
                    ' the parameterless overload reads declarations from.
                    LoadConfiguration(xml)
                    LoadConfiguration()

                    Try
                        ' Any write failure, such as an unwritable path, is logged and rethrown as
                        ' ConfigurationCouldNotBeSaved, with the original exception as the inner
                        ' exception.
                        Me._document.Save(Me._filePath)
                    Catch ex As Exception
                        ExceptionManager.Instance.LogException(ex)
                        Throw New ConfigurationException(ConfigurationExceptionType.ConfigurationCouldNotBeSaved, ex)
                    End Try

                Else
                    Throw New ConfigurationException(ConfigurationExceptionType.NoFilePath)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If

        End Sub

        ''' <summary>
        ''' Writes to the given path without changing _filePath, so Refresh and the parameterless
        ''' save still use the original file. Unlike the parameterless form, this works for
        ''' instances that have no file.
        ''' </summary>
        Public Overridable Sub SaveConfiguration(ByVal filePath As String) Implements IConfiguration.SaveConfiguration

            If Not Me._readonly Then

                Dim xml As String = Me.GenerateXml
                LoadConfiguration(xml)
                LoadConfiguration()

                Try
                    Me._document.Save(filePath)
                Catch ex As Exception
                    ExceptionManager.Instance.LogException(ex)
                    Throw New ConfigurationException(ConfigurationExceptionType.ConfigurationCouldNotBeSaved, ex)
                End Try

            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If

        End Sub

#Region "Application Settings"

        ''' <summary>
        ''' No ContainsKey check is made, so for an unknown name the caller gets whatever
        ''' XmlHashTable.Item returns. ContainsSetting or GetDefaultSetting tell a missing key
        ''' apart.
        ''' </summary>
        Public Overridable Function GetSetting(ByVal name As String) As String Implements IConfiguration.GetSetting

            If Me._appSettings Is Nothing Then
                Return Nothing
            Else
                Return Me._appSettings.Item(name)
            End If

        End Function

        ''' <summary>
        ''' defaultValue is returned only when the key is absent or no table exists. A key that is
        ''' present returns its stored value, whatever that value is.
        ''' </summary>
        Public Overridable Function GetDefaultSetting(ByVal name As String, ByVal defaultValue As String) As String Implements IConfiguration.GetDefaultSetting

            If Me._appSettings Is Nothing OrElse Not Me._appSettings.ContainsKey(name) Then
                Return defaultValue
            Else
                Return Me._appSettings.Item(name)
            End If

        End Function

        Public Overridable Function ContainsSetting(ByVal name As String) As Boolean Implements IConfiguration.ContainsSetting

            If Me._appSettings Is Nothing Then
                Return False
            End If

            If Me._appSettings.ContainsKey(name) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Changes only existing keys; AddSetting creates new ones. Setting _dirty makes ToXml,
        ''' Navigator and the saves serialize the changed table.
        ''' </summary>
        Public Overridable Sub UpdateSetting(ByVal name As String, ByVal value As String) Implements IConfiguration.UpdateSetting

            If Not Me._readonly Then
                If Me._appSettings Is Nothing Then
                    _log.Error("The setting '" & name & "' does not exist in the appSettings section of '" & Me.ConfigName & "'.")
                    Throw New ConfigurationException(ConfigurationExceptionType.SectionDoesNotExist, _APPLICATION_SETTINGS, Me._name)
                End If

                If Me._appSettings.ContainsKey(name) Then
                    Me._dirty = True
                    Me._appSettings.Update(name, value)
                Else
                    Throw New ConfigurationException(ConfigurationExceptionType.KeyDoesNotExist, name, _APPLICATION_SETTINGS, Me.ConfigName)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If

        End Sub

        ''' <summary>
        ''' Throws SectionAlreadyContainsKey for a duplicate key. When no table exists, one named
        ''' appSettings is created, so GenerateXml writes an appSettings element for it.
        ''' </summary>
        Public Overridable Sub AddSetting(ByVal name As String, ByVal value As String) Implements IConfiguration.AddSetting

            If _log.IsDebugEnabled Then
                _log.Debug("AddSetting: name=" & name)
            End If

            If Not Me._readonly Then
                If Me._appSettings Is Nothing Then

                    If _log.IsDebugEnabled Then
                        _log.Debug("AddSetting: _appSettings is nothing")
                    End If

                    Me._dirty = True
                    Me._appSettings = New XmlHashTable(_APPLICATION_SETTINGS)
                    Me._appSettings.Add(name, value)
                Else
                    If Me._appSettings.ContainsKey(name) Then
                        Throw New ConfigurationException(ConfigurationExceptionType.SectionAlreadyContainsKey, name, _APPLICATION_SETTINGS, Me.ConfigName)
                    Else
                        Me._dirty = True
                        Me._appSettings.Add(name, value)
                    End If
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If

        End Sub

#End Region

#Region "Manage Sections"

        ''' <summary>
        ''' Returns the cached object, or processes a declared section on first request.
        ''' GetConfigSectionXPath finds the declaration, the handler is loaded by assembly name, and
        ''' the result is cached with its handler recorded. Returns Nothing only when no declaration
        ''' matches. A declaration without a matching element, or without a comma in its type,
        ''' throws instead.
        ''' </summary>
        Public Overridable Function GetSection(ByVal sectionName As String) As Object Implements IConfiguration.GetSection

            ' Check if the configSection is in the hashtable
            If Not Me._sections.ContainsKey(sectionName) Then

                ' Check if the undocumented configSection is in the document
                Dim section As XmlNode = Me._root.SelectSingleNode(GetConfigSectionXPath(sectionName))

                If Not section Is Nothing Then

                    ' configSection not in the hashtable but is in the document, 
                    ' process it and add it to the hashtable

                    Dim assemblyName, handlerTypeName, typeName As String

                    typeName = section.Attributes(_TYPE_ATTRIBUTE).Value

                    handlerTypeName = typeName.Substring(0, typeName.IndexOf(","))
                    assemblyName = typeName.Substring(typeName.IndexOf(",") + 1)

                    ProcessSection(sectionName, assemblyName, handlerTypeName)
                    Me._handlers.Add(sectionName, New HandlerWrapper(assemblyName, handlerTypeName))

                Else
                    Return Nothing ' configSection in not appropriately defined
                End If


            End If

            ' configSection does exist and is in the hashtable, return it
            Return Me._sections(sectionName)

        End Function

        ''' <summary>
        ''' Goes through GetSection, so checking a section that is declared but not yet processed
        ''' loads its handler assembly and creates it. The check can throw if that fails.
        ''' </summary>
        Public Overridable Function ContainsSection(ByVal name As String) As Boolean Implements IConfiguration.ContainsSection

            If Not Me.GetSection(name) Is Nothing Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Replaces only sections already in _sections. A declared section that was never fetched
        ''' must go through GetSection first. The handler record is kept, so the next GenerateXml
        ''' declares the section with its original type.
        ''' </summary>
        Public Overridable Sub UpdateSection(ByVal name As String, ByVal section As Solrato.XmlManagement.IXmlSerializable)

            If Not Me._readonly Then
                If Me._sections.ContainsKey(name) Then
                    Me._dirty = True
                    Me._sections(name) = section
                Else
                    Throw New ConfigurationException(ConfigurationExceptionType.SectionDoesNotExist, name, Me.ConfigName)
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If

        End Sub

        ''' <summary>
        ''' Adds the object and its handler record together, so GenerateXml writes both the
        ''' declaration and the content. The name may be "section" or "group/section"; the
        ''' generators skip names with more parts.
        ''' </summary>
        Public Overridable Sub AddSection(ByVal name As String, ByVal section As Solrato.XmlManagement.IXmlSerializable, ByVal handlerAssemblyName As String, ByVal handlerTypeName As String)

            If Not Me._readonly Then

                ' Is the section already available, if it is throw an error. The section should not exist, if it is we will add to it not update it
                If Me._sections.ContainsKey(name) Then
                    Throw New ConfigurationException(ConfigurationExceptionType.SectionAlreadyExists, name, Me.ConfigName)
                Else
                    Me._dirty = True
                    Me._sections.Add(name, section)
                    Me._handlers.Add(name, New HandlerWrapper(handlerAssemblyName, handlerTypeName))
                End If
            Else
                Throw New ConfigurationException(ConfigurationExceptionType.IsReadOnly)
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Reloads from the file and discards in-memory setting and section edits.
        ''' LoadConfigurationFile empties _sections, and _handlers is emptied here. A writable
        ''' instance rebuilds both at once, as its constructor does.
        ''' </summary>
        Public Overridable Sub Refresh() Implements IConfiguration.Refresh

            Me.LoadConfigurationFile()
            Me._handlers = New Hashtable
            Me._dirty = False
            Me.ProcessAppSettings()
            If Not Me._readonly Then
                Me.LoadConfiguration()
            End If

        End Sub

        ''' <summary>
        ''' Unedited instances return the text exactly as loaded. Edited ones return regenerated
        ''' text, whose layout and section order can differ from the file.
        ''' </summary>
        Public Overridable Function ToXml() As String

            _log.Debug("ToXml: dirty=" & Me._dirty)

            If Me._dirty Then
                Return Me.GenerateXml
            Else
                Return Me._document.OuterXml
            End If

        End Function

        Public Overrides Function ToString() As String

            Return ToXml()

        End Function

        ''' <summary>
        ''' Equality is textual, through ToXml: the same content in a different order or layout
        ''' compares unequal. Shadows rather than overrides, so calls through an Object reference
        ''' still use Object.Equals. A Nothing argument throws NullReferenceException.
        ''' </summary>
        Public Shadows Function Equals(ByVal configuration As XmlConfiguration) As Boolean

            If Me.ToXml.Equals(configuration.ToXml) Then
                Return True
            Else
                Return False
            End If

        End Function

#Region "Private and Friend Functions and methods"

        ''' <summary>
        ''' Like the public GetSection, but if the declared assembly's simple name equals that of
        ''' callingAssembly, the section is built from callingAssembly instead of being loaded by
        ''' name. The assembly part is trimmed here, so the space after the comma does not spoil the
        ''' comparison.
        ''' </summary>
        Friend Function GetSection(ByVal sectionName As String, ByVal callingAssembly As Assembly) As Object

            If _log.IsDebugEnabled Then
                _log.Debug("GetSection: sectionName=" & sectionName & " callingAssembly=" & callingAssembly.GetName().Name)
            End If

            ' Check if the configSection is in the hashtable
            If Not Me._sections.ContainsKey(sectionName) Then

                If _log.IsDebugEnabled Then
                    _log.Debug("Friend GetSection: _sections does NOT ContainsKey " & sectionName)
                End If

                ' Check if the undocumented configSection is in the document
                Dim section As XmlNode
                section = Me._root.SelectSingleNode(GetConfigSectionXPath(sectionName))

                If Not section Is Nothing Then

                    ' configSection not in the hashtable but is in the document, 
                    ' process it and add it to the hashtable

                    If _log.IsDebugEnabled Then
                        _log.Debug("The configSection '" & sectionName & "' does exist in '" & Me.ConfigName & "'.")
                    End If

                    Dim assemblyName, handlerTypeName, typeName As String

                    typeName = section.Attributes(_TYPE_ATTRIBUTE).Value

                    handlerTypeName = typeName.Substring(0, typeName.IndexOf(","))
                    assemblyName = typeName.Substring(typeName.IndexOf(",") + 1).Trim()

                    If _log.IsDebugEnabled Then
                        _log.Debug(" handlerTypeName= " & handlerTypeName & " assemblyName=" + assemblyName)
                    End If

                    ' "A.Handler, A.Lib" trims to "A.Lib", which matches an assembly whose
                    ' GetName().Name is "A.Lib". An assembly part with version details after it
                    ' never matches, and falls back to loading by name.
                    If callingAssembly.GetName().Name.Equals(assemblyName) Then
                        If _log.IsDebugEnabled Then
                            _log.Debug("callingAssembly.GetName.Name.Equals " & assemblyName)
                        End If
                        ProcessSection(sectionName, callingAssembly, handlerTypeName)
                    Else
                        ProcessSection(sectionName, assemblyName, handlerTypeName)
                    End If

                    ' Stores the trimmed assembly name, so a regenerated declaration reads
                    ' "A.Handler,A.Lib". The LoadConfiguration path keeps the space and writes
                    ' "A.Handler, A.Lib".
                    Me._handlers.Add(sectionName, New HandlerWrapper(assemblyName, handlerTypeName))

                Else
                    If _log.IsDebugEnabled Then
                        _log.Debug("The configSection '" & sectionName & "' does not exist in '" & Me.ConfigName & "'.")
                    End If
                    Return Nothing ' configSection in not appropriately defined
                End If


            End If

            ' configSection does exist and is in the hashtable, return it
            Return Me._sections.Item(sectionName)

        End Function

        ''' <summary>
        ''' Reads the appSettings element with XmlHashtableSectionHandler directly, so it needs no
        ''' configSections declaration. Without the element, an empty table named appSettings is
        ''' used.
        ''' </summary>
        Private Sub ProcessAppSettings()
            Dim node As XmlNode = Me._root.SelectSingleNode(_APPLICATION_SETTINGS)
            If Not node Is Nothing Then
                Dim hashTableSectionHandler As New XmlHashtableSectionHandler
                Me._appSettings = CType(hashTableSectionHandler.Create(Nothing, Nothing, node), XmlHashTable)
            Else
                Me._appSettings = New XmlHashTable(_APPLICATION_SETTINGS)
            End If
        End Sub

        ''' <summary>
        ''' Finds the handler assembly in three steps. It reuses _callingAssembly when its simple
        ''' name matches; otherwise it calls Assembly.Load by name; otherwise it calls
        ''' Assembly.LoadFrom on "&lt;name&gt;.dll" beside the configuration file. It then delegates
        ''' to the Assembly overload.
        ''' </summary>
        Private Sub ProcessSection(ByVal sectionName As String, ByVal assemblyName As String, ByVal handlerTypeName As String)

            ' First try to load from the current ApplicationDirectory or GAC

            ' Before you do any of that, make sure you're not trying to instantiate this assembly
            Dim handlerAssembly As Assembly

            ' Removes the space left after the comma in the type attribute. Without this, the
            ' simple-name comparison against " A.Lib" would never match.
            assemblyName = assemblyName.TrimStart()

            If _log.IsDebugEnabled Then
                _log.Debug("ProcessSection: Trying to load " & assemblyName & " from ApplicationDirectory or GAC")
            End If

            If Not Me._callingAssembly Is Nothing AndAlso _callingAssembly.GetName().Name.Equals(assemblyName) Then
                handlerAssembly = Me._callingAssembly
                If _log.IsDebugEnabled Then
                    _log.Debug("ProcessSection: Using already loaded " & assemblyName)
                End If
            Else

                If _log.IsDebugEnabled Then
                    _log.Debug("ProcessSection: Loading with partialname " & assemblyName)
                End If

                Try
                    ' Only FileNotFoundException falls through to the directory probe. Other load
                    ' errors, such as a malformed name, propagate unchanged.
                    handlerAssembly = System.Reflection.Assembly.Load(assemblyName)
                Catch ex As FileNotFoundException
                    handlerAssembly = Nothing
                End Try

                If Not handlerAssembly Is Nothing Then

                    If _log.IsDebugEnabled Then
                        _log.Debug("ProcessSection: Loaded " & assemblyName)
                    End If

                Else

                    Dim illegalAssemblyName As String

                    ' For assembly "A.Lib" and file "dir\app.config", this probes "dir\A.Lib.dll".
                    illegalAssemblyName = System.IO.Path.GetDirectoryName(Me._filePath) + System.IO.Path.DirectorySeparatorChar + assemblyName + ".dll"

                    If _log.IsDebugEnabled Then
                        _log.Debug("ProcessSection: Failed to load " & assemblyName & " from ApplicationDirectory or GAC, trying " & illegalAssemblyName)
                    End If

                    Try
                        ' IOException also covers FileNotFoundException, so a missing or
                        ' unreadable DLL becomes FailedToFindOrOpenAssembly. Other exceptions from
                        ' LoadFrom propagate.
                        handlerAssembly = Assembly.LoadFrom(illegalAssemblyName)

                        If _log.IsDebugEnabled Then
                            _log.Debug("ProcessSection: Loaded " & assemblyName)
                        End If
                    Catch ex As System.IO.IOException
                        If _log.IsDebugEnabled Then
                            _log.Debug("ProcessSection: Failed to load " & assemblyName)
                        End If
                        Throw New InstantiationException(InstantiationExceptionType.FailedToFindOrOpenAssembly, assemblyName)
                    End Try

                    If handlerAssembly Is Nothing Then
                        If _log.IsDebugEnabled Then
                            _log.Debug("ProcessSection: Failed to load " & assemblyName)
                        End If

                        Throw New InstantiationException(InstantiationExceptionType.FailedToFindOrOpenAssembly, assemblyName)
                    End If
                End If
            End If

            ProcessSection(sectionName, handlerAssembly, handlerTypeName)

        End Sub

        ''' <summary>
        ''' Instantiates the handler type by name from handlerAssembly and passes it the element at
        ''' the section's path under the root. The returned object is added to _sections. Reflection
        ''' and cast failures become InstantiationException kinds, while exceptions of other types
        ''' thrown by the handler's Create propagate unchanged.
        ''' </summary>
        Private Sub ProcessSection(ByVal sectionName As String, ByVal handlerAssembly As Assembly, ByVal handlerTypeName As String)

            ' Get the handler using the name from the assembly just loaded
            If Not handlerAssembly Is Nothing Then

                Try

                    ' Type names under Solrato.Components are mapped to Solrato, e.g.
                    ' "Solrato.Components.Xml.Handler" becomes "Solrato.Xml.Handler". Callers
                    ' store the unmapped name in HandlerWrapper, so saved files keep it.
                    If handlerTypeName.StartsWith("Solrato.Components.") Then
                        handlerTypeName = "Solrato." & handlerTypeName.Substring("Solrato.Components.".Length)
                    End If

                    ' Create handler from handlers assembly
                    Dim sectionHandler As IConfigurationSectionHandler = CType(handlerAssembly.CreateInstance(handlerTypeName), IConfigurationSectionHandler)

                    ' CreateInstance returns Nothing when the assembly has no type of that name,
                    ' which is reported as CannotInstantiateType. A type that exists but lacks the
                    ' interface fails the CType above with InvalidCastException, which is caught
                    ' below.
                    If Not sectionHandler Is Nothing Then

                        ' The section name is used as a relative XPath, so "app/db" selects <db>
                        ' inside <app> under <configuration>. A declaration with no matching
                        ' element throws SectionDoesNotExist.
                        Dim sectionNode As XmlNode = Me._root.SelectSingleNode(sectionName)

                        If Not sectionNode Is Nothing Then

                            Dim item As Object = sectionHandler.Create(Nothing, Nothing, sectionNode)

                            ' Writable instances must be able to write every section back, because
                            ' GenerateSectionsXml emits only IXmlSerializable items. Read-only
                            ' instances accept any object.
                            If Not Me._readonly Then

                                ' Check if the item implements IXmlSerializable, if not throw an exception when not readonly
                                If Not TypeOf item Is IXmlSerializable Then
                                    Throw New ConfigurationException(ConfigurationExceptionType.ItemNotSerializable, item.GetType().Name)
                                End If
                            End If

                            If _log.IsDebugEnabled Then
                                _log.Debug("ProcessSection[Assembly] sectionName= " & sectionName & " section=" & item.ToString)
                            End If

                            ' Add the item to the hashtable
                            Me._sections.Add(sectionName, item)

                        Else

                            Throw New ConfigurationException(ConfigurationExceptionType.SectionDoesNotExist, sectionName, Me.ConfigName)

                        End If

                    Else

                        Throw New InstantiationException(InstantiationExceptionType.CannotInstantiateType, handlerTypeName, handlerAssembly.GetName().Name)
                    End If

                Catch ex As MissingMethodException
                    Throw New InstantiationException(InstantiationExceptionType.MethodNotFound, handlerTypeName)
                Catch ex As MethodAccessException
                    Throw New InstantiationException(InstantiationExceptionType.MethodAccessDenied, handlerTypeName)
                Catch ex As TargetInvocationException
                    ' Reflection wraps an exception thrown by the handler's constructor in
                    ' TargetInvocationException, which is reported as MethodThrowsException.
                    Throw New InstantiationException(InstantiationExceptionType.MethodThrowsException, handlerTypeName, handlerAssembly.GetName().Name)
                Catch ex As InvalidCastException
                    Throw New InstantiationException(InstantiationExceptionType.MethodNotDefinedForInterface, handlerTypeName, "System.Configuration.ICOnfigurationSectionHandler")
                End Try

            Else
                Throw New InstantiationException(InstantiationExceptionType.FailedToFindOrOpenAssembly, handlerAssembly.GetName().Name)
            End If

        End Sub

        ''' <summary>
        ''' Loads _filePath into a fresh document and resets _sections; callers reset _handlers
        ''' themselves. Malformed XML becomes InvalidXmlContent carrying the parser's message. A
        ''' missing file raises the framework's IO exceptions, which are not caught here.
        ''' </summary>
        Private Sub LoadConfigurationFile()

            Try
                Me._document = New XmlDocument()
                Me._document.CreateXmlDeclaration(_XML_VERSION, _XML_CHAR_SET, String.Empty)
                Me._document.Load(Me._filePath)
            Catch ex As XmlException
                Throw New ConfigurationException(ConfigurationExceptionType.InvalidXmlContent, Me._filePath, ex.Message)
            End Try

            Me._sections = New Hashtable
            ' The XPath matches only the document element, so a root with any other name throws
            ' SectionDoesNotExist.
            Me._root = Me._document.SelectSingleNode(_CONFIGURATION)

            If Me._root Is Nothing Then
                Throw New ConfigurationException(ConfigurationExceptionType.SectionDoesNotExist, _CONFIGURATION, Me._filePath)
            End If


        End Sub

        ''' <summary>
        ''' The string counterpart of LoadConfigurationFile, used by the string and default
        ''' constructors and by the saves to reparse generated XML. Its errors name the
        ''' configuration instead of a path.
        ''' </summary>
        Private Sub LoadConfiguration(ByVal configurationSource As String)

            Try
                Me._document = New XmlDocument()
                Me._document.CreateXmlDeclaration(_XML_VERSION, _XML_CHAR_SET, String.Empty)
                Me._document.LoadXml(configurationSource)
            Catch ex As XmlException
                Throw New ConfigurationException(ConfigurationExceptionType.InvalidXmlContent, Me._name, ex.Message)
            End Try

            Me._sections = New Hashtable
            Me._root = Me._document.SelectSingleNode(_CONFIGURATION)

            If Me._root Is Nothing Then
                Throw New ConfigurationException(ConfigurationExceptionType.SectionDoesNotExist, _CONFIGURATION, Me._name)
            End If

        End Sub

        Private Function GetConfigSectionXPath(ByVal sectionName As String) As String

            Dim xpath As String
            Dim path As String() = sectionName.Split("/".ToCharArray())

            If path.Length() > 1 Then
                xpath = _CONFIGURATION_SECTIONS
                For i As Integer = 0 To path.Length - 2
                    xpath &= "/sectionGroup[@name='" & path(i) & "']"
                Next
                xpath &= "/section[@name='" & path(path.Length - 1) & "']"
            Else
                xpath = "configSections/section[@name='" & sectionName & "']"
            End If

            If _log.IsDebugEnabled Then
                _log.Debug("GetConfigSectionXPath: sectionName=" & sectionName & " -> xpath: " & xpath)
            End If

            Return xpath

        End Function

        ''' <summary>
        ''' Rebuilds the document in a fixed order: declarations, then appSettings, then section
        ''' contents. _handlers and _sections are Hashtables, so sections come out in no set order,
        ''' and the text can differ from the loaded file even when nothing changed.
        ''' </summary>
        Private Function GenerateXml() As String

            Dim sb As New StringBuilder()

            sb.Append("<?xml version=""1.0"" encoding=""iso8859-1"" ?>")
            sb.Append("<configuration>")
            sb.Append("<configSections>")

            ' Declarations are added only when handlers exist, but the configSections element is
            ' always written, as LoadConfiguration expects.
            If Me._handlers.Count > 0 Then
                sb.Append(Me.GenerateConfigSectionsXml)
            End If

            sb.Append("</configSections>")

            If Not Me._appSettings Is Nothing Then
                sb.Append(Me._appSettings.ToXml())
            End If


            If Me._sections.Count > 0 Then
                sb.Append(Me.GenerateSectionsXml)
            End If

            sb.Append("</configuration>")

            Return sb.ToString()

        End Function

        ''' <summary>
        ''' Writes one declaration per _handlers entry. A one-part name becomes a section element; a
        ''' two-part name gets its own sectionGroup wrapper. For example, "app/db" with A.Handler in
        ''' A.Lib gives &lt;sectionGroup name="app" &gt;&lt;section name="db" type="A.Handler,A.Lib"
        ''' /&gt;&lt;/sectionGroup &gt;. Names with three or more parts are skipped.
        ''' </summary>
        Private Function GenerateConfigSectionsXml() As String

            Dim sb As New StringBuilder()

            If _log.IsDebugEnabled Then
                _log.Debug("GenerateConfigSectionsXml:")
            End If

            Dim sectionName As String
            Dim path As String()
            Dim wrapper As HandlerWrapper


            For Each sectionName In Me._handlers.Keys

                path = sectionName.Split("/".ToCharArray())
                wrapper = DirectCast(Me._handlers(sectionName), HandlerWrapper)

                If path.Length() = 1 Then

                    sb.Append("<section name=""" & path(0) & """ type=""" & wrapper.TypeName & "," & wrapper.AssemblyName & """ />")

                ElseIf path.Length = 2 Then

                    sb.Append("<sectionGroup name=""" & path(0) & """ >")
                    sb.Append("<section name=""" & path(1) & """ type=""" & wrapper.TypeName & "," & wrapper.AssemblyName & """ />")
                    sb.Append("</sectionGroup >")

                End If

            Next


            Return sb.ToString()

        End Function

        ''' <summary>
        ''' Appends each section's own ToXml output and wraps two-part names in an element named
        ''' after the group. "app/db" is written inside &lt;app&gt;…&lt;/app&gt;, the same path
        ''' ProcessSection reads it from. Items that are Nothing or not IXmlSerializable are logged
        ''' and left out, as are names with three or more parts.
        ''' </summary>
        Private Function GenerateSectionsXml() As String

            Dim sb As New StringBuilder

            For Each entry As DictionaryEntry In Me._sections

                If Not entry.Value Is Nothing Then

                    If TypeOf entry.Value Is IXmlSerializable Then

                        _log.Debug("GenerateSectionsXml: item is IXmlSerializable")

                        Dim path As String() = CStr(entry.Key).Split("/".ToCharArray())

                        If path.Length = 1 Then
                            sb.Append(CType(entry.Value, IXmlSerializable).ToXml())
                        ElseIf path.Length = 2 Then
                            sb.Append("<" & path(0) & ">")
                            sb.Append(CType(entry.Value, IXmlSerializable).ToXml())
                            sb.Append("</" & path(0) & ">")
                        End If


                    Else
                        _log.Error("GenerateSectionsXml: item with key= " & entry.Key.ToString + " is " & entry.Value.GetType().Name)
                    End If
                Else
                    _log.Error("GenerateSectionsXml: item with key= " & entry.Key.ToString + " is nothing")
                End If
            Next

            Return sb.ToString()

        End Function

#End Region

#End Region

    End Class

End Namespace
