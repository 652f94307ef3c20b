' Reads keyword renaming and hiding rules from the KeywordsToRename and KeywordsToHide
' configuration sections into module-level lists, then answers lookups against them.
' Initialization must run before any other member, because until then the lists are Nothing and
' every lookup throws. Renames are held as two parallel lists, with key and display name at the
' same index, so GetDisplayName and GetRealKeywordName translate in either direction by position.
' HideKeyword treats hide entries as regular expressions for keywords containing an underscore and
' as exact names otherwise.
Imports Solrato.ConfigurationManagement
Imports Solrato.XmlManagement
Imports System.Xml
Imports Solrato.ApplicationFramework
Imports Solrato.Environment
Imports Solrato.Windows.Forms.ReportControl
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions

#Region " Sensorgram Config Setting "
Friend Module SensorgramConfigSettings
    Private _keywordsToRename As List(Of String)
    Private _displayKeywordName As List(Of String)
    Private _keywordsToHide As List(Of String)

    Friend Sub Initialization()
        _keywordsToRename = New List(Of String)
        _displayKeywordName = New List(Of String)
        _keywordsToHide = New List(Of String)
        Dim section As XmlSection

        section = DirectCast(ConfigurationManager.Instance.GetSection("KeywordsToRename"), XmlSection)
        ' Each child node adds its Key and DisplayName to both lists in one step, which keeps
        ' their indices aligned.
        For Each node As XmlNode In section.GetChildNodes("")
            Dim keywordsToRenameSection As New XmlSection(node)
            If Not keywordsToRenameSection Is Nothing Then
                _keywordsToRename.Add(keywordsToRenameSection.GetString("Key"))
                _displayKeywordName.Add(keywordsToRenameSection.GetString("DisplayName"))
            End If
        Next node
        section = DirectCast(ConfigurationManager.Instance.GetSection("KeywordsToHide"), XmlSection)
        ' Hide entries come only from the children of a Keyword subsection; without it the list
        ' stays empty and nothing is hidden.
        Dim keywordsToHideSection As XmlSection = section.GetSection("Keyword")
        If Not keywordsToHideSection Is Nothing Then
            For Each node As XmlNode In keywordsToHideSection.GetChildNodes("")
                Dim keywordSection As New XmlSection(node)
                _keywordsToHide.Add(keywordSection.GetString())
            Next node
        End If
    End Sub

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

    Public Function HideKeyword(ByVal keyword As String) As Boolean
        For Each o As String In _keywordsToHide
            ' The regex match is unanchored and case-insensitive, so the entry Cycle hides
            ' Cycle_2. Without an underscore the lookup is exact and case-sensitive, so cycle is
            ' not hidden.
            If keyword.Contains("_") Then
                Dim regex As Regex = New Regex(o, RegexOptions.IgnoreCase Or RegexOptions.IgnorePatternWhitespace Or _
                                     RegexOptions.CultureInvariant)
                If regex.IsMatch(keyword) Then
                    Return True
                End If
            ElseIf _keywordsToHide.Contains(keyword) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetDisplayName(ByVal keyword As String) As String
        ' IndexOf returns the first match, so a duplicated key shows its first display name;
        ' unknown keywords come back unchanged.
        If _keywordsToRename.Contains(keyword) Then
            Return _displayKeywordName(_keywordsToRename.IndexOf(keyword))
        Else
            Return keyword
        End If
    End Function

    Public Function GetRealKeywordName(ByVal displayName As String) As String
        ' If two keys share a display name, the first key is returned.
        If _displayKeywordName.Contains(displayName) Then
            Return _keywordsToRename(_displayKeywordName.IndexOf(displayName))
        Else
            Return displayName
        End If
    End Function
End Module

#End Region
