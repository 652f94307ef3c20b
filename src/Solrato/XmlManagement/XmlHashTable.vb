' Holds string settings in a Hashtable: the table is loaded from a configuration section's add
' elements, changed through guarded add, set, update and remove methods, and written back out as
' XML. The XmlNode constructor, which XmlHashtableSectionHandler calls, copies each key and value
' attribute pair into the table. The Add, SetValue, Update and Remove overloads declared here set
' a dirty flag that IsDirty exposes. Changes made through the inherited Hashtable members do not
' set that flag. ToXml writes the same add-element form that the node constructor reads, while
' ToString writes one element per key instead.
Imports System.Configuration

Imports System.XMl
Imports System.Text
Imports System.Collections

Imports Solrato.ConfigurationManagement.Configuration
Imports Solrato.XmlManagement.SectionHandlers
Imports Solrato.LogManagement
Imports Solrato.Exceptions

Namespace XmlManagement

    Public Class XmlHashTable
        Inherits Hashtable
        Implements IXmlSerializable
        Implements IConfigurationSection

#Region " Constants "

        Private Const _KEY_ATTRIBUTE As String = "key"
        Private Const _VALUE_ATTRIBUTE As String = "value"

        ''' <summary>
        ''' The element name is lowercased before this comparison, so "Add" and "ADD" elements also
        ''' load.
        ''' </summary>
        Private Const _ADD_ELEMENT As String = "add"

        ''' <summary>
        ''' The default wrapper element name, used when no name or node is given.
        ''' </summary>
        Private Const _ROOT_NAME As String = "XmlHashTable"

        Private Const _XML_CHAR_SET As String = "iso8859-1"
        Private Const _XML_VERSION As String = "1.0"

#End Region

#Region " Private Members "

        ''' <summary>
        ''' The name of the element that wraps the output of ToXml and ToString. It comes from the
        ''' section node, the name constructor or the default.
        ''' </summary>
        Private _rootName As String

        ''' <summary>
        ''' The logger is shared by all instances and reassigned by every constructor. The node
        ''' constructor uses it to report duplicate keys.
        ''' </summary>
        Private Shared _log As log4net.ILog

        ''' <summary>
        ''' This starts False and only the mutating wrappers set it; nothing in this class clears it
        ''' again.
        ''' </summary>
        Private _dirty As Boolean = False

#End Region

#Region " Contructors "

        ''' <summary>
        ''' The other constructors chain here first, so the logger and the default root name are set
        ''' before they run.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            _log = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
            _rootName = _ROOT_NAME
        End Sub

        Public Sub New(ByVal name As String)
            Me.New()
            _rootName = name
        End Sub

        ''' <summary>
        ''' Loading uses MyBase.Add directly, so a freshly loaded table reports IsDirty as False.
        ''' </summary>
        Public Sub New(ByVal node As XmlNode)
            Me.New()

            ' The root name is taken from the node so that ToXml writes the entries back under the
            ' same section element name.
            _rootName = node.Name

            ' Only element children named add are read. Comments, text and elements with other
            ' names are skipped.
            For Each _childNode As XmlNode In node.ChildNodes

                If _childNode.NodeType = XmlNodeType.Element AndAlso _
                    _childNode.Name.ToLower.Equals(_ADD_ELEMENT) Then

                    Dim _key As XmlAttribute = _childNode.Attributes(_KEY_ATTRIBUTE)
                    Dim _value As XmlAttribute = _childNode.Attributes(_VALUE_ATTRIBUTE)

                    ' A missing key or value attribute stops the whole load, and the exception
                    ' carries the missing attribute's name.
                    If _key Is Nothing Then
                        Throw New XmlManagementException(XmlManagementExceptionType.XmlManagement_CannotWriteXmlFile, New String() {_KEY_ATTRIBUTE})
                    End If
                    If _value Is Nothing Then
                        Throw New XmlManagementException(XmlManagementExceptionType.XmlManagement_CannotWriteXmlFile, New String() {_VALUE_ATTRIBUTE})
                    End If

                    ' On a duplicate key the first value is kept and the later one is only logged.
                    ' For example, key="a" value="1" followed by key="a" value="2" leaves "a" set
                    ' to "1".
                    If MyBase.ContainsKey(_key.Value) Then
                        _log.Error("Table aready contains key:" & _key.Value & " replacing '" & MyBase.Item(_key.Value).ToString() & "' with '" & _value.Value)
                    Else
                        MyBase.Add(_key.Value, _value.Value)
                    End If

                End If

            Next

        End Sub

#End Region

        Public ReadOnly Property IsDirty() As Boolean Implements IXmlSerializable.IsDirty
            Get
                Return _dirty
            End Get
        End Property

        ''' <summary>
        ''' Entries appear in Hashtable enumeration order, not in the order they were loaded or
        ''' added.
        ''' </summary>
        Public Function ToXml() As String Implements IXmlSerializable.ToXml

            Dim _sb As New StringBuilder
            Dim _doc As New XmlDocument
            _doc.CreateXmlDeclaration(_XML_VERSION, _XML_CHAR_SET, String.Empty)

            ' The root name is written as is, without escaping.
            _sb.Append("<")
            _sb.Append(_rootName)
            _sb.Append(">")


            ' For example, a table named "app" that holds port=80 becomes <app><add key="port"
            ' value="80" /></app>, which the node constructor can read back.
            For Each _key As String In MyBase.Keys

                ' The key and value go through a text node so markup characters are escaped, and
                ' quotes are escaped for the attribute, e.g. "a<b" is written as "a&lt;b".
                Dim _value As XmlText = _doc.CreateTextNode(Item(_key))

                _sb.Append("<add key=""")
                _sb.Append(_doc.CreateTextNode(_key).OuterXml.Replace("""", "&quot;"))
                _sb.Append(""" value=""")
                _sb.Append(_value.OuterXml.Replace("""", "&quot;"))
                _sb.Append(""" />")

            Next

            _sb.Append("</")
            _sb.Append(_rootName)
            _sb.Append(">")

            Return _sb.ToString()

        End Function

#Region "ICONFIGURATIONSECTION IMPLEMENTATIONS"

        ''' <summary>
        ''' For a missing name this returns Nothing rather than throwing, because it goes through
        ''' the String Item overload.
        ''' </summary>
        Public Function GetSetting(ByVal name As String) As String Implements Solrato.ConfigurationManagement.Configuration.IConfigurationSection.GetSetting
            Return Me.Item(name)
        End Function

        Public Function ContainsSetting(ByVal name As String) As Boolean Implements Solrato.ConfigurationManagement.Configuration.IConfigurationSection.ContainsSetting
            Return Me.ContainsKey(name)
        End Function

        ''' <summary>
        ''' Throws InvalidArgumentException if the name is not already present.
        ''' </summary>
        Public Sub UpdateSetting(ByVal name As String, ByVal value As String) Implements Solrato.ConfigurationManagement.Configuration.IConfigurationSection.UpdateSetting
            Me.Update(name, value)
        End Sub

        ''' <summary>
        ''' Resolves to the String Add overload, so it throws if the name already exists.
        ''' </summary>
        Public Sub AddSetting(ByVal name As String, ByVal value As String) Implements Solrato.ConfigurationManagement.Configuration.IConfigurationSection.AddSetting
            Me.Add(name, value)
        End Sub

        ''' <summary>
        ''' Together with HandlerTypeName, this identifies the handler class that builds this table
        ''' from a section node.
        ''' </summary>
        Public ReadOnly Property HandlerAssemblyName() As String
            Get
                Return GetType(XmlHashtableSectionHandler).Assembly.GetName.Name
            End Get
        End Property

        Public ReadOnly Property HandlerTypeName() As String
            Get
                Return GetType(XmlHashtableSectionHandler).FullName
            End Get
        End Property

#End Region

#Region " Getter Mathods"

        ''' <summary>
        ''' An absent key yields Nothing, since the Hashtable indexer returns Nothing and CStr
        ''' passes it through.
        ''' </summary>
        Public Overloads Function Item(ByVal key As String) As String
            Return CStr(MyBase.Item(key))
        End Function

        ''' <summary>
        ''' The default is used only when the key is absent. A key stored with an empty string
        ''' returns that empty string.
        ''' </summary>
        Public Overloads Function Item(ByVal key As String, ByVal defaultValue As String) As String

            If MyBase.ContainsKey(key) Then
                Return CStr(MyBase.Item(key))
            End If

            Return defaultValue

        End Function

        ''' <summary>
        ''' The stored string goes through CInt, so a present key with non-numeric text throws
        ''' InvalidCastException instead of returning the default.
        ''' </summary>
        Public Overloads Function Item(ByVal key As String, ByVal defaultValue As Integer) As Integer

            If MyBase.ContainsKey(key) Then
                Return CInt(MyBase.Item(key))
            End If

            Return defaultValue

        End Function

        ''' <summary>
        ''' The invariant culture matches how the Double overloads of Add and SetValue write values,
        ''' so a stored "1.5" reads back as 1.5 whatever the current culture is.
        ''' </summary>
        Public Overloads Function Item(ByVal key As String, ByVal defaultValue As Double) As Double

            If MyBase.ContainsKey(key) Then
                Return Convert.ToDouble(MyBase.Item(key), Globalization.CultureInfo.InvariantCulture)
            End If

            Return defaultValue

        End Function

#End Region

#Region " Setter Methods"

#Region "Add"
        ''' <summary>
        ''' Adds along key and it's value. If the key already
        ''' exists, then use the overloaded Set_Value method.
        ''' </summary>
        '''<param name="key"></param>
        ''' <param name="value"></param>
        Overloads Sub Add(ByVal key As String, ByVal value As String)
            ' Existing keys are rejected instead of overwritten; use SetValue or Update to change
            ' a value.
            If Not MyBase.ContainsKey(key) Then
                MyBase.Add(key, value)
                _dirty = True
            Else
                Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidArgument_AlreadyExists, New String() {key})
            End If
        End Sub

        ''' <summary>
        ''' Adds along key and it's value. If the key already
        ''' exists, then use the overloaded Set_Value method.
        ''' </summary>
        '''<param name="key"></param>
        ''' <param name="value"></param>
        Overloads Sub Add(ByVal key As String, ByVal value As Int32)
            If Not MyBase.ContainsKey(key) Then
                ' The integer is stored as text, so it is read back through the Integer Item
                ' overload.
                MyBase.Add(key, value.ToString)
                _dirty = True
            Else
                Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidArgument_AlreadyExists, New String() {key})
            End If
        End Sub

        ''' <summary>
        ''' Adds along key and it's value. If the key already
        ''' exists, then use the overloaded Set_Value method.
        ''' </summary>
        '''<param name="key"></param>
        ''' <param name="value"></param>
        Overloads Sub Add(ByVal key As String, ByVal value As Double)

            If Not MyBase.ContainsKey(key) Then
                ' Writing with the invariant culture stores 1.5 as "1.5" rather than "1,5", which
                ' keeps it readable by the Double Item overload.
                MyBase.Add(key, value.ToString(Globalization.CultureInfo.InvariantCulture))
                _dirty = True
            Else
                Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidArgument_AlreadyExists, New String() {key})
            End If
        End Sub
#End Region

#Region "Set_Value"

        ''' <summary>
        ''' Sets and overwrites a value for a key. Adds the key
        ''' if it does not exist.
        ''' </summary>
        '''<param name="key"></param>
        ''' <param name="value"></param>
        Sub SetValue(ByVal key As String, ByVal value As String)
            ' This behaves as an upsert, and it marks the table dirty even when the new value
            ' equals the old one.
            If Not MyBase.ContainsKey(key) Then
                MyBase.Add(key, value)
                _dirty = True
            Else
                MyBase.Item(key) = value
                _dirty = True
            End If
        End Sub

        ''' <summary>
        ''' Sets and overwrites a value for a key.
        ''' See SetValue (key, value)
        ''' </summary>
        '''<param name="key"></param>
        ''' <param name="value"></param>
        Sub SetValue(ByVal key As String, ByVal value As Int32)
            If Not MyBase.ContainsKey(key) Then
                MyBase.Add(key, value.ToString)
                _dirty = True
            Else
                MyBase.Item(key) = value.ToString
                _dirty = True
            End If
        End Sub

        ''' <summary>
        ''' Sets and overwrites a value for a key.
        ''' See SetValue (key, value)
        ''' </summary>
        '''<param name="key"></param>
        ''' <param name="value"></param>
        Sub SetValue(ByVal key As String, ByVal value As Double)
            If Not MyBase.ContainsKey(key) Then
                MyBase.Add(key, value.ToString(Globalization.CultureInfo.InvariantCulture))
                _dirty = True
            Else
                MyBase.Item(key) = value.ToString(Globalization.CultureInfo.InvariantCulture)
                _dirty = True
            End If
        End Sub

#End Region

#Region "Update"

        ''' <summary>
        ''' This is the String overload that ContainsSetting calls.
        ''' </summary>
        Public Overloads Function ContainsKey(ByVal key As String) As Boolean
            Return MyBase.ContainsKey(key)
        End Function

        ''' <summary>
        ''' Updates a value for a key that already exists.
        ''' Throws an exception if the key does not exist.
        ''' Why? Because if you want to add a value use
        ''' add, and if you want to override a value use
        ''' set.
        ''' </summary>
        '''<param name="key"></param>
        ''' <param name="value"></param>
        Overloads Sub Update(ByVal key As String, ByVal value As String)
            ' Unlike SetValue, this never creates a key, so a typo in the key surfaces as an
            ' exception.
            If MyBase.ContainsKey(key) Then
                MyBase.Item(key) = value
                _dirty = True
            Else
                Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidArgument_NotFound, New String() {key})
            End If
        End Sub

#End Region

#Region " Remove"

        ''' <summary>
        ''' Removes the key from the hashtable, if it exists
        ''' </summary>
        '''<param name="key"></param>
        Overloads Sub Remove(ByVal key As String)
            ' Removing an absent key does nothing and leaves the dirty flag unchanged.
            If MyBase.ContainsKey(key) Then
                MyBase.Remove(key)
                _dirty = True
            End If
        End Sub


#End Region

#End Region

        ''' <summary>
        ''' Each key becomes its own element name, without escaping, and only the value is escaped.
        ''' For example, port=80 under "app" gives
        ''' &lt;app&gt;&lt;port&gt;80&lt;/port&gt;&lt;/app&gt;, a shape the node constructor does
        ''' not read because it only loads add elements.
        ''' </summary>
        Public Overrides Function ToString() As String

            Dim _sb As New StringBuilder
            Dim _doc As New XmlDocument
            _doc.CreateXmlDeclaration(_XML_VERSION, _XML_CHAR_SET, String.Empty)

            _sb.Append("<")
            _sb.Append(_rootName)
            _sb.Append(">")

            For Each _key As String In MyBase.Keys

                Dim _value As XmlText = _doc.CreateTextNode(Item(_key))
                _sb.Append("<")
                _sb.Append(_key)
                _sb.Append(">")
                _sb.Append(_value.OuterXml)
                _sb.Append("</")
                _sb.Append(_key)
                _sb.Append(">")

            Next

            _sb.Append("</")
            _sb.Append(_rootName)
            _sb.Append(">")

            Return _sb.ToString()

        End Function


    End Class

End Namespace
