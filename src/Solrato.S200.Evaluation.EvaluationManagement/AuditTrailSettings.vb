' Keeps an evaluation file's audit trail as a list of saved versions plus one version whose
' entries are still being collected, and turns the saved list to and from XML. Changes go through
' AddAuditTrailEntry into the unsaved FileVersionItem. UpdateSettings numbers and timestamps that
' item, appends it to the saved list and starts a new empty one. SaveSettings writes only the
' saved list, so entries added after the last UpdateSettings are not in its output. LoadSettings
' parses the layout SaveSettings produces, reading each version's number, date, user and
' change/comment pairs.
Imports Solrato.XmlManagement


''' <summary>
''' Represents the settings for an evaluation file. 
''' </summary>
''' <remarks>The class the functionality to serialize and deserialize the settings.</remarks>
Public Class AuditTrailSettings

#Region "Fields"

  ''' <summary>
  ''' Saved versions as FileVersionItem objects, in the order they were loaded or added;
  ''' UpdateSettings derives the next version number from this count.
  ''' </summary>
  Private _fileVersionItemCollection As New ArrayList

  ''' <summary>
  ''' Collects entries for the version not yet committed; UpdateSettings replaces it with a fresh
  ''' instance each time it moves it into the saved list.
  ''' </summary>
  Private _unsavedAuditTrail As New FileVersionItem

  Private Const EVALUATION_AUDIT_TRAIL__XML_SECTION As String = "EvaluationAuditTrail"

  Private Const VERSIONS_XML_SECTION As String = "Versions"

  Private Const VERSION_XML_NODE As String = "Version"

  Private Const DATE_XML_NODE As String = "Date"

  Private Const USER_XML_NODE As String = "User"

  Private Const CHANGES_XML_SECTION As String = "Changes"

  Private Const ENTRY_XML_SECTION As String = "Entry"

  Private Const CHANGE_XML_NODE As String = "Change"

  Private Const COMMENT_XML_NODE As String = "Comment"

#End Region

