' Loads keyword renaming and hiding rules from configuration and answers lookups on them.
' Initialize must run first; until then the three lists are Nothing and every lookup throws. The
' two rename lists are parallel: the key and display name read from one configuration node share
' an index. GetDisplayName maps key to display name, GetRealKeywordName maps back, and HideKeyword
' checks the hide list.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml
Imports Solrato.XmlManagement
Imports Solrato.ConfigurationManagement

Friend Module PlotConfigSettings

#Region " Member variables "

   Private _keywordsToRename As List(Of String)
   Private _displayKeywordName As List(Of String)
   Private _keywordsToHide As List(Of String)

#End Region

#Region " Methods "

   ''' <summary>
   ''' Read required settings from configuration and stores it in members
   ''' </summary>
   ''' <remarks></remarks>
   Friend Sub Initialize()

      ' Each call builds new lists, so calling Initialize again replaces earlier settings rather
      ' than adding to them.
      _keywordsToRename = New List(Of String)()
      _displayKeywordName = New List(Of String)()
      _keywordsToHide = New List(Of String)()
      Dim section As XmlSection = CType(ConfigurationManager.Instance.GetSection("KeywordsToRename"), XmlSection)
      Dim keyGroup As XmlSection
      ' Each child node adds one key and one display name to the two lists together, keeping their
      ' indexes aligned.
      For Each node As XmlNode In section.GetChildNodes("")
         keyGroup = New XmlSection(node)
         If Not keyGroup Is Nothing Then
            _keywordsToRename.Add(keyGroup.GetString("Key"))
            _displayKeywordName.Add(keyGroup.GetString("DisplayName"))
         End If
      Next

      section = CType(ConfigurationManager.Instance.GetSection("KeywordsToHide"), XmlSection)
      ' Hidden keywords are the children of the Keyword subsection; if that subsection is absent,
      ' nothing is hidden.
      keyGroup = section.GetSection("Keyword")
      If Not keyGroup Is Nothing Then
         Dim node As XmlNode
         Dim keyword As XmlSection
         For Each node In keyGroup.GetChildNodes("")
            keyword = New XmlSection(node)
            _keywordsToHide.Add(keyword.GetString())
         Next
      End If

   End Sub

   ''' <summary>
   ''' This returns the live list, so changes made by a caller affect later lookups.
   ''' </summary>
   Friend ReadOnly Property KeywordsToRename() As List(Of String)
      Get
         Return _keywordsToRename
      End Get
   End Property

   Friend ReadOnly Property DisplayKeywordName() As List(Of String)
      Get
         Return _displayKeywordName
      End Get
   End Property

   Friend ReadOnly Property KeywordsToHide() As List(Of String)
      Get
         Return _keywordsToHide
      End Get
   End Property

   Public Function HideKeyword(keyword As String) As Boolean
      Dim hide As Boolean = False
      If (_keywordsToHide.Contains(keyword)) Then
         hide = True
      End If
      Return hide
   End Function

   Public Function GetDisplayName(keyword As String) As String

      Dim displayName As String
      If _keywordsToRename.Contains(keyword) Then
         ' IndexOf finds the first match, so a duplicated key uses its first display name; a
         ' keyword that is not listed is returned unchanged.
         displayName = _displayKeywordName(_keywordsToRename.IndexOf(keyword))
      Else
         displayName = keyword
      End If
      Return displayName
   End Function

   Public Function GetRealKeywordName(displayName As String) As String

      Dim keyword As String
      If _displayKeywordName.Contains(displayName) Then
         ' If two keys share one display name, the first key wins, so the reverse lookup may not
         ' give back the original key.
         keyword = _keywordsToRename(_displayKeywordName.IndexOf(displayName))
      Else
         keyword = displayName
      End If
      Return keyword
   End Function

#End Region

End Module
