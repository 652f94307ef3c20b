' XmlSection wraps one XML element, the root, together with the XmlDocument that owns it, and
' offers typed read, add, update, replace and remove operations on that element and its
' descendants. A node is located either directly or by an XPath evaluated against the root. Text
' sources are parsed by ProcessSource, which takes the first element as root and the first
' declaration, if any; an existing node can also be wrapped without parsing, and the section then
' edits that node's tree in place. Most operations come in three layers: a root-only form calls an
' XPath form, which resolves the node (an empty path means the root, no match raises NodeNotFound)
' and calls a node form that does the work. New nodes are created through _document, and each
' successful change sets the dirty flag.
#Region " Imports "
Imports System.Xml
Imports System.Text
Imports System.Globalization
Imports System.Reflection

Imports Solrato.ConfigurationManagement.Configuration
Imports Solrato.XmlManagement.SectionHandlers
#End Region

Namespace XmlManagement

  ''' <summary>
  ''' Implements IXmlSerializable through ToXml and IsDirty, and IConfigurationSection through
  ''' setting methods that treat a setting name as an XPath under the root.
  ''' </summary>
  Public Class XmlSection
    Implements IXmlSerializable, IConfigurationSection

    ''' <summary>
    ''' One logger shared by all instances, keyed on the declaring type. It records read traces, the
    ''' AddChildren rollback and errors from UpdateNode and UpdateSection.
    ''' </summary>
    Protected Shared myLog As log4net.ILog = LogManagement.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Lowercase spellings written for Booleans by CreateNode, AddChildNode, AddAttribute,
    ''' AddAttributes, AddChildren and UpdateNodeValue. GetBoolean lowercases the stored text before
    ''' comparing with _BOOLEAN_TRUE, so "TRUE" reads back True and anything else, such as "yes",
    ''' reads back False.
    ''' </summary>
    Private Const _BOOLEAN_TRUE As String = "true"
    Private Const _BOOLEAN_FALSE As String = "false"
    Private Const _CDATA_START_TAG As String = "<![CDATA["
    Private Const _CDATA_END_TAG As String = "]]>"
    Private Const _XML_CHAR_SET As String = "iso8859-1"
    ''' <summary>
    ''' Version and character set are passed by the private constructor to CreateXmlDeclaration.
    ''' ToXml(True) prefixes that declaration when the parsed source carried none of its own.
    ''' </summary>
    Private Const _XML_VERSION As String = "1.0"
    Private Const _XML_DECLARATION As String = "<?xml version=""1.0"" encoding=""iso8859-1""?>"
    Private Const _XML_DECLARATION_START As String = "<?xml"

    ''' <summary>
    ''' Every node this class creates comes from this document, so it has to be the owner of myRoot.
    ''' XmlNode.AppendChild rejects a node made by a different document with an ArgumentException,
    ''' which the Add methods report as InvalidArgument.
    ''' </summary>
    Private _document As XmlDocument
    ''' <summary>
    ''' Starts as the declaration built in the private constructor. ProcessSource replaces it with
    ''' the first declaration found in a parsed source.
    ''' </summary>
    Private _xmlDeclaration As XmlDeclaration
    ''' <summary>
    ''' Fixed culture shared by Date2StorageString and StorageString2Date, so stored dates don't
    ''' follow the thread culture. The False argument turns off user overrides, so machine settings
    ''' can't change the pattern.
    ''' </summary>
    Private Shared _cultureInfo As CultureInfo = New CultureInfo("sv-SE", False)

#Region " Properties "
    ''' <summary>
    ''' Setting Document does not move myRoot. Assigning a document other than Root.OwnerDocument
    ''' leaves later creates in one document and appends in another.
    ''' </summary>
    Public Property Document() As XmlDocument
      Get
        Return _document
      End Get
      Set(ByVal _document As XmlDocument)
        Me._document = _document
      End Set
    End Property

#End Region

#Region " Instance Data "

  ''' <summary>
  ''' The element that every XPath here is evaluated against and that ToXml serializes. It is
  ''' Nothing until a constructor or the Root setter fills it, and the members that read it assume
  ''' it has been set.
  ''' </summary>
  Protected myRoot As XmlElement
  Protected mySource As String      ' The xml string.
  ''' <summary>
  ''' Cleared only by ProcessSource and the Root setter. Every successful edit made through this
  ''' instance sets it.
  ''' </summary>
  Protected myDirty As Boolean    ' Is true if the section has been modified.

#End Region


#Region " Properties "

    ''' <summary>
    ''' Holds the markup that was last loaded or assigned and is not rebuilt after edits, so ToXml
    ''' is the way to read the current tree. Assigning it re-parses through ProcessSource, which
    ''' replaces the root and declaration and clears the dirty flag.
    ''' </summary>
    Public Property Source() As String
      Get
        Return mySource
      End Get

      Set(ByVal _Source As String)
        mySource = _Source
        ProcessSource()
      End Set
    End Property

    ''' <summary>
    ''' Adopts the given element and its owner document without parsing, so later edits act directly
    ''' on the caller's tree. A Nothing value raises NullReferenceException at OwnerDocument.
    ''' </summary>
    Public Property Root() As XmlElement
      Get
        Return myRoot
      End Get
      Set(ByVal _root As XmlElement)
        myRoot = _root
        Me._document = myRoot.OwnerDocument
        ' Set source to xml string of root node.
        mySource= myRoot.OuterXml
        myDirty = False
      End Set
    End Property

    ''' <summary>
    ''' Never Nothing once any constructor has run, because the private constructor always creates
    ''' one. ToXml(True) reads its OuterXml without a check.
    ''' </summary>
    Public ReadOnly Property XmlDeclaration() As XmlDeclaration
      Get
        Return _xmlDeclaration
      End Get
    End Property

    ''' <summary>
    ''' Counts any kind of child, including text and comments, so &lt;a&gt;text&lt;/a&gt; gives True
    ''' and &lt;a/&gt; gives False.
    ''' </summary>
    Public ReadOnly Property HasChildNodes() As Boolean
      Get
        Return myRoot.HasChildNodes
      End Get
    End Property

    ''' <summary>
    ''' Simple name of the assembly that holds XmlSectionHandler, without version or culture.
    ''' Together with HandlerTypeName it names the handler type by assembly and full type name.
    ''' </summary>
    Public ReadOnly Property HandlerAssemblyName() As String
      Get
        Return GetType(XmlSectionHandler).Assembly.GetName().Name
      End Get
    End Property

    Public ReadOnly Property HandlerTypeName() As String
      Get
        Return GetType(XmlSectionHandler).FullName
      End Get
    End Property

#End Region


#Region " Initialization "

  ''' <summary> Constructor </summary>
   Private Sub New()
    ' Every public constructor calls this first, so a fresh document and a default declaration
    ' exist before a source is parsed or a node is adopted.
    myDirty = False
      _document = new XmlDocument()
      _xmlDeclaration = _document.CreateXmlDeclaration(_XML_VERSION, _XML_CHAR_SET, String.Empty)
  End Sub

  ''' <summary>
  ''' An empty source is rejected with EmptySource before parsing. A Nothing argument fails at
  ''' .Length with NullReferenceException, and malformed text surfaces as InvalidXml from
  ''' ProcessSource.
  ''' </summary>
  Public Sub New(ByVal xmlSource As String)
    Me.new
    If (xmlSource.Length = 0) Then
      Throw New XmlManagementException(XmlManagementExceptionType.EmptySource)
    End If
    mysource = xmlSource
    ProcessSource
  End Sub

  ''' <summary>
  ''' Applies the same empty check, then swaps in the caller's document before ProcessSource runs.
  ''' The source is therefore loaded by that document, not by the fresh one from the private
  ''' constructor, and the resulting root belongs to it. AddChildSection and the section retry paths
  ''' use this form to place markup in a target document.
  ''' </summary>
  Public Sub New(ByVal xmlSource As String, ByVal document As XmlDocument)
      Me.new
      If xmlSource.Length = 0 Then
          Throw New XmlManagementException(XmlManagementExceptionType.EmptySource)
      End If
      Me._document = document
      mysource = xmlSource
      ProcessSource
  End Sub

  ''' <summary>
  ''' Wraps rootNode without copying or parsing, so edits through this section change the tree that
  ''' rootNode lives in. DirectCast needs an XmlElement; any other node type raises
  ''' InvalidCastException. The declaration stays the default one from the private constructor, not
  ''' one from the owner document.
  ''' </summary>
  Public Sub New(ByVal rootNode As XmlNode)
      Me.new
      myRoot = DirectCast(rootNode, XmlElement)
      mySource = myRoot.OuterXml
      Me._document = myRoot.OwnerDocument
  End Sub

#End Region