#Region "Internal Properties"

  Friend ReadOnly Property UnsavedAuditTrail() As FileVersionItem
    Get
      Return _unsavedAuditTrail
    End Get
  End Property
  ''' <summary>
  ''' True once at least one entry has been added since the last UpdateSettings.
  ''' </summary>
  Friend ReadOnly Property UnsavedChangesExist() As Boolean
    Get
      Return _unsavedAuditTrail.NumberOfEntries > 0
    End Get
  End Property

  Friend ReadOnly Property FileVersionItemCollection() As ArrayList
    Get
      Return _fileVersionItemCollection
    End Get
  End Property

  Friend ReadOnly Property SavedChangesExist() As Boolean
    Get
      Return _fileVersionItemCollection.Count > 0
    End Get
  End Property

#End Region

#Region "Internal Methods"

  ''' <summary>
  ''' Add an AuditTrailEntryItem to the AuditTrailSettings
  ''' </summary>
  '''  <param name="change">The change which occurred</param>
  ''' <param name="comment">Motivation for the change</param>
  Friend Sub AddAuditTrailEntry(ByVal change As String, ByVal comment As String)
    _unsavedAuditTrail.AddAuditTrailEntry(change, comment)

  End Sub

  ''' <summary>
  ''' Loads settings
  ''' </summary>
  ''' <param name="sectionString">the xml string that contains the settings</param>
  Friend Sub LoadSettings(ByVal sectionString As String)

    Dim sect As New XmlSection(sectionString)
    ' Each child of the root is read as one saved version and appended after any versions already
    ' in the collection.
    For Each node As Xml.XmlNode In sect.GetChildNodes
      Dim fileVersionItem = New FileVersionItem
      Dim entryItems = New ArrayList
      Dim versionSection = New XmlSection(node)
      fileVersionItem.Version = versionSection.GetInteger(VERSION_XML_NODE)
      Dim dateAsString As String = versionSection.GetString(DATE_XML_NODE)
      ' Parsed with the invariant culture, the same format SaveSettings writes, so a date saved
      ' under one regional setting reads back under another.
      fileVersionItem.DateAndTime = DateTime.Parse(dateAsString, System.Globalization.DateTimeFormatInfo.InvariantInfo)
      fileVersionItem.User = versionSection.GetString(USER_XML_NODE)
      Dim changeItemsSection As XmlSection = versionSection.GetSection(CHANGES_XML_SECTION)
      ' Each child of the Changes section becomes one AuditTrailEntryItem, keeping the stored
      ' order.
      For Each changeItem As Xml.XmlNode In changeItemsSection.GetChildNodes
        Dim item As XmlSection = New XmlSection(changeItem)
        Dim change As String = item.GetString(CHANGE_XML_NODE)
        Dim comment As String = item.GetString(COMMENT_XML_NODE)
        Dim entry As New AuditTrailEntryItem(change, comment)
        entryItems.Add(entry)
      Next
      ' The freshly built list replaces the empty list a new FileVersionItem starts with.
      fileVersionItem.AuditTrailEntryItemCollection = entryItems
      _fileVersionItemCollection.Add(fileVersionItem)
    Next

  End Sub

  ''' <summary>
  ''' Constructs the xml-string that will be stored in the evaluation file. 
  ''' </summary>
  ''' <remarks>Reads the guilines of each object of the collection in order to create and store this information.</remarks>
  Friend Function SaveSettings() As String
    ' The tag names written here match the constants LoadSettings reads with.
    Dim evaluationAuditTrail As New XmlSection("<EvaluationAuditTrail></EvaluationAuditTrail>")

    Dim dateAsString As String

    For Each fileVersionItem As FileVersionItem In _fileVersionItemCollection

      ' Despite the plural tag, one such element is written per version, holding its number, date,
      ' user and changes, all as CDATA.
      Dim fileVersionSection As New XmlSection("<Versions></Versions>")
      fileVersionSection.AddChildNode(VERSION_XML_NODE, CStr(fileVersionItem.Version), XmlSectionValueNodeType.CDATA)

      Dim dateAndTime As DateTime = fileVersionItem.DateAndTime
      ' Invariant culture keeps the text parseable by LoadSettings whatever the current culture
      ' is.
      dateAsString = dateAndTime.ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo)
      fileVersionSection.AddChildNode(DATE_XML_NODE, dateAsString, XmlSectionValueNodeType.CDATA)
      fileVersionSection.AddChildNode(USER_XML_NODE, fileVersionItem.User, XmlSectionValueNodeType.CDATA)
      Dim changeItemsSection As New XmlSection("<Changes></Changes>")
      For Each auditTrailEntryItem As AuditTrailEntryItem In fileVersionItem.AuditTrailEntryItemCollection
        Dim entry As New XmlSection("<Entry></Entry>")
        entry.AddChildNode(CHANGE_XML_NODE, auditTrailEntryItem.Change, XmlSectionValueNodeType.CDATA)
        entry.AddChildNode(COMMENT_XML_NODE, auditTrailEntryItem.Comment, XmlSectionValueNodeType.CDATA)

        changeItemsSection.AddChildSection(entry)
      Next
      fileVersionSection.AddChildSection(changeItemsSection)
      evaluationAuditTrail.AddChildSection(fileVersionSection)
    Next

    Return evaluationAuditTrail.ToXml()

  End Function

#End Region

#Region "Internal Methods"

  ''' <summary>
  ''' Increases the version number and stores the unsaved audit trail as a new version
  ''' </summary>
  Friend Sub UpdateSettings()
    ' Versions are numbered from 1 by position: with two saved versions the new one becomes 3.
    ' Loaded versions count too, so numbering continues after those read from the file.
    _unsavedAuditTrail.Version = _fileVersionItemCollection.Count + 1
    ' Local time of the commit, not of the first change; the user was already fixed when this
    ' FileVersionItem was created.
    _unsavedAuditTrail.DateAndTime = DateTime.Now
    _fileVersionItemCollection.Add(_unsavedAuditTrail)
    ' A new empty item is needed because the old one now belongs to the saved list; further
    ' entries added to it would alter a committed version.
    _unsavedAuditTrail = New FileVersionItem()

  End Sub

#End Region

End Class
