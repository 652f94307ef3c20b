Option Strict On
Option Explicit On 

Imports System.Text
Imports System.XML

''' <remarks>This class holds settings for keywords to rename (or not display) in the Report Point Table and any tool
'''  used within the Report Point Table such as the Table Columns dialog and the Flag dialog </remarks>
Friend Module ReportPointTableConfigSettings

    'Keywords to rename
    Private _keywordsToRename As List(Of String)
    ''' <summary>
    ''' Parallel to _keywordsToRename: a keyword's display name sits at the same index, so both
    ''' lists must always be added to together.
    ''' </summary>
    Private _displayKeywordName As List(Of String)

    ''' <summary>
    ''' Must run before HideKeyword, GetDisplayName or the properties are used, because until
    ''' then the lists are Nothing. Calling it again rebuilds the lists from the configuration
    ''' instead of appending to them.
    ''' </summary>
    Friend Sub Initialize()

        _keywordsToRename = New List(Of String)
        _displayKeywordName = New List(Of String)
        _keywordsToHide = New List(Of String)

        ' from configuration file get keywords to rename for (applies to any tool in ReporPoint table) in and display keyword name
        Dim keywordsToRename As XmlManagement.XmlSection = DirectCast(ConfigurationManagement.ConfigurationManager.Instance.GetSection("KeywordsToRename"), XmlManagement.XmlSection)
        'Read to List keywords to rename and display name
        For Each keywordToRenameNode As Xml.XmlNode In keywordsToRename.GetChildNodes("")
            Dim keywordToRename As XmlManagement.XmlSection = New XmlManagement.XmlSection(keywordToRenameNode)
            If Not (keywordToRename Is Nothing) Then
                ' Key and DisplayName are added as a pair to keep the two lists aligned. If a
                ' key appears twice, IndexOf finds the first, so that entry's display name
                ' wins.
                _keywordsToRename.Add(keywordToRename.GetString("Key"))
                _displayKeywordName.Add(keywordToRename.GetString("DisplayName"))
            End If
        Next

        ' from configuration file get keywords to hide
        Dim keywordsToHide As XmlManagement.XmlSection = DirectCast(ConfigurationManagement.ConfigurationManager.Instance.GetSection("KeywordsToHide"), XmlManagement.XmlSection)
        'Read List of keywords to hide
        Dim displayElement As XmlManagement.XmlSection = keywordsToHide.GetSection("Keyword")
        ' Without a Keyword element the hide list stays empty and no keyword is hidden.
        If Not displayElement Is Nothing Then
            For Each hideKeywordNode As Xml.XmlNode In displayElement.GetChildNodes("")
                Dim keywordToHide As XmlManagement.XmlSection = New XmlManagement.XmlSection(hideKeywordNode)
                _keywordsToHide.Add(keywordToHide.GetString)
            Next
        End If

    End Sub

    Friend ReadOnly Property KeywordsToRename() As List(Of String)
        Get
            Return _keywordsToRename
        End Get
    End Property

    Friend ReadOnly Property KeywordsToHide() As List(Of String)
        Get
            Return _keywordsToHide
        End Get
    End Property

    'Keywords to hide
    Private _keywordsToHide As List(Of String)

    'Get the list of keywords to hide 
    'If Keyword doesn't appear in list do not hide the value for that keyword
    Public Function HideKeyword(ByVal keyword As String) As Boolean

        HideKeyword = False
        ' The match is exact and case-sensitive.
        If _keywordsToHide.Contains(keyword) Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' When user chooses any tool (Table columns, sort, flags, storyboard..) for a Report Point table rename any 
    ''' keywords listed in the configuration under element "Key" of the section "KeywordsToRename" 
    ''' as defined in "DisplayName"
    ''' </summary>
    Public Function GetDisplayName(ByVal keyword As String) As String
        ' A keyword at index 2 of the rename list is shown with the display name at index 2. A
        ' keyword that is not listed is returned unchanged, and the match is case-sensitive.
        If _keywordsToRename.Contains(keyword) Then
            Return _displayKeywordName.Item(_keywordsToRename.IndexOf(keyword))
        End If

        GetDisplayName = keyword

    End Function

End Module

' Definition of help topics (to be available in any window)
Enum HelpTopic
    ''' <summary>
    ''' The member names become part of help topic strings through ToString, so renaming a
    ''' member changes its topic.
    ''' </summary>
    ReportPointTable
    TableColumns
End Enum
