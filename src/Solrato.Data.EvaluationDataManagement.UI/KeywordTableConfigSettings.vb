' Loads keyword settings from the ASPDisplayName, KeywordsToHide, AvailableASPs,
' PreDefinedKeywords and ConcentrationUnits configuration sections into module-level fields, then
' exposes them through read-only properties and two lookup functions. Initialize must run first:
' until then every field is Nothing, so the properties return Nothing and the lookups throw. The
' properties return the stored collections themselves, so any change a caller makes to them is
' seen by HideKeyword and PredefiendKeywordExist.
Imports System.Collections.Specialized
Imports System.Xml

Imports Solrato.ConfigurationManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement

Friend Module KeywordTableConfigSettings

    Friend Sub Initialize()

        ' Read the Keywords to hide from the Configuration File into _keywordsToHide List.
        ' _keywordsToHide is a private, module level variable.
        _keywordsToHide = New List(Of String)
        ' The collections are created before any section is read, so a missing section leaves an
        ' empty collection rather than Nothing. A repeated call replaces them, but it keeps the
        ' old display name if that section is absent.
        _availableASP = New StringCollection
        _preDefinedKeywords = New ArrayList
        _preDefinedKeywordTypes = New Dictionary(Of String, KeywordType)
        _availableConcentrationUnits = New ArrayList

        Dim section As XmlSection = CType(ConfigurationManager.Instance.GetSection("ASPDisplayName"), XmlSection)
        If section IsNot Nothing Then
            Dim subSection As XmlSection = New XmlSection(section.GetNode("DisplayName"))
            _ASPDisplayName = subSection.GetString
        End If

        section = CType(ConfigurationManager.Instance.GetSection("KeywordsToHide"), XmlSection)

        Dim subSection1 As XmlSection = Nothing
        If section IsNot Nothing Then subSection1 = section.GetSection("Keyword")

        If (Not subSection1 Is Nothing) Then
            For Each node As XmlNode In subSection1.GetChildNodes("")
                Dim keywordSection As New XmlSection(node)
                _keywordsToHide.Add(keywordSection.GetString)
            Next
        End If


        'Read the ASPs from the config file.
        section = CType(ConfigurationManager.Instance.GetSection("AvailableASPs"), XmlSection)
        Dim aspType As String

        If section IsNot Nothing Then
        For Each node As XmlNode In section.GetChildNodes("")
            ' The indexer returns the first child element named Type. If that element is missing,
            ' the result is Nothing and the next step throws.
            aspType = node("Type").InnerText
            ' Enum.Parse is case-sensitive and throws for text that is not a CycleASP name, which
            ' stops Initialize partway through.
            _availableASP.Add(T100Mapping.GetASPKeywordValue(CType([Enum].Parse(GetType(CycleASP), aspType), CycleASP)))
        Next
        End If


        section = CType(ConfigurationManager.Instance.GetSection("PreDefinedKeywords"), XmlSection)

        If (Not section Is Nothing) Then
            For Each node As XmlNode In section.GetChildNodes("")
                Dim keywordSection As New XmlSection(node)
                _preDefinedKeywords.Add(keywordSection.GetSection("Name").GetString)
                ' The name is already in the list before this Add runs. A duplicate name or an
                ' unknown type throws here and leaves the list holding an extra entry with no
                ' type.
                _preDefinedKeywordTypes.Add(keywordSection.GetSection("Name").GetString, CType([Enum].Parse(GetType(KeywordType), keywordSection.GetSection("Type").GetString), KeywordType))
            Next
        End If


        section = CType(ConfigurationManager.Instance.GetSection("ConcentrationUnits"), XmlSection)

        If (Not section Is Nothing) Then
            For Each node As XmlNode In section.GetChildNodes("")
                Dim keywordSection As New XmlSection(node)
                _availableConcentrationUnits.Add(keywordSection.GetString)
            Next
        End If

    End Sub

    Private _ASPDisplayName As String
    Friend ReadOnly Property ASPDisplayName() As String
        Get
            Return _ASPDisplayName
        End Get
    End Property

    Private _keywordsToHide As List(Of String)
    Friend ReadOnly Property KeywordsToHide() As List(Of String)
        Get
            Return _keywordsToHide
        End Get
    End Property

    Private _availableASP As StringCollection
    Friend ReadOnly Property AvailableASP() As StringCollection
        Get
            Return _availableASP
        End Get
    End Property

    Private _preDefinedKeywords As ArrayList
    Friend ReadOnly Property PredefinedKeywords() As ArrayList
        Get
            Return _preDefinedKeywords
        End Get
    End Property

    Private _preDefinedKeywordTypes As Dictionary(Of String, KeywordType)
    ''' <summary>
    ''' The lookup is case-sensitive and throws KeyNotFoundException for names that were not
    ''' configured. If "PH" is configured, PredefiendKeywordExist("ph") is True, yet this property
    ''' throws for "ph".
    ''' </summary>
    Friend ReadOnly Property PredefinedKeywordTypes(ByVal str As String) As KeywordType
        Get
            Return _preDefinedKeywordTypes.Item(str)
        End Get
    End Property

    Private _availableConcentrationUnits As ArrayList
    Friend ReadOnly Property AvailableConcentrationUnits() As ArrayList
        Get
            Return _availableConcentrationUnits
        End Get
    End Property

    ''' <summary>
    ''' List.Contains makes this an exact, case-sensitive match.
    ''' </summary>
    Public Function HideKeyword(ByVal keyword As String) As Boolean
        Dim d As Boolean = False
        If (_keywordsToHide.Contains(keyword)) Then
            d = True
        End If
        Return d
    End Function

    ''' <summary>
    ''' This is a linear, case-insensitive scan. An empty list returns False, while a Nothing
    ''' keyword throws once there is at least one entry.
    ''' </summary>
    Public Function PredefiendKeywordExist(ByVal keyword As String) As Boolean
        For i As Integer = 0 To _preDefinedKeywords.Count - 1
            If CStr(_preDefinedKeywords.Item(i)).ToUpper = keyword.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

End Module