#Region " Public Properties/Functions "

    Public ReadOnly Property IsDirty As Boolean Implements IXmlSerializable.IsDirty
        Get
            Return myDirty
        End Get
    End Property

    ''' <summary>
    ''' Both branches return the root's OuterXml, so the result is always the current tree, without
    ''' a declaration, whether or not the section is dirty.
    ''' </summary>
    Public Function ToXml() As String Implements IXmlSerializable.ToXml
        If myDirty then 
             Return   myRoot.OuterXml
        Else
             Return   myRoot.OuterXml
        End If        
 
    End Function

    ''' <summary>
    ''' With True, the declaration markup is placed directly before the root markup with no
    ''' separator between them; with False, the result equals ToXml().
    ''' </summary>
    Public Function ToXml( includeXmlDeclaration as boolean) as String
        Dim myBuilder As StringBuilder = New StringBuilder()

        if includeXmlDeclaration Then
            myBuilder.Append(XmlDeclaration.OuterXml)
            myBuilder.Append(myRoot.OuterXml)
            return myBuilder.ToString()
        Else
            Return   myRoot.OuterXml
        End If   
      
    End Function

    ''' <summary>
    ''' The name is an XPath relative to the root, so "db/host" reads the text of a host element
    ''' inside a db child. The result is Nothing when nothing matches and "" when the node exists
    ''' but has no text.
    ''' </summary>
    Public  Function GetSetting(name As String) As String  Implements IConfigurationSection.GetSetting
        Return Me.GetString(name)
    End Function
    ''' <summary>
    ''' Relies on GetString returning Nothing only when no node matches, so an existing empty
    ''' element such as &lt;host/&gt; counts as contained.
    ''' </summary>
    Public  Function ContainsSetting(name As String) As Boolean Implements IConfigurationSection.ContainsSetting
        If Not (Me.GetString(name) Is Nothing) Then
            Return True
          Else
            Return False
         End If
    End Function
    ''' <summary>
    ''' Raises NodeNotFound when the setting does not exist yet; it never creates one, so AddSetting
    ''' has to come first.
    ''' </summary>
    Public  Sub UpdateSetting(name As String, value As String) Implements IConfigurationSection.UpdateSetting
        Me.UpdateNodeValue(name, value)
    End Sub
    ''' <summary>
    ''' Always appends a new text element directly under the root, even if one with that name
    ''' exists. GetSetting then reads the first match in document order, and GetChildren reports the
    ''' later one as a duplicate. Here name must be a valid element name, not an XPath.
    ''' </summary>
    Public Sub AddSetting(name As String, value As String) Implements IConfigurationSection.AddSetting
        AddChildNode(name, value, XmlSectionValueNodeType.Text)
    End Sub

    ''' <summary> Clone the object </summary>
    ''' <remarks> Clone this instance of xmlSection </remarks>
    ''' <returns> Object identical to this instance </returns>
    Public Function Clone() As XmlSection
        ' Serializes with the declaration and re-parses into a new document. The clone shares no
        ' nodes with this section and starts out not dirty.
        Return New XmlSection(ToXml(true))
    End Function

    ''' <summary>
    ''' Compares the serialized root markup exactly, so attribute order, whitespace and prefixes
    ''' count: &lt;a x="1" y="2"/&gt; and &lt;a y="2" x="1"/&gt; are unequal. It is declared
    ''' Overloads, not Overrides, so Object.Equals and hash-based collections still use reference
    ''' identity. A Nothing argument raises NullReferenceException.
    ''' </summary>
    Overloads Function Equals(section As XmlSection) as Boolean
        If (me.Root.OuterXml.Equals(section.Root.OuterXml)) Then
            Return true
        Else
            Return false
        End If
    End Function

    ''' <summary>
    ''' Shared helper that returns a node's markup without needing a section instance.
    ''' </summary>
    Public Shared Function Node2Xml(node As XmlNode) As String
        Return node.OuterXml
    End Function


  ''' <summary>
  ''' Returns the same markup as ToXml(), without a declaration, so debug output shows the current
  ''' tree.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return ToXml()
  End Function

  ''' <summary>
  ''' Creates the node in _document but does not insert it; the caller must append it. Only
  ''' Attribute, CDATA and Element are handled, and any other node type returns Nothing. For CDATA,
  ''' the first argument becomes the section's content.
  ''' </summary>
  Public Function CreateNode(name As String, nodeType As XmlNodeType) _
  As XmlNode
    Dim node As XmlNode = Nothing ' Node to create.

    If (nodeType = XmlNodeType.Attribute) Then
      node = _document.CreateAttribute(name)
    ElseIf (nodeType = XmlNodeType.CDATA) Then
      node = _document.CreateCDataSection(name)
    ElseIf (nodeType = XmlNodeType.Element) Then
      node = _document.CreateElement(name)
    End If

    Return node
  End Function

  ''' <summary>
  ''' An attribute gets value as its Value, and an element gets a single text child holding value. A
  ''' CDATA section is created from name and its Value is then set to value, so its content ends up
  ''' as value. The returned node is not attached to any parent.
  ''' </summary>
  Public Function CreateNode(name As String, value As String, nodeType As XmlNodeType) As XmlNode
    Dim node as XmlNode = Nothing ' Node to create.
    Dim textNode As XmlText ' For element type text.

    Select Case nodeType
      Case XmlNodeType.Attribute
        node = _document.CreateAttribute(name)
        node.Value = value
      Case XmlNodeType.CDATA
        node = _document.CreateCDataSection(name)
        node.Value = value
      Case XmlNodeType.Element
        node= _document.CreateElement(name)
        textNode = _document.CreateTextNode(value)
        node.AppendChild(textNode)
    End Select

      Return node
  End Function

  ''' <summary>
  ''' The Boolean is written as lowercase text, so CreateNode("on", True, XmlNodeType.Element)
  ''' yields &lt;on&gt;true&lt;/on&gt;, which GetBoolean reads back as True.
  ''' </summary>
  Public Function CreateNode(name As String, value As Boolean, nodeType As XmlNodeType) As XmlNode
    Dim node As XmlNode = Nothing ' Node to create.
    Dim textNode As XmlText ' For element type text.

    Select Case nodeType
      Case XmlNodeType.Attribute
        node = _document.CreateAttribute(name)
        If value Then
          node.Value = _BOOLEAN_TRUE
        Else
          node.Value = _BOOLEAN_FALSE
        End If
      Case XmlNodeType.CDATA
        node = _document.CreateCDataSection(name)
        If value Then
          node.Value = _BOOLEAN_TRUE
        Else
          node.Value = _BOOLEAN_FALSE
        End If
      Case XmlNodeType.Element
        node= _document.CreateElement(name)
        If value Then
          textNode = _document.CreateTextNode(_BOOLEAN_TRUE)
        Else
          textNode = _document.CreateTextNode(_BOOLEAN_FALSE)
        End If
        node.AppendChild(textNode)
    End Select

    Return node
  End Function

  ''' <summary>
  ''' Invariant formatting means -1234 becomes "-1234" with no group separators, whatever the thread
  ''' culture.
  ''' </summary>
  Public Function CreateNode(name As String, value As Integer, nodeType As XmlNodeType) As XmlNode
    Dim node As XmlNode = Nothing ' Node to create.
    Dim textNode As XmlText ' For element type text.

    Select Case nodeType
      Case XmlNodeType.Attribute
        node = _document.CreateAttribute(name)
        node.Value = value.ToString( NumberFormatInfo.InvariantInfo )
      Case XmlNodeType.CDATA
        node = _document.CreateCDataSection(name)
        node.Value = value.ToString( NumberFormatInfo.InvariantInfo )
        textNode = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
      Case XmlNodeType.Element
        node= _document.CreateElement(name)
        textNode = _document.CreateTextNode(value.ToString(NumberFormatInfo.InvariantInfo))
        node.AppendChild(textNode)
    End Select

    Return node
  End Function

  ''' <summary>
  ''' Formatted like the Integer overload, so 9000000000 becomes "9000000000" without separators.
  ''' </summary>
  Public Function CreateNode(name As String, value As Long, nodeType As XmlNodeType) As XmlNode
    Dim node As XmlNode = Nothing ' Node to create.
    Dim textNode As XmlText ' For element type text.

    Select Case nodeType
      Case XmlNodeType.Attribute
        node = _document.CreateAttribute(name)
        node.Value = value.ToString( NumberFormatInfo.InvariantInfo )
      Case XmlNodeType.CDATA
        node = _document.CreateCDataSection(name)
        node.Value = value.ToString( NumberFormatInfo.InvariantInfo )
        textNode = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
      Case XmlNodeType.Element
        node= _document.CreateElement(name)
        textNode = _document.CreateTextNode(value.ToString(NumberFormatInfo.InvariantInfo))
        node.AppendChild(textNode)
    End Select

    Return node
  End Function

  ''' <summary>
  ''' Invariant formatting always uses a period, so 1234.5 becomes "1234.5" even on a thread whose
  ''' culture writes "1234,5". GetDouble parses it back with the same format.
  ''' </summary>
  Public Function CreateNode(name As String, value As Double, nodeType As XmlNodeType) As XmlNode
    Dim node As XmlNode = Nothing ' Node to create.
    Dim textNode As XmlText ' For element type text.

    Select Case nodeType
      Case XmlNodeType.Attribute
        node = _document.CreateAttribute(name)
        node.Value = value.ToString( NumberFormatInfo.InvariantInfo )
      Case XmlNodeType.CDATA
        node = _document.CreateCDataSection(name)
        node.Value = value.ToString( NumberFormatInfo.InvariantInfo )
        textNode = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
      Case XmlNodeType.Element
      node= _document.CreateElement(name)
      textNode = _document.CreateTextNode(value.ToString(NumberFormatInfo.InvariantInfo))
      node.AppendChild(textNode)
    End Select

    Return node
  End Function

  Public Function CreateChildSection(name As String) As XmlSection
    ' The element is created in this section's document, so name has to be a valid XML name. The
    ' new section is not appended to this one.
    Return New XmlSection(_document.CreateElement(name))
  End Function

  ''' <summary>
  ''' Root form of AddAttributes; entries are formatted and applied by the node overload.
  ''' </summary>
  Public Sub AddAttributes(attributes As Hashtable)
    AddAttributes(myRoot, attributes)
  End Sub

  ''' <summary>
  ''' The root-level AddAttribute overloads call the node forms below. Adding an attribute whose
  ''' name already exists on the root replaces the old attribute rather than creating a second one.
  ''' </summary>
  Public Function AddAttribute(name As String, value As String) As XmlAttribute
    return AddAttribute(myRoot, name, value)
  End Function

  Public Function AddAttribute(name As String, value As Boolean) As XmlAttribute
    return AddAttribute(myRoot, name, value)
  End Function

  Public Function AddAttribute(name As String, value As Integer) As XmlAttribute
    return AddAttribute(myRoot, name, value)
  End Function

  Public Function AddAttribute(name As String, value As Long) As XmlAttribute
    return AddAttribute(myRoot, name, value)
  End Function

  Public Function AddAttribute(name As String, value As Double) As XmlAttribute
    return AddAttribute(myRoot, name, value)
  End Function

  ''' <summary>
  ''' Root form of AddChildren; an ArgumentException while adding rolls back every child appended by
  ''' this call.
  ''' </summary>
  Public Sub AddChildren(children As Hashtable)
    AddChildren(myRoot,children)
  End Sub

  ''' <summary>
  ''' Appends an empty element under the root. The read-only check runs before any node is created.
  ''' Only ArgumentException and InvalidOperationException from the DOM are translated into
  ''' XmlManagementException; any other exception passes through unchanged.
  ''' </summary>
  Public Function AddChildNode(name As String) As XmlNode
    If myRoot.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

    Dim node As XmlElement
    Try
      node = _document.CreateElement(name)

      myRoot.AppendChild(node)
      myDirty = True
    Catch e As ArgumentException
      Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
    Catch e As InvalidOperationException
      Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation, e.Message)
    End Try

    Return node
  End Function

    ''' <summary>
    ''' CDATA keeps value verbatim, so "&lt;b&gt;" stays unescaped inside the section, while Text
    ''' escapes it to &amp;lt;b&amp;gt; on serialization. With any other nodeType value the element
    ''' is appended empty.
    ''' </summary>
    Public Function AddChildNode(name As String, value As String, nodeType As XmlSectionValueNodeType) As XmlNode
        If myRoot.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node as XmlElement
        Dim cData As XmlCDataSection
        Dim textNode As XmlText
        Try
            node= _document.CreateElement(name)

            Select Case nodeType
                Case XmlSectionValueNodeType.CDATA
                    cData = _document.CreateCDataSection(value)
                    node.AppendChild(cData)
                Case XmlSectionValueNodeType.Text
                    textNode = _document.CreateTextNode(value)
                    node.AppendChild(textNode)
            End Select

            myRoot.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e.Message)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Stores lowercase true or false as the element's text, for example
    ''' &lt;flag&gt;true&lt;/flag&gt;.
    ''' </summary>
    Public Function AddChildNode(name As String, value As Boolean) As XmlNode
        If myRoot.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node As XmlElement
        Dim textNode As XmlText
        Try
            node= _document.CreateElement(name)
            If value Then
                textNode = _document.CreateTextNode(_BOOLEAN_TRUE)
            Else
                textNode = _document.CreateTextNode(_BOOLEAN_FALSE)
            End If
            node.AppendChild(textNode)

            myRoot.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation, e.Message)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Text is formatted with the invariant culture, so 1500 is stored as "1500" with no
    ''' separators.
    ''' </summary>
    Public Function AddChildNode(name As String, value As Integer) As XmlNode
        If myRoot.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node As XmlElement
        Dim textNode As XmlText
        Try
            node= _document.CreateElement(name)
            textNode = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
            node.AppendChild(textNode)
            myRoot.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e.Message)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Same as the Integer overload with a 64-bit value.
    ''' </summary>
    Public Function AddChildNode(name As String, value As Long) As XmlNode
        If myRoot.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node As XmlElement
        Dim textNode As XmlText
        Try
            node= _document.CreateElement(name)
            textNode = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
            node.AppendChild(textNode)
            myRoot.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e.Message)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' The value is stored with a period as decimal separator, as in CreateNode; GetDouble reads it
    ''' back.
    ''' </summary>
    Public Function AddChildNode(name As String, value As Double) As XmlNode
        If myRoot.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node As XmlElement
        Dim textNode As XmlText
        Try
            node= _document.CreateElement(name)
            textNode = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
            node.AppendChild(textNode)
            myRoot.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument,e.Message)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e.Message)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' The date is stored as text produced by Date2StorageString, which GetDate parses back with
    ''' the same culture.
    ''' </summary>
    Public Function AddChildNode(name As String, value As DateTime) As XmlNode
        If myRoot.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node As XmlElement
        Dim textNode As XmlText
        Try
            node= _document.CreateElement(name)
            textNode = _document.CreateTextNode(Date2StorageString(value))
            node.AppendChild(textNode)
            myRoot.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument,e.Message)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e.Message)
        End Try

        Return node
    End Function

    Public Function AddChildSection(childSection As XmlSection) As XmlSection
        If Root.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        ' A section from another document is imported into _document before it is appended. The
        ' returned section is that copy, so later edits go through the return value, not the
        ' argument.
        If Not childSection.Root.OwnerDocument Is _document Then
            childSection = New XmlSection(_document.ImportNode(childSection.Root, True))
        End If

        ' AppendChild moves a node that already has a parent. A child section from this same
        ' document is therefore taken out of its old position rather than duplicated.
        Try
            myRoot.AppendChild(childSection.Root)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument,e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
        End Try

        Return childSection
    End Function

  ''' <summary>
  ''' Empty xpath means the root. A missing node raises NodeNotFound carrying the xpath; a match
  ''' that is not an element is ignored by the node form.
  ''' </summary>
  Public Sub AddAttributes(xpath As String, attributes As Hashtable)
    Dim node As XmlNode

    If (xpath.Length() = 0) Then
      node = myRoot
    Else
      node = myRoot.SelectSingleNode(xpath)
    End If

    If Not (node Is Nothing) Then
      AddAttributes(node, attributes)
    Else
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
    End If
  End Sub

  Public Function AddAttribute(xpath As String, name As String, value As String) _
  As XmlAttribute
    Dim node As XmlNode

    If (xpath.Length =0) Then
      node = myRoot
    Else
      node = myRoot.SelectSingleNode(xpath)
    End If

    If Not (node is Nothing) Then
      Return AddAttribute(node, name, value)
    Else
       Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
    End If
  End Function

  ''' <summary>
  ''' Resolves like the String overload and stores lowercase true or false.
  ''' </summary>
  Public Function AddAttribute(xpath As String, name As String, value As Boolean) _
  As XmlAttribute
    Dim node As XmlNode

    If (xpath.Length =0) Then
      node = myRoot
    Else
      node = myRoot.SelectSingleNode(xpath)
    End If

    If (Not (node is Nothing)) Then
      Return AddAttribute(node, name, value)
    Else
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
    End If
  End Function

  ''' <summary>
  ''' Resolves like the String overload and stores invariant-formatted digits.
  ''' </summary>
  Public Function AddAttribute(xpath As String, name As String, value As Integer) _
  As XmlAttribute
    Dim node As XmlNode

    If (xpath.Length = 0) Then
      node = myRoot
    Else
      node = myRoot.SelectSingleNode(xpath)
    End If

    If (Not (node is Nothing)) Then
      Return AddAttribute(node, name, value)
    Else
      Throw new XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
    End If
  End Function

  ''' <summary>
  ''' Resolves like the String overload; the Long is formatted with the invariant culture.
  ''' </summary>
  Public Function AddAttribute(xpath As String, name As String, value As Long) _
  As XmlAttribute
    Dim node As XmlNode

    If (xpath.Length = 0) Then
      node = myRoot
    Else
      node = myRoot.SelectSingleNode(xpath)
    End If

    If (Not (node is Nothing)) Then
      Return AddAttribute(node, name, value)
    Else
      Throw new XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
    End If
  End Function

  ''' <summary>
  ''' Resolves like the String overload; the Double is written with a period as decimal separator.
  ''' </summary>
  Public Function AddAttribute(xpath As String, name As String, value As Double) _
   As XmlAttribute
    Dim node As XmlNode

    If (xpath.Length =0) Then
      node = myRoot
    Else
      node = myRoot.SelectSingleNode(xpath)
    End If

    If (Not (node is Nothing)) Then
      Return AddAttribute(node, name, value)
    Else
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
    End If
  End Function

  ''' <summary>
  ''' A match that is not an element is skipped without an error or change; only a missing node
  ''' raises NodeNotFound.
  ''' </summary>
  Public Sub AddChildren(parentXPath As String, children As Hashtable)
    Dim parentNode As XmlNode

    If (parentXPath.Length() = 0) Then
      parentNode = myRoot
    Else
      parentNode = myRoot.SelectSingleNode(parentXPath)
    End If

    If (Not (parentNode Is Nothing)) Then
      Select Case parentNode.NodeType
        Case XmlNodeType.Element
          AddChildren(CType(parentNode, XmlElement), children)
        Case Else
          ' Not handled.
      End Select
    Else
      Throw new XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
    End If
  End Sub

  ''' <summary>
  ''' An element parent gets the new child and the call returns it. A match of any other type falls
  ''' through to Return Nothing with nothing changed, and no match raises NodeNotFound.
  ''' </summary>
  Public Function AddChildNode(parentXPath As String, name As String) As XmlNode
    Dim parentNode As XmlNode ' Parent to add child node to.

    If (parentXPath.Length() = 0) Then
      parentNode = myRoot
    Else
      parentNode = myRoot.SelectSingleNode(parentXPath)
    End If

    If (Not (parentNode Is Nothing)) Then
      Select Case parentNode.NodeType
        Case XmlNodeType.Element
          Return AddChildNode(CType(parentNode, XmlElement), name)
        Case Else
      End Select
    Else
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
    End If

    Return Nothing
  End Function

    ''' <summary>
    ''' The same parent resolution as AddChildNode(parentXPath, name), with the value stored as a
    ''' text or CDATA child.
    ''' </summary>
    Public Function AddChildNode(parentXPath As String, name As String, value As String, nodeType As XmlSectionValueNodeType) As XmlNode
        Dim parentNode As XmlNode ' Parent to add child node to.

        If (parentXPath.Length() = 0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If (Not (parentNode Is Nothing)) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return AddChildNode(CType(parentNode, XmlElement), name, value, nodeType)
                Case Else
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Parent resolution as above; the value becomes lowercase true or false.
    ''' </summary>
    Public Function AddChildNode(parentXPath As String, name As String, value As Boolean) As XmlNode
        Dim parentNode As XmlNode ' Parent to add child node to.

        If (parentXPath.Length() = 0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If (Not (parentNode Is Nothing)) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return AddChildNode(CType(parentNode, XmlElement), name, value)
                Case Else
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Parent resolution as above; the Integer is written with the invariant culture.
    ''' </summary>
    Public Function AddChildNode(parentXPath As String, name As String, value As Integer) As XmlNode
        Dim parentNode As XmlNode ' Parent to add child node to.

        If (parentXPath.Length() = 0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If (Not (parentNode Is Nothing)) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return AddChildNode(CType(parentNode, XmlElement), name, value)
                Case Else
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Parent resolution as above, passing the Long to the element overload.
    ''' </summary>
    Public Function AddChildNode(parentXPath As String, name As String, value As Long) As XmlNode
        Dim parentNode As XmlNode ' Parent to add child node to.

        If (parentXPath.Length() = 0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If (Not (parentNode Is Nothing)) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return AddChildNode(CType(parentNode, XmlElement), name,value)
                Case Else

            End Select
        Else
            Throw new XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Parent resolution as above; the Double is written with a period.
    ''' </summary>
    Public Function AddChildNode(parentXPath As String, name As String, value As Double) As XmlNode
        Dim parentNode As XmlNode ' Parent to add child node to.

        If (parentXPath.Length() =0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If (Not (parentNode Is Nothing)) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return AddChildNode(CType(parentNode, xmlElement), name, value)
                Case Else
            End Select
        Else
            Throw new XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Parent resolution as above; the date is written through Date2StorageString.
    ''' </summary>
    Public Function AddChildNode(parentXPath As String, name As String, value As DateTime) As XmlNode
        Dim parentNode as XmlNode

        If (parentXPath.Length() = 0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If( Not (parentNode is nothing)) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return AddChildNode(CType(parentNode, XmlElement), name, value)
                Case Else
            End Select
        Else
            Throw new XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' GetSection wraps the matched node in a new section that shares this document, and the
    ''' parent-section form then appends into it. A match that is not an element raises
    ''' InvalidCastException from the section constructor, not NodeNotFound.
    ''' </summary>
    Public Sub AddChildSection(parentSectionXPath As String, childSection As XmlSection)
        Dim parentSection As XmlSection = GetSection(parentSectionXPath)
        If Not (parentSection is Nothing) Then
            AddChildSection(parentSection, childSection)
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentSectionXPath)
        End If
    End Sub

    ''' <summary>
    ''' Each entry's key becomes the attribute name. Single and Double values go through Str, which
    ''' always uses a period and adds a leading space for non-negative numbers, so Trim is needed:
    ''' 2.5 becomes " 2.5" and then "2.5". Booleans become lowercase text, and other values use
    ''' ToString under the current culture. Hashtable order is unspecified, so attribute order
    ''' follows it. A Nothing value raises NullReferenceException after earlier entries have already
    ''' been applied. Nodes that are not elements are left unchanged.
    ''' </summary>
    Public Sub AddAttributes(node as XmlNode, attributes as Hashtable)
        Dim attribute As XmlAttribute
        Dim item As DictionaryEntry
        Dim itemName, itemValue As String

        Select Case node.NodeType
            Case XmlNodeType.Element
                Dim attributeEnum As IDictionaryEnumerator = attributes.GetEnumerator
                While attributeEnum.MoveNext
                    item = CType(attributeEnum.Current, DictionaryEntry)

                    itemName = item.Key.ToString

                    If TypeOf item.Value Is Single OrElse TypeOf item.Value Is Double Then
                        itemValue = Str(item.Value).Trim
                    ElseIf TypeOf item.Value Is Boolean Then
                        If item.Value Then
                            itemValue = _BOOLEAN_TRUE
                        Else
                            itemValue = _BOOLEAN_FALSE
                        End If
                    Else
                        itemValue = item.Value.ToString
                    End If

                    attribute = _document.CreateAttribute(itemName)
                    attribute.Value = itemValue
                    node.Attributes.Append(attribute)
                    myDirty = True
                End While
            Case Else 
        End Select
    End Sub

    ''' <summary>
    ''' XmlAttributeCollection.Append removes an existing attribute of the same name before adding,
    ''' so this acts as add-or-replace. It returns the new attribute, or Nothing with no change when
    ''' node is not an element.
    ''' </summary>
    Public Function AddAttribute(node As XmlNode, name As String, value As String) As XmlAttribute
        Dim attribute As XmlAttribute

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = _document.CreateAttribute(name)
                attribute.Value = value
                node.Attributes.Append(attribute)
                myDirty = True
                Return attribute
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Add-or-replace as in the String overload, storing lowercase true or false.
    ''' </summary>
    Public Function AddAttribute(node As XmlNode, name As String, value As Boolean) As XmlAttribute
        Dim attribute As XmlAttribute

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = _document.CreateAttribute(name)
                If value Then
                    attribute.Value = _BOOLEAN_TRUE
                Else
                    attribute.Value = _BOOLEAN_FALSE
                End If
                node.Attributes.Append(attribute)
                myDirty = True
                Return attribute
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Add-or-replace with invariant-formatted digits.
    ''' </summary>
    Public Function AddAttribute(node As XmlNode, name As String, value As Integer) As XmlAttribute
        Dim attribute As XmlAttribute

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = _document.CreateAttribute(name)
                attribute.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                node.Attributes.Append(attribute)
                myDirty = True
                Return attribute
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Add-or-replace with the invariant 64-bit text.
    ''' </summary>
    Public Function AddAttribute(node As XmlNode, name As String, value As Long) As XmlAttribute
        Dim attribute As XmlAttribute

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = _document.CreateAttribute(name)
                attribute.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                node.Attributes.Append(attribute)
                myDirty= True
                Return attribute
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Add-or-replace with period-separated decimal text.
    ''' </summary>
    Public Function AddAttribute(node As XmlNode, name As String, value As Double) As XmlAttribute
        Dim attribute As XmlAttribute

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = _document.CreateAttribute(name)
                attribute.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                node.Attributes.Append(attribute)
                myDirty = True
                Return attribute
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Each hashtable entry becomes an element named by its key with one text child, formatted as
    ''' in AddAttributes, for example Boolean True becomes &lt;key&gt;true&lt;/key&gt;. Every
    ''' appended child is recorded in addedChildren so the rollback can remove exactly those.
    ''' Because Hashtable order is unspecified, the order of the new children is too.
    ''' </summary>
    Public Sub AddChildren(parentNode As XmlElement, children As Hashtable)
        Dim exception As XmlManagementException = Nothing ' The exception to throw if problem.
        Dim addedChildren As New ArrayList
            Dim child As XmlElement

        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Try
            ' Iterate thru hash table holding children.
            Dim childEnumerator As IDictionaryEnumerator = children.GetEnumerator()

            Dim item As DictionaryEntry
            Dim name, value As String

            While childEnumerator.MoveNext()
                item = CType(childEnumerator.Current, DictionaryEntry)

                name = item.Key.ToString()

                If TypeOf item.Value Is Single OrElse TypeOf item.Value Is Double Then
                    value = Str(item.Value).Trim
                ElseIf TypeOf item.Value Is Boolean Then
                    If item.Value Then
                        value = _BOOLEAN_TRUE
                    Else
                        value = _BOOLEAN_FALSE
                    End If
                Else
                    value = item.Value.ToString
                End If

                child = _document.CreateElement(name)
                Dim valueNode As XmlText = _document.CreateTextNode(value)
                child.AppendChild(valueNode)

                parentNode.AppendChild(child)
                addedChildren.Add(child)
                myDirty = True
            End While
        Catch e As ArgumentException
            exception = New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
        Finally
            ' Only a captured ArgumentException leads to the rollback. Children appended before
            ' any other exception stay in the tree. myDirty is not reset by a rollback.
            If Not exception Is Nothing Then
                ' An exception was caught. Remove the children that was appended
                ' to the parent node because we don't do partial add.
                myLog.Debug("removing children")
                Dim addedChild As XmlElement
                For Each addedChild In addedChildren
                    parentNode.RemoveChild(addedChild)
                Next addedChild
                Throw exception
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The parent may be any element of _document, not just the root. The read-only check comes
    ''' before creation, so nothing is built for a read-only parent.
    ''' </summary>
    Public Function AddChildNode(parentNode As XmlElement, name As String) As XmlNode
        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node As XmlElement
        Try
            node = _document.CreateElement(name)
            parentNode.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
        Catch e As InvalidOperationException
            Throw new XmlManagementException(XmlManagementExceptionType.InvalidOperation,e.Message)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Unlike the root form, translated exceptions carry the original exception itself instead of
    ''' only its message.
    ''' </summary>
    Public Function AddChildNode(parentNode as XmlElement, name As String, value As String, nodeType As XmlSectionValueNodeType) As XmlNode
        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node as XmlElement
        Try
            node= _document.CreateElement(name)
            Select Case nodeType
                Case XmlSectionValueNodeType.CDATA
                    Dim cData As XmlCDataSection = _document.CreateCDataSection(value)
                    node.AppendChild(cData)
                Case XmlSectionValueNodeType.Text
                    Dim textNode As XmlText = _document.CreateTextNode(value)
                    node.AppendChild(textNode)
            End Select

            parentNode.AppendChild(node)
            myDirty = true
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation, e)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Lowercase true or false becomes the new child's text under the given parent.
    ''' </summary>
    Public Function AddChildNode(parentNode As XmlElement, name As String, value As Boolean) As XmlNode
        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node As XmlElement
        Try
            node = _document.CreateElement(name)
            Dim textNode As XmlText
            If value Then
                textNode = _document.CreateTextNode(_BOOLEAN_TRUE)
            Else
                textNode = _document.CreateTextNode(_BOOLEAN_FALSE)
            End If
            node.AppendChild(textNode)
            parentNode.AppendChild(node)
            myDirty = true
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Invariant digits become the text of the child appended to parentNode.
    ''' </summary>
    Public Function AddChildNode(parentNode As XmlElement, name As String, value As Integer) As XmlNode
        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node as XmlElement
        Try
            node= _document.CreateElement(name)
            Dim textNode As XmlText = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
            node.AppendChild(textNode)
            parentNode.AppendChild(node)
            myDirty = true
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Invariant 64-bit digits become the text of the child appended to parentNode.
    ''' </summary>
    Public Function AddChildNode(parentNode as XmlElement, name As String, value As Long) As XmlNode
        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node as XmlElement
        Try
            node= _document.CreateElement(name)
            Dim textNode As XmlText = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
            node.AppendChild(textNode)
            parentNode.AppendChild(node)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation, e)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' The period-formatted Double becomes the text of the child appended to parentNode.
    ''' </summary>
    Public Function AddChildNode(parentNode as Xml.XmlElement, name As String, value As Double) As XmlNode
        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node as XmlElement
        Try
            node= _document.CreateElement(name)
            Dim textNode As XmlText = _document.CreateTextNode(value.ToString( NumberFormatInfo.InvariantInfo ))
            node.AppendChild(textNode)
            parentNode.AppendChild(node)
            myDirty = true
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
        End Try

        Return node
    End Function


    ''' <summary>
    ''' The storage string of the date becomes the text of the child appended to parentNode.
    ''' </summary>
    Public Function AddChildNode(parentNode as XmlElement, name As String, value as DateTime) As XmlNode
        If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        Dim node as XmlElement
        Try
            node= _document.CreateElement(name)
            Dim textNode As XmlText = _document.CreateTextNode(Date2StorageString(value))
            node.AppendChild(textNode)
            parentNode.AppendChild(node)
            myDirty = true
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
        End Try

        Return node
    End Function

    ''' <summary>
    ''' Ownership is compared by reference against parentSection.Document. On a mismatch the child's
    ''' markup is rebuilt through the two-argument constructor with that document before appending.
    ''' The dirty flag set is this instance's, not parentSection's.
    ''' </summary>
    Public Sub AddChildSection(parentSection As XmlSection, _
     childSection As XmlSection)
    If parentSection.Root.IsReadOnly  Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)

        If Not Object.ReferenceEquals(childSection.Root.OwnerDocument, _
            parentSection.Document) Then
            childSection = New XmlSection(childSection.ToXml(), _
             parentSection.Document)
        End If

        Try
            parentSection.Root.AppendChild(childSection.Root)
            myDirty = True
        Catch e As ArgumentException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument,e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the root's own value: the first text or CDATA child, or "" when the root has none.
    ''' </summary>
    Public Function GetString() As String
        Return GetNodeValue("")
    End Function

    ''' <summary>
    ''' Case-insensitive: "True" and "true" give True, while "1", "yes", an empty value and a
    ''' missing node all give False.
    ''' </summary>
    Public Function GetBoolean() As Boolean
        Dim nodeValue As String = GetNodeValue("")
        If Not nodeValue Is Nothing Then
            If nodeValue.ToLower.Equals(_BOOLEAN_TRUE) Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' CInt on a string uses the current culture and rounds a fraction to the nearest even number,
    ''' so "2.5" gives 2 and "3.5" gives 4. An empty value or non-numeric text raises
    ''' InvalidCastException.
    ''' </summary>
    Public Function GetInteger() As Integer
        Dim nodeValue As String = GetNodeValue("")
        If Not nodeValue is Nothing Then
            Return CInt(nodeValue)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Converts through CLng like GetInteger. A missing value gives 0L, which can't be told apart
    ''' from a stored 0 without ContainsSetting.
    ''' </summary>
    Public Function GetLong() As Long
        Dim nodeValue As String = GetNodeValue("")
        If Not nodeValue Is Nothing Then
            Return CLng(nodeValue)
        Else
            Return 0L
        End If
    End Function

    ''' <summary>
    ''' Parses with the invariant culture and NumberStyles.Float: "1.5" gives 1.5 and "-2e3" gives
    ''' -2000, while "1,5" and "" raise FormatException.
    ''' </summary>
    Public Function GetDouble() As Double
        Dim nodeValue As String = GetNodeValue("")
        If Not nodeValue Is Nothing Then
            Return Double.Parse(nodeValue, _
                NumberStyles.Float, _
                NumberFormatInfo.InvariantInfo)
        Else
            Return 0D
        End If
    End Function

    ''' <summary>
    ''' Returns the root's attribute object, or Nothing when the root has no attribute of that name.
    ''' </summary>
    Public Function GetAttribute(name As String) As XmlAttribute
        Return GetAttribute(myRoot, name)
    End Function

    ''' <summary>
    ''' Returns a snapshot of name and value pairs; changing the hashtable does not change the
    ''' document.
    ''' </summary>
    Public Function GetAttributes() As Hashtable
        Return GetAttributes(myRoot)
    End Function

    ''' <summary>
    ''' The returned list is live and includes text and comment nodes, so it reflects later edits to
    ''' the root.
    ''' </summary>
    Public Function GetChildNodes() As XmlNodelist
        Return myRoot.ChildNodes
    End Function

    ''' <summary>
    ''' Root form of GetChildren(parentNode), keyed by child name.
    ''' </summary>
    Public Function GetChildren() As Hashtable
        Return GetChildren(myRoot)
    End Function

    ''' <summary>
    ''' Root form of GetChildValueList(parentNode), in document order.
    ''' </summary>
    Public Function GetChildValueList() As ArrayList
        Return GetChildValueList(myRoot)
    End Function

    ''' <summary>
    ''' Same as GetSetting: Nothing when no node matches, "" for an existing node with no text.
    ''' </summary>
    Public Function GetString(xpath As String) As String
        Return GetNodeValue(xpath)
    End Function

    ''' <summary>
    ''' Same rules as GetBoolean() applied to the node found by xpath; a missing node gives False.
    ''' </summary>
    Public Function GetBoolean(xpath As String) As Boolean
        Dim nodeValue As String = GetNodeValue(xpath)
        If (Not (nodeValue Is Nothing)) Then
            If (nodeValue.ToLower().Equals(_BOOLEAN_TRUE)) Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same conversion as GetInteger(); a missing node gives 0.
    ''' </summary>
    Public Function GetInteger(xpath As String) As Integer
        Dim nodeValue As String = GetNodeValue(xpath)

        If (Not (nodeValue Is Nothing)) Then
            Return CInt(nodeValue)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same conversion as GetLong(); a missing node gives 0L.
    ''' </summary>
    Public Function GetLong(xpath As String) As Long
        Dim nodeValue As String = GetNodeValue(xpath)
        If (Not (nodeValue Is Nothing)) Then
            Return CLng(nodeValue)
        Else
            Return 0L
        End If
    End Function

    ''' <summary>
    ''' Same invariant parse as GetDouble(); a missing node gives 0.
    ''' </summary>
    Public Function GetDouble(xpath As String) As Double
        Dim nodeValue As String = GetNodeValue(xpath)

        If (Not (nodeValue Is Nothing)) Then
            Return Double.Parse(nodeValue, _
                NumberStyles.Float, _
                NumberFormatInfo.InvariantInfo)
        Else
            Return 0D
    End If
    End Function

    ''' <summary>
    ''' A missing node gives DateTime.MinValue. Text that the fixed culture can't parse raises
    ''' InvalidArgumentException with InvalidFormat from StorageString2Date.
    ''' </summary>
    Public Function GetDate(xpath as String) as DateTime
        Dim nodeValue As String = GetNodeValue(xpath)

        If Not nodeValue Is Nothing Then
            Return StorageString2Date(nodeValue)
        Else
            Return DateTime.MinValue
        End If

    End Function

    ''' <summary>
    ''' A missing node raises NodeNotFound; a missing attribute on a node that exists returns
    ''' Nothing.
    ''' </summary>
    Public Function GetAttribute(xpath as String, name As String) _
    As XmlAttribute
        Dim node As XmlNode

        If (xpath.Length = 0) Then
          node = myRoot
        Else
          node = myRoot.SelectSingleNode(xpath)
        End If

        If (Not (node Is Nothing)) Then
          Return GetAttribute(node, name)
        Else
          Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
        End If
    End Function

    ''' <summary>
    ''' A missing node raises NodeNotFound; the result is a snapshot like GetAttributes().
    ''' </summary>
    Public Function GetAttributes(xpath As String) As Hashtable
        Dim node As XmlNode

        If (xpath.Length =0) Then
          node = myRoot
        Else
          node = myRoot.SelectSingleNode(xpath)
        End If

        If Not (node Is Nothing) Then
          Return GetAttributes(node)
        Else
          Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
        End If
    End Function

    ''' <summary>
    ''' The new section wraps the matched node without copying, so edits through it change this
    ''' tree, but they set only the new section's dirty flag. No match returns Nothing; a match that
    ''' is not an element raises InvalidCastException in the constructor.
    ''' </summary>
    Public Function GetSection(xpath As String) As XmlSection
        Dim node As XmlNode = GetNode(xpath)

        If Not (node Is Nothing) Then
          Return New XmlSection(node)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns any node type the XPath selects, including attributes and text, or Nothing when
    ''' nothing matches.
    ''' </summary>
    Public Function GetNode(xpath As String) As XmlNode
      If (xpath.Length() = 0) Then
        Return myRoot
      End If

      Return myRoot.SelectSingleNode(xpath)
    End Function

    ''' <summary>
    ''' The xpath is evaluated relative to parent, not relative to the root.
    ''' </summary>
    Public Function GetChildNode(parent As XmlElement, xpath As String) As xmlNode
      Return parent.SelectSingleNode(xpath)
    End Function

    ''' <summary>
    ''' Unlike most XPath forms here, a missing node or a match that is not an element returns
    ''' Nothing instead of raising NodeNotFound.
    ''' </summary>
    Public Function GetElement(xpath As String) As XmlElement
        If xpath.Length() = 0 Then
            Return myRoot
        End If

        Dim node as XmlNode = myRoot.SelectSingleNode(xpath)

        If node Is Nothing Then
            Return Nothing
        End If

        Select Case node.NodeType
            Case XmlNodeType.Element
                Return CType(node, XmlElement)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' An element returns its live child list and any other match returns Nothing; only a missing
    ''' node raises NodeNotFound.
    ''' </summary>
    Public Function GetChildNodes(parentXPath As String) As XmlNodeList
        Dim parentNode As XmlNode

        If parentXPath.Length  = 0 Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If parentNode IsNot Nothing Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return parentNode.ChildNodes
                Case Else
                    Return Nothing
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,parentXPath)
        End If
    End Function

    ''' <summary>
    ''' An element parent is read by the node overload. Any other match returns Nothing, and a
    ''' missing node raises NodeNotFound.
    ''' </summary>
    Public Function GetChildren(parentXPath As String) As Hashtable
        Dim parentNode As XmlNode

        If (parentXPath.Length() = 0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If Not (parentNode Is Nothing) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return GetChildren(CType(parentNode, XmlElement))
                Case Else
                    ' Not handled.
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Resolution as in GetChildren(parentXPath), returning a list in place of a table.
    ''' </summary>
    Public Function GetChildValueList(parentXPath As String) As ArrayList
        Dim parentNode As XmlNode

        If (parentXPath.Length() = 0) Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If Not (parentNode Is Nothing) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    Return GetChildValueList(CType(parentNode, XmlElement))
                Case Else
                    ' Not handled.
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Looks the attribute up by its qualified name; nodes that are not elements and absent
    ''' attributes both return Nothing.
    ''' </summary>
    Public Function GetAttribute(node As XmlNode, name As String) As XmlAttribute
        Select Case node.NodeType
            Case XmlNodeType.Element
                Return node.Attributes(name)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Builds the table from the node's attribute collection. For a node whose Attributes is
    ''' Nothing, such as a text node, For Each raises NullReferenceException.
    ''' </summary>
    Public Function GetAttributes(node As XmlNode) As Hashtable
        Dim myAttributes As XmlAttributeCollection = node.Attributes
    Dim theAttributes As New Hashtable
        Dim attribute As XmlAttribute

        For Each attribute in myAttributes
            theAttributes.Add(attribute.Name, attribute.Value)
        Next

    Return theAttributes
    End Function

    ''' <summary>
    ''' Returns every match in document order, evaluated against the root.
    ''' </summary>
    Public Function GetNodes(xpath As String) As XmlNodeList
        Return myRoot.SelectNodes(xpath)
    End Function

    ''' <summary>
    ''' Keys are child names and values come from GetNodeValue(node), so the first child of each
    ''' name wins. For &lt;r&gt;&lt;a&gt;1&lt;/a&gt;&lt;a&gt;2&lt;/a&gt;&lt;/r&gt; the result is {a:
    ''' "1"}, and the second a is reported as DuplicateSettingFound through the exception manager.
    ''' In mixed content, text children are keyed "#text".
    ''' </summary>
    Public Function GetChildren(parentNode As XmlElement) As Hashtable
        Dim children As New Hashtable
        Dim childNodes As XmlNodeList = parentNode.ChildNodes

        For Each node As XmlNode In childNodes
            If node.NodeType <> XmlNodeType.Comment Then
                If Not children.ContainsKey(node.Name) Then
                    children.Add(node.Name, GetNodeValue(node))
                Else
                    ExceptionManagement.ExceptionManager.Instance.LogException(New XmlManagementException(XmlManagementExceptionType.DuplicateSettingFound, node.Name))
                End If
            End If
        Next node

    Return children
    End Function

    ''' <summary>
    ''' Adds one entry per non-comment child in document order, including Nothing for children
    ''' without text. Comment children add no entry and are reported through the exception manager.
    ''' </summary>
    Public Function GetChildValueList(parentNode As XmlElement) As ArrayList
        Dim children As New ArrayList
        Dim childNodes As XmlNodeList = parentNode.ChildNodes

        For Each node As XmlNode In childNodes
            If Not node.NodeType = XmlNodeType.Comment Then
                children.Add(GetNodeValue(node))
            Else
                ExceptionManagement.ExceptionManager.Instance.LogException(New XmlManagementException(XmlManagementExceptionType.DuplicateSettingFound, node.Name))
            End If
        Next node

    Return children
    End Function

    ''' <summary>
    ''' The root-level UpdateAttribute overloads need the attribute to exist already; otherwise
    ''' AttributeNotFound is raised.
    ''' </summary>
    Public Sub UpdateAttribute(name As String, value As String)
        UpdateAttribute(myRoot, name, value)
    End Sub

    Public Sub UpdateAttribute(name As String, value As Boolean)
        UpdateAttribute(myRoot, name, value)
    End Sub

    Public Sub UpdateAttribute(name As String, value As Integer)
        UpdateAttribute(myRoot, name, value)
    End Sub

    Public Sub UpdateAttribute(name As String, value As Long)
        UpdateAttribute(myRoot, name, value)
    End Sub

    Public Sub UpdateAttribute(name As String, value As Double)
        UpdateAttribute(myRoot, name, value)
    End Sub

    ''' <summary>
    ''' Root form; newChild must belong to the root's document and oldChild must be a direct child
    ''' of the root.
    ''' </summary>
    Public Sub ReplaceChildNode(newChild As XmlElement, oldChild As XmlElement)
        ReplaceChildNode(myRoot, newChild, oldChild)
    End Sub

    ''' <summary>
    ''' Root form: replaces the first child named like updatedChild, or appends updatedChild when
    ''' there is none.
    ''' </summary>
    Public Sub UpdateChildNode(updatedChild As XmlElement)
        UpdateChildNode(myRoot, updatedChild)
    End Sub

    ''' <summary>
    ''' Root form; a newSection from another document is rebuilt once before the replace is retried.
    ''' </summary>
    Public Sub ReplaceChildSection(newSection As XmlSection, _
     oldSection As XmlSection)
      ReplaceChildSection(myRoot, newSection, oldSection)
    End Sub

    ''' <summary>
    ''' Root form of the section upsert with the same one-time retry.
    ''' </summary>
    Public Sub UpdateChildSection(updatedSection As XmlSection)
      UpdateChildSection(myRoot, updatedSection)
    End Sub

    ''' <summary>
    ''' Updates only an existing node; when xpath matches nothing it raises NodeNotFound rather than
    ''' creating the node.
    ''' </summary>
    Public Sub UpdateNodeValue(xpath As String, value As String)
      Dim node As XmlNode

      If (xpath.Length() = 0) Then
        node = myRoot
      Else
        node = myRoot.SelectSingleNode(xpath)
      End If

      If Not (node Is Nothing) Then
        UpdateNodeValue(node, value)
      Else
        Throw New XmlManagementException( XmlManagementExceptionType.NodeNotFound,  xpath)
      End If
    End Sub

    ''' <summary>
    ''' Same resolution, storing lowercase true or false.
    ''' </summary>
    Public Sub UpdateNodeValue(xpath As String, value As Boolean)
      Dim node As XmlNode

      If (xpath.Length() = 0) Then
        node = myRoot
      Else
        node = myRoot.SelectSingleNode(xpath)
      End If

      If Not (node Is Nothing) Then
        UpdateNodeValue(node, value)
      Else
        Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
      End If
    End Sub

    ''' <summary>
    ''' Same resolution, storing invariant digits.
    ''' </summary>
    Public Sub UpdateNodeValue(xpath As String, value As Integer)
      Dim node As XmlNode

      If (xpath.Length() = 0) Then
        node = myRoot
      Else
        node = myRoot.SelectSingleNode(xpath)
      End If

      If Not (node Is Nothing) Then
        UpdateNodeValue(node, value)
      Else
        Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
      End If
    End Sub

    ''' <summary>
    ''' Same resolution, storing invariant 64-bit digits.
    ''' </summary>
    Public Sub UpdateNodeValue(xpath As String, value As Long)
      Dim node As XmlNode

      If (xpath.Length() = 0) Then
        node = myRoot
      Else
        node = myRoot.SelectSingleNode(xpath)
      End If

      If Not (node Is Nothing) Then
        UpdateNodeValue(node, value)
      Else
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
      End If
    End Sub

    ''' <summary>
    ''' Same resolution, storing period-formatted text.
    ''' </summary>
    Public Sub UpdateNodeValue(xpath As String, value As Double)
      Dim node As XmlNode

      If (xpath.Length() = 0) Then
        node = myRoot
      Else
        node = myRoot.SelectSingleNode(xpath)
      End If

      If (Not (node Is Nothing)) Then
        UpdateNodeValue(node, value)
      Else
        Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
      End If
    End Sub

    Public Sub UpdateSection(xpath As String, updatedSection As XmlSection)
      Try
        ' On success the node of updatedSection is placed in this tree, so updatedSection then
        ' wraps a node of this document. On the retry path an imported copy is inserted instead
        ' and updatedSection stays untouched.
        UpdateNode(xpath, updatedSection.Root)
      Catch e As XmlManagementException
        ' Only a document mismatch is retried, with updatedSection imported into _document. Other
        ' XmlManagementException types are rethrown.
        If e.Type = XmlManagementExceptionType.InvalidOwnerDocument Then
          ' Try again with a new XmlSection created.
          Dim myNewSection As New XmlSection(_document.ImportNode(updatedSection.Root, True))
          Try
            UpdateNode(xpath, myNewSection.Root)
          Catch newException As XmlManagementException
            Throw newException
          End Try
        Else
          ' Some other exception.
          Throw e
        End If
      Catch ex As Exception
        ' Exceptions that are not XmlManagementException are logged here and rethrown to the
        ' caller.
        myLog.Error(ex.ToString)
        Throw
      End Try
    End Sub

    ''' <summary>
    ''' Replaces the matched element with updatedNode. With an empty xpath the root itself is
    ''' replaced: its parent is the XmlDocument, and myRoot is switched to the new element
    ''' afterwards. A match that is not an element is only logged, with no exception and no change.
    ''' </summary>
    Public Sub UpdateNode(xpath As String, updatedNode As XmlNode)
        Dim parentNode As XmlNode ' The parent node.
        Dim oldChildNode As XmlNode

        If (xpath.Length() = 0) Then
           oldChildNode = myRoot
        Else
            oldChildNode = myRoot.SelectSingleNode(xpath)
        End If

        If (Not (oldChildNode Is Nothing)) Then

            Select Case oldChildNode.NodeType
                Case XmlNodeType.Element
                    parentNode = oldChildNode.ParentNode
                    If oldChildNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)
                    ' ReplaceChild needs both nodes in the same document. A mismatch is reported
                    ' as InvalidOwnerDocument so that UpdateSection can retry with an imported
                    ' copy.
                    If Not updatedNode.OwnerDocument Is oldChildNode.OwnerDocument Then
                        Throw New XmlManagementException(XmlManagementExceptionType.InvalidOwnerDocument)
                    End If

                    Try
                        parentNode.ReplaceChild(updatedNode, oldChildNode)
                        ' Without this step myRoot would keep pointing at the detached old
                        ' element, and later XPath queries and ToXml would act on a node no longer
                        ' in the document.
                        If oldChildNode Is myRoot AndAlso TypeOf updatedNode Is XmlElement Then myRoot = CType(updatedNode, XmlElement)
                        myDirty = True
                    Catch e As ArgumentException
                        Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e.Message)
                    Catch e As InvalidOperationException
                        Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation, e.Message)
                    End Try
                Case Else
                    myLog.Error("UpdateNode: Node should be of type XmlElement not:" & oldChildNode.NodeType )
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the node, then changes only an existing attribute; AttributeNotFound is raised
    ''' otherwise.
    ''' </summary>
    Public Sub UpdateAttribute(xpath As String, name As String, value As String)
        Dim node As XmlNode

        If (xpath.Length() = 0) Then
            node = myRoot
        Else
            node = myRoot.SelectSingleNode(xpath)
        End If

        If Not (node Is Nothing) Then
            UpdateAttribute(node, name, value)
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
        End If
    End Sub

    ''' <summary>
    ''' Resolution as above; the node form writes the Boolean with Boolean.ToString.
    ''' </summary>
    Public Sub UpdateAttribute(xpath As String, name As String, value As Boolean)
        Dim node As XmlNode

        If (xpath.Length() = 0) Then
            node = myRoot
        Else
            node = myRoot.SelectSingleNode(xpath)
        End If

        If Not(node Is Nothing) Then
            UpdateAttribute(node, name, value)
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
        End If
    End Sub

    ''' <summary>
    ''' Resolution as above; invariant digits are written.
    ''' </summary>
    Public Sub UpdateAttribute(xpath As String, name As String, value As Integer)
        Dim node As XmlNode

        If  xpath.Length() = 0 Then
            node = myRoot
        Else
            node = myRoot.SelectSingleNode(xpath)
        End If

        If (Not (node Is Nothing)) Then
            UpdateAttribute(node, name, value)
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
        End If
    End Sub

    ''' <summary>
    ''' Resolution as above; the 64-bit value is written with invariant digits.
    ''' </summary>
    Public Sub UpdateAttribute(xpath As String, name As String, value As Long)
        Dim node As XmlNode

        If (xpath.Length() = 0) Then
            node = myRoot
        Else
            node = myRoot.SelectSingleNode(xpath)
        End If

        If Not (node Is Nothing) Then
            UpdateAttribute(node, name, value)
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, xpath)
        End If
    End Sub

    ''' <summary>
    ''' Performs the same update as the other overloads but always returns Nothing; the change is
    ''' made on the existing attribute in place.
    ''' </summary>
    Public Function UpdateAttribute(xpath As String, name As String, value As Double) As XmlAttribute
        Dim node As XmlNode

        If (xpath.Length() = 0) Then
            node = myRoot
        Else
            node = myRoot.SelectSingleNode(xpath)
        End If

        If Not (node Is Nothing) Then
            UpdateAttribute(node, name, value)
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound,  xpath)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' An element parent gets the replace; any other match is skipped silently; no match raises
    ''' NodeNotFound.
    ''' </summary>
    Public Sub ReplaceChildNode(parentXPath As String, _
     newChild As XmlElement, oldChild As XmlElement)
        Dim parent As XmlNode ' Parent to replace child node from.

        If (parentXPath.Length() = 0) Then
            parent = myRoot
        Else
            parent = myRoot.SelectSingleNode(parentXPath)
        End If

        If Not (parent Is Nothing) Then
            Select Case parent.NodeType
                Case XmlNodeType.Element
                    ReplaceChildNode(CType(parent, XmlElement), newChild, oldChild)
                Case Else
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If
    End Sub

    ''' <summary>
    ''' Resolution as in ReplaceChildNode(parentXPath, ...), then the name-based upsert.
    ''' </summary>
    Public Sub UpdateChildNode(parentXPath As String, _
    updatedChild As XmlElement)
        Dim parentNode As XmlNode

        If parentXPath.Length =0 Then
            parentNode = myRoot
        Else
            parentNode = myRoot.SelectSingleNode(parentXPath)
        End If

        If Not (parentNode is nothing) Then
            Select Case parentNode.NodeType
                Case XmlNodeType.Element
                    UpdateChildNode(CType(parentNode, xmlElement), _
                    updatedChild)
                Case Else
            End Select
        Else
            Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
        End If
    End Sub

  ''' <summary>
  ''' Resolution as above, then the section replace with its one-time retry.
  ''' </summary>
  Public Sub ReplaceChildSection(parentXPath As String, _
   newSection As XmlSection, _
   oldSection As XmlSection)
    Dim parentNode As XmlNode ' Parent node.

    If (parentXPath.Length() = 0) Then
      parentNode = myRoot
    Else
      parentNode = myRoot.SelectSingleNode(parentXPath)
    End If

    If (Not (parentNode  Is Nothing)) Then
      Select Case parentNode.NodeType
        Case XmlNodeType.Element
          ReplaceChildSection(CType(parentNode, XmlElement), newSection, oldSection)
        Case Else
      End Select
    Else
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
    End If
  End Sub

  ''' <summary>
  ''' Resolution as above, then the section upsert with its one-time retry.
  ''' </summary>
  Public Sub UpdateChildSection(parentXPath As String, _
   updatedSection As XmlSection)
    Dim parentNode As XmlNode ' The parent node.

    If (parentXPath.Length() = 0) Then
      parentNode = myRoot
    Else
      parentNode = myRoot.SelectSingleNode(parentXPath)
    End If

    If Not (parentNode Is Nothing) Then
      Select Case parentNode.NodeType
        Case XmlNodeType.Element
          UpdateChildSection(CType(parentNode, XmlElement), updatedSection)
        Case Else
      End Select
    Else
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
    End If
  End Sub

    ''' <summary>
    ''' An element without children gets a new text child. An element with children has every text
    ''' and CDATA child set to value, so &lt;a&gt;x&lt;!--c--&gt;y&lt;/a&gt; with "v" becomes
    ''' &lt;a&gt;v&lt;!--c--&gt;v&lt;/a&gt;. An element with only element children is left
    ''' unchanged. A Nothing node is ignored, but for any other node the dirty flag is set even if
    ''' no value changed.
    ''' </summary>
    Public Sub UpdateNodeValue(node As XmlNode, value As String)
        Dim childNode As XmlNode ' Used when iterating children.
        Dim newNode As XmlText ' New node to update with.

        If (Not (node Is Nothing)) Then
            Select Case node.NodeType
                Case XmlNodeType.Element
                    If Not node.HasChildNodes Then
                        ' There's no child nodes, so create a new text node and append it.
                        newNode = _document.CreateTextNode(value)
                        node.AppendChild(newNode)
                    Else
                        ' Update existing child.
                        For Each childNode In node.ChildNodes
                            If (childNode.NodeType = XmlNodeType.Text _
                             OrElse childNode.NodeType = XmlNodeType.CDATA) Then
                                childNode.Value = value
                            End If
                        Next childNode
                    End If
                Case XmlNodeType.Attribute, _
                 XmlNodeType.Text, _
                 XmlNodeType.CDATA
                    node.Value = value
            End Select

            myDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Same child rules as the String overload, writing lowercase true or false.
    ''' </summary>
    Public Sub UpdateNodeValue(node As XmlNode, value As Boolean)
        Dim childNode As XmlNode ' Used when iterating children.
        Dim newNode As XmlText ' New node to update with.

        If Not node Is Nothing Then
            Select Case node.NodeType
                Case XmlNodeType.Element
                    If Not node.HasChildNodes Then
                        ' There's no child nodes, so create a new text node and append it.
                        If value Then
                            newNode = _document.CreateTextNode(_BOOLEAN_TRUE)
                        Else
                            newNode = _document.CreateTextNode(_BOOLEAN_FALSE)
                        End If
                        node.AppendChild(newNode)
                    Else
                        ' Update existing child.
                        For Each childNode In node.ChildNodes
                            If childNode.NodeType = XmlNodeType.Text _
                                OrElse childNode.NodeType = XmlNodeType.CDATA Then
                                If value Then
                                    childNode.Value = _BOOLEAN_TRUE
                                Else
                                    childNode.Value = _BOOLEAN_FALSE
                                End If
                            End If
                        Next childNode
                    End If
                Case XmlNodeType.Attribute, _
                    XmlNodeType.Text, _
                    XmlNodeType.CDATA
                    If value Then
                        node.Value = _BOOLEAN_TRUE
                    Else
                        node.Value = _BOOLEAN_FALSE
                    End If
            End Select

            myDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Same child rules, writing invariant digits.
    ''' </summary>
    Public Sub UpdateNodeValue(node As XmlNode, value As Integer)
        Dim childNode As XmlNode ' Used when iterating children.
        Dim newNode As XmlText ' New node to update with.

        If Not node Is Nothing Then
            Select Case node.NodeType
                Case XmlNodeType.Element
                    If Not node.HasChildNodes Then
                        ' There's no child nodes, so create a new text node and append it.
                        newNode = _document.CreateTextNode(value.ToString(NumberFormatInfo.InvariantInfo))
                        node.AppendChild(newNode)
                    Else
                        ' Update existing child.
                        For Each childNode In node.ChildNodes
                            If (childNode.NodeType = XmlNodeType.Text _
                             OrElse childNode.NodeType = XmlNodeType.CDATA) Then
                                childNode.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                            End If
                        Next childNode
                    End If
                Case XmlNodeType.Attribute
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                Case XmlNodeType.Text
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                Case XmlNodeType.CDATA
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
            End Select

            myDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Same child rules, writing invariant 64-bit digits.
    ''' </summary>
    Public Sub UpdateNodeValue(node As XmlNode, value As Long)
        Dim childNode As XmlNode ' Used when iterating children.
        Dim newNode As XmlText ' New node to update with.

        If Not node Is Nothing Then
            Select Case node.NodeType
                Case XmlNodeType.Element
                    If Not node.HasChildNodes Then
                        ' There's no child nodes, so create a new text node and append it.
                        newNode = _document.CreateTextNode(value.ToString(NumberFormatInfo.InvariantInfo))
                        node.AppendChild(newNode)
                    Else
                        ' Update existing child.
                        For Each childNode In node.ChildNodes
                            If (childNode.NodeType = XmlNodeType.Text _
                             OrElse childNode.NodeType = XmlNodeType.CDATA) Then
                                childNode.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                            End If
                        Next childNode
                    End If
                Case XmlNodeType.Attribute
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                Case XmlNodeType.Text
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                Case XmlNodeType.CDATA
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
            End Select

            myDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Same child rules, writing text with a period as decimal separator.
    ''' </summary>
    Public Sub UpdateNodeValue(node As XmlNode, value As Double)
        Dim childNode As XmlNode ' Used when iterating children.
        Dim newNode As XmlText ' New node to update with.

        If Not node Is Nothing Then
            Select Case node.NodeType
                Case XmlNodeType.Element
                    If Not node.HasChildNodes Then
                        ' There's no child nodes, so create a new text node and append it.
                        newNode = _document.CreateTextNode(value.ToString(NumberFormatInfo.InvariantInfo))
                        node.AppendChild(newNode)
                    Else
                    ' Update existing child.
                        For Each childNode In node.ChildNodes

                        If (childNode.NodeType = XmlNodeType.Text _
                           OrElse childNode.NodeType = XmlNodeType.CDATA) Then
                            childNode.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                        End If
                        Next childNode
                    End If
                Case XmlNodeType.Attribute
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                Case XmlNodeType.Text
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                Case XmlNodeType.CDATA
                    node.Value = value.ToString(NumberFormatInfo.InvariantInfo)
            End Select

            myDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Changes only an attribute that already exists, raising AttributeNotFound otherwise. Nodes
    ''' that are not elements are ignored without error.
    ''' </summary>
    Public Sub UpdateAttribute(node As XmlNode, name As String, value As String)
        Dim attribute As XmlAttribute ' The attribute to update.

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = node.Attributes(name)

                If Not (attribute Is Nothing) Then
                    attribute.Value = value
                    myDirty = True
                Else
                    Throw New XmlManagementException(XmlManagementExceptionType.AttributeNotFound)
                End If
            Case Else
                ' Not handled.
        End Select
    End Sub

    ''' <summary>
    ''' Boolean.ToString writes "True" or "False" with a capital letter, unlike the lowercase text
    ''' written by AddAttribute. GetBoolean lowercases before comparing, so both read back the same.
    ''' </summary>
    Public Sub UpdateAttribute(node As XmlNode, name As String, value As Boolean)
        Dim attribute As XmlAttribute

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = node.Attributes(name)

                If (Not (attribute Is Nothing)) Then
                                attribute.Value = value.ToString()
                                myDirty = true
                Else
                  Throw New XmlManagementException(XmlManagementExceptionType.AttributeNotFound)
                End If
            Case Else
                ' Not handled.
        End Select
    End Sub

    ''' <summary>
    ''' Existing attribute only; invariant digits are written.
    ''' </summary>
    Public Sub UpdateAttribute(node As XmlNode, name As String, value As Integer)
        Dim attribute As XmlAttribute

        Select Case node.NodeType
            Case XmlNodeType.Element
                attribute = node.Attributes(name)

                If (Not (attribute Is Nothing)) Then
                    attribute.Value = value.ToString(NumberFormatInfo.InvariantInfo)
                    myDirty = True
                Else
                    Throw new XmlManagementException(XmlManagementExceptionType.AttributeNotFound)
                End If
            Case Else
            ' Not handled.
      End Select
  End Sub

  ''' <summary>
  ''' Existing attribute only; invariant 64-bit digits are written.
  ''' </summary>
  Public Sub UpdateAttribute(node As XmlNode, name As String, value As Long)
    Dim attribute As XmlAttribute

    Select Case node.NodeType
      Case XmlNodeType.Element
        attribute = node.Attributes(name)

        If (Not (attribute Is Nothing)) Then
          attribute.Value = value.ToString(NumberFormatInfo.InvariantInfo)
          myDirty = True
        Else
          Throw new XmlManagementException(XmlManagementExceptionType.AttributeNotFound)
        End If
      Case Else
        ' Not handled.
    End Select
  End Sub

  ''' <summary>
  ''' Existing attribute only; the Double is written with a period.
  ''' </summary>
  Public Sub UpdateAttribute(node As XmlNode, name As String, value As Double)
    Dim attribute As XmlAttribute

    Select Case node.NodeType
      Case XmlNodeType.Element
        attribute = node.Attributes(name)

        If (Not (attribute Is Nothing)) Then
          attribute.Value = value.ToString(NumberFormatInfo.InvariantInfo)
          myDirty = True
        Else
          Throw New XmlManagementException(XmlManagementExceptionType.AttributeNotFound)
        End If
      Case Else
        ' Not handled.
    End Select
  End Sub

  ''' <summary>
  ''' Ownership is checked by reference before touching the tree. An ArgumentException from
  ''' ReplaceChild, which is raised when oldChild is not a child of parentNode, is reported as
  ''' NodeNotFound.
  ''' </summary>
  Public Sub ReplaceChildNode(parentNode As XmlElement, _
   newChild As XmlElement, oldChild As XmlElement)
    If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)
    If (Not Object.ReferenceEquals(newChild.OwnerDocument, _
     parentNode.OwnerDocument)) Then
      Throw New XmlManagementException(XmlManagementExceptionType.InvalidOwnerDocument)
    End If

    Try
      parentNode.ReplaceChild(newChild, oldChild)
      myDirty = True
    Catch e As ArgumentException
      Throw New XmlManagementException(XmlManagementExceptionType.NodeNotFound, e)
    Catch e As InvalidOperationException
      Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
    End Try
  End Sub

    ''' <summary>
    ''' An upsert by name: SelectSingleNode(updatedChild.Name) finds the first child with that name.
    ''' Given &lt;cfg&gt;&lt;a&gt;1&lt;/a&gt;&lt;/cfg&gt;, an updated &lt;a&gt;2&lt;/a&gt; replaces
    ''' the old a, while &lt;b&gt;3&lt;/b&gt; is appended as a new last child.
    ''' </summary>
    Public Sub UpdateChildNode(parentNode As XmlElement, _
     updatedChild As XmlElement)
    Dim node As XmlNode ' The child node.

    If parentNode.IsReadOnly Then Throw New XmlManagementException(XmlManagementExceptionType.NodeIsReadonly)
    If (Not Object.ReferenceEquals(updatedChild.OwnerDocument, _
     parentNode.OwnerDocument)) Then
      Throw New XmlManagementException(XmlManagementExceptionType.InvalidOwnerDocument)
    End If

    node = parentNode.SelectSingleNode(updatedChild.Name)

     If Not (node  is Nothing) Then
         Try
             parentNode.ReplaceChild(updatedChild, node)
             myDirty = True
        Catch e As ArgumentException
            Throw new XmlManagementException(XmlManagementExceptionType.InvalidArgument,e)
        Catch e As InvalidOperationException
            Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation, e)
        End Try
    Else
        Try
            parentNode.AppendChild(updatedChild)
            myDirty = True     
        Catch e As ArgumentException
          Throw New XmlManagementException(XmlManagementExceptionType.InvalidArgument, e)
        Catch e As InvalidOperationException
          Throw New XmlManagementException(XmlManagementExceptionType.InvalidOperation,e)
        End Try
    End If
  End Sub

  ''' <summary>
  ''' Only an InvalidOwnerDocument failure leads to one retry, in which the new section's markup is
  ''' parsed through _document by the two-argument constructor. Any other XmlManagementException,
  ''' and any failure of the retry, goes back to the caller.
  ''' </summary>
  Public Sub ReplaceChildSection(parentNode As XmlElement, _
   newSection As XmlSection, _
   oldSection As XmlSection)
    Try
      ReplaceChildNode(parentNode, newSection.Root, oldSection.Root)
    Catch e As XmlManagementException
      If e.Type = XmlManagementExceptionType.InvalidOwnerDocument Then
        ' Try again with a new XmlSection created.
        Dim myNewSection As New XmlSection(newSection.ToXml(), _document)
        Try
          ReplaceChildNode(parentNode, _
           myNewSection.Root, oldSection.Root)
        Catch newException As XmlManagementException
          Throw newException
        End Try
      Else
        ' Some other exception.
        Throw e
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Same one-time retry as ReplaceChildSection, used for the name-based upsert.
  ''' </summary>
  Public Sub UpdateChildSection(parentNode As XmlElement, _
   updatedSection As XmlSection)
    Try
      UpdateChildNode(parentNode, updatedSection.Root)
    Catch e As XmlManagementException
      If e.Type = XmlManagementExceptionType.InvalidOwnerDocument Then
        ' Try again with a new XmlSection created.
        Dim myNewSection As New XmlSection(updatedSection.ToXml(), _document)
        Try
          UpdateChildNode(parentNode, myNewSection.Root)
        Catch newException As XmlManagementException
          Throw newException
        End Try
      Else
        ' Some other exception.
        Throw e
      End If
    End Try
  End Sub


  ''' <summary>
  ''' Removes the first direct match of childName under the root, if any.
  ''' </summary>
  Public Sub RemoveChildNode(childName As String)
      RemoveChildNode(myRoot, childName)
  End Sub

  ''' <summary>
  ''' Removes every match of childName under the root.
  ''' </summary>
  Public Sub RemoveChildNodes(childName As String)
      RemoveChildNodes(myRoot, childName)
  End Sub

  ''' <summary>
  ''' Same as RemoveNode: only element matches are removed and a missing node is ignored.
  ''' </summary>
  Public Sub RemoveSection(xpath As String)
      RemoveNode(xpath)
  End Sub

  ''' <summary>
  ''' An empty xpath raises CannotRemoveRootNode instead of touching the root. A missing node, or a
  ''' match that is not an element, is ignored without an exception.
  ''' </summary>
  Public Sub RemoveNode(xpath As String)
    Dim nodeToRemove As XmlNode
    Dim parentSection As XmlNode

    If (xpath.Length() = 0) Then
      Throw New XmlManagementException(XmlManagementExceptionType.CannotRemoveRootNode)
    Else
      nodeToRemove = myRoot.SelectSingleNode(xpath)
    End If

    If (Not(nodeToRemove Is Nothing)) Then
      Select Case nodeToRemove.NodeType
        Case XmlNodeType.Element
          parentSection = nodeToRemove.ParentNode
          parentSection.RemoveChild(nodeToRemove)
          myDirty = True
      End Select
    End If
  End Sub

  Public Sub RemoveNodes(xpath As String)
    If (xpath.Length() = 0) Then
      Throw New XmlManagementException(XmlManagementExceptionType.CannotRemoveRootNode)
    End If

    Dim removeNode As XmlNode
    Dim nodeList As XmlNodeList
    nodeList = myRoot.SelectNodes(xpath)
    If nodeList.Count > 0 Then
      For Each removeNode In nodeList
        If Not removeNode.ParentNode Is Nothing Then
          Dim parentSection As XmlNode
          parentSection = removeNode.ParentNode
          parentSection.RemoveChild(removeNode)
          myDirty = True
        Else
          Throw New XmlManagementException( XmlManagementExceptionType.CannotRemoveRootNode)
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' XmlNode.RemoveAll drops both the children and the attributes but keeps the element itself, so
  ''' an empty xpath turns &lt;r a="1"&gt;&lt;b/&gt;&lt;/r&gt; into &lt;r/&gt;. A missing node is
  ''' ignored.
  ''' </summary>
  Public Sub RemoveAll(xpath As String)
    Dim node As XmlNode

    If (xpath.Length() = 0) Then
      node =  myRoot
    Else
      node = myRoot.SelectSingleNode(xpath)
    End If

    If Not (node Is Nothing) Then
      node.RemoveAll()
      myDirty = True
    End If
  End Sub

  ''' <summary>
  ''' An element parent gets the removal; any other match is skipped; no match raises NodeNotFound.
  ''' </summary>
  Public Sub RemoveChildNode(parentXPath As String, childName As String)
    Dim node As XmlNode

    If (parentXPath.Length() = 0) Then
      node = myRoot
    Else
      node = myRoot.SelectSingleNode(parentXPath)
    End If

    If Not (node Is Nothing) Then
      Select Case node.NodeType
        Case XmlNodeType.Element
          RemoveChildNode(CType(node, XmlElement), childName)
        Case Else
          ' Not handled.
      End Select
    Else
      Throw  New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
    End If
  End Sub

  ''' <summary>
  ''' Resolution as in RemoveChildNode(parentXPath, ...), removing every match under the parent.
  ''' </summary>
  Public Sub RemoveChildNodes(parentXPath As String, childName As String)
    Dim theNode As XmlNode

    If (parentXPath.Length() = 0) Then
      theNode = myRoot
    Else
      theNode = myRoot.SelectSingleNode(parentXPath)
    End If

    If Not (theNode Is Nothing) Then
      Select Case theNode.NodeType
        Case XmlNodeType.Element
          RemoveChildNodes(CType(theNode, XmlElement), childName)
        Case Else
          ' Not handled.
      End Select
    Else
      Throw  New XmlManagementException(XmlManagementExceptionType.NodeNotFound, parentXPath)
    End If
  End Sub

  ''' <summary>
  ''' The name is an XPath relative to parentNode; only the first match is removed, and no match is
  ''' ignored.
  ''' </summary>
  Public Sub RemoveChildNode(parentNode As XmlElement, name As String)
    Dim childNode As XmlNode

    childNode = parentNode.SelectSingleNode(name)

    If Not (childNode Is Nothing) Then
      parentNode.RemoveChild(childNode)
      myDirty = True
    End If
  End Sub

  ''' <summary>
  ''' The matches are copied into a separate list before any removal, so the removal loop does not
  ''' enumerate a node list over the tree it is changing.
  ''' </summary>
  Public Sub RemoveChildNodes(parentNode As XmlElement, name As String)
    Dim nodeList As XmlNodeList
    Dim node As XmlNode

    nodeList = parentNode.SelectNodes(name)
    Dim matchedNodes As New ArrayList
    For Each node In nodeList
      matchedNodes.Add(node)
    Next

    For Each node In matchedNodes
      parentNode.RemoveChild(node)
      myDirty = True
    Next
  End Sub

#End Region

#Region " Private Methods "

  ''' <summary>
  ''' Formats with the 'G' pattern of the fixed culture and takes the first string
  ''' GetDateTimeFormats returns. StorageString2Date parses with the same culture, so the text
  ''' round-trips regardless of the thread culture.
  ''' </summary>
  Private Shared Function Date2StorageString(dateTime As DateTime) As String
    Dim resultFormats() As  String

    resultFormats = dateTime.GetDateTimeFormats("G"C, _cultureInfo) 

    Return resultFormats(0)
  End Function

  ''' <summary>
  ''' A FormatException from the parse becomes InvalidArgumentException with InvalidFormat; other
  ''' exceptions pass through unchanged.
  ''' </summary>
  Private Shared Function StorageString2Date(dateString As String) As DateTime
      Dim resultDateTime as DateTime
      resultDateTime = New DateTime()

    Try
      resultDateTime = DateTime.Parse(dateString, _cultureInfo)
    Catch e As FormatException
      Throw New Exceptions.InvalidArgumentException( Exceptions.InvalidArgumentExceptionType.InvalidFormat)
    End Try

    Return resultDateTime
  End Function

  ''' <summary>
  ''' Separates a missing node, which returns Nothing, from an existing node without a value, which
  ''' returns "". ContainsSetting and the typed getters rely on that difference. The debug string is
  ''' only built when debug logging is enabled.
  ''' </summary>
  Private Function GetNodeValue(xpath As String) As String
      Dim node As XmlNode

      If (xpath.Length() = 0) Then
          node = myRoot
      Else
          node = myRoot.SelectSingleNode(xpath)
      End If

      If (Not (node Is Nothing)) Then
          Dim nodeValue As String = GetNodeValue(node)

          If myLog.IsDebugEnabled Then myLog.Debug("GetNodeValue: " & xpath & "=" & nodeValue)

          If (Not (nodeValue Is Nothing)) Then
              Return nodeValue
          Else
              ' An existing node without a value yields an empty string.
              Return ""
          End If
      Else
          Return Nothing
      End If
  End Function

  ''' <summary>
  ''' An element yields its first text or CDATA child's value. An element with no children, or with
  ''' only element or comment children, yields Nothing. Attribute, text and CDATA nodes return their
  ''' own Value.
  ''' </summary>
  Private Function GetNodeValue(node As XmlNode) As String
      If Not (node Is Nothing) Then
          Select Case node.NodeType
              Case XmlNodeType.Element
                  If Not node.HasChildNodes Then
                      Return Nothing
                  Else
                      For Each childNode As XmlNode In node.ChildNodes
                          If childNode.NodeType = XmlNodeType.Text _
                              OrElse childNode.NodeType = XmlNodeType.CDATA Then
                              Return childNode.Value
                          End If
                      Next childNode
                  End If
              Case XmlNodeType.Attribute
                  Return node.Value
              Case XmlNodeType.Text
                  Return node.Value
              Case XmlNodeType.CDATA
                  Return node.Value
          End Select
      End If

      Return Nothing
  End Function

  Private Sub ProcessSource()
      ' Load xml into document.
      ' Set root.
      Try
          ' With no resolver, LoadXml does not fetch DTDs or other external resources named in the
          ' source.
          _document.XmlResolver = Nothing
          _document.LoadXml(mySource)

          ' Get the root element.
          For Each documentNode As XmlNode In _document.ChildNodes
              If TypeOf documentNode Is XmlElement Then
                  myRoot = CType(documentNode, XmlElement)
                  Exit For
                  End If
              Next

          ' Get the xmlDeclaration element.
          For Each documentNode As XmlNode In _document.ChildNodes
              ' The declaration is found only when the source has one; otherwise the earlier
              ' _xmlDeclaration, from the private constructor or an earlier parse, stays in place.
              If TypeOf documentNode Is XmlDeclaration Then

                  _xmlDeclaration = TryCast(documentNode, XmlDeclaration)
                  Exit For
              End If
          Next

          If myRoot Is Nothing Then
              Throw New XmlManagementException(XmlManagementExceptionType.InvalidXml, mySource)
          End If

          ' Documents are in sync. You cannot modify one document without also modifying
          ' the other document, unless you save to source and then process source.
          myDirty = False
      Catch ex As XmlException
          ' Only XmlException from parsing is translated, carrying the source text and the
          ' parser's message; other exceptions pass through unchanged.
          Throw New XmlManagementException(XmlManagementExceptionType.InvalidXml, mySource, ex.Message)
      End Try
  End Sub

#End Region

End Class

End Namespace
