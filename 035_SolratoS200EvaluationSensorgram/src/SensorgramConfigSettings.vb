Imports System.Text.RegularExpressions
Imports System.Xml
Imports Solrato.ConfigurationManagement
Imports Solrato.XmlManagement

''' <summary>
''' Keywords to rename and to hide, read from this assembly's configuration file. Initialization
''' must run before any lookup.
''' </summary>
Friend Module SensorgramConfigSettings
    ''' <summary>Entry i of _displayKeywordName is the display name of entry i here.</summary>
    Private _keywordsToRename As List(Of String)
    Private _displayKeywordName As List(Of String)
    Private _keywordsToHide As List(Of String)

    Friend Sub Initialization()
        _keywordsToRename = New List(Of String)
        _displayKeywordName = New List(Of String)
        _keywordsToHide = New List(Of String)

        Dim section As XmlSection = DirectCast(ConfigurationManager.Instance.GetSection("KeywordsToRename"), XmlSection)
        For Each node As XmlNode In section.GetChildNodes("")
            Dim keywordSection As New XmlSection(node)
            _keywordsToRename.Add(keywordSection.GetString("Key"))
            _displayKeywordName.Add(keywordSection.GetString("DisplayName"))
        Next
        section = DirectCast(ConfigurationManager.Instance.GetSection("KeywordsToHide"), XmlSection)
        Dim keywordsToHideSection As XmlSection = section.GetSection("Keyword")
        If Not keywordsToHideSection Is Nothing Then
            For Each node As XmlNode In keywordsToHideSection.GetChildNodes("")
                _keywordsToHide.Add(New XmlSection(node).GetString())
            Next
        End If
    End Sub

    Friend ReadOnly Property KeywordsToRename() As List(Of String)
        Get
            Return _keywordsToRename
        End Get
    End Property

    ''' <summary>
    ''' A keyword with an underscore is matched against each entry as a case-insensitive
    ''' pattern; any other keyword needs an exact entry.
    ''' </summary>
    Public Function HideKeyword(ByVal keyword As String) As Boolean
        If Not keyword.Contains("_") Then
            Return _keywordsToHide.Contains(keyword)
        End If
        For Each pattern As String In _keywordsToHide
            If Regex.IsMatch(keyword, pattern, RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetDisplayName(ByVal keyword As String) As String
        If _keywordsToRename.Contains(keyword) Then
            Return _displayKeywordName(_keywordsToRename.IndexOf(keyword))
        End If
        Return keyword
    End Function

    Public Function GetRealKeywordName(ByVal displayName As String) As String
        If _displayKeywordName.Contains(displayName) Then
            Return _keywordsToRename(_displayKeywordName.IndexOf(displayName))
        End If
        Return displayName
    End Function
End Module
